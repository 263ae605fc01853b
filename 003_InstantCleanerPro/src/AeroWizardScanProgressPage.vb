' Runs a scan of the categories the user ticked on a background thread, shows its progress, and
' then moves the wizard on to the results page. Each ticked check box carries its ItemCategory in
' Tag. On load the worker walks them in order, filling one shared BasicItemList whose ItemAdded
' event drives the found-count label, and it advances the progress bar once per category. Calls
' from the worker reach the controls through Invoke. A shutdown check box and the shared
' deferred-shutdown queue stay in step in both directions, and a flag stops each side from echoing
' the other.
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports InstantCleanerPro.Scanner

Partial Friend Class AeroWizardScanProgressPage
    Inherits AeroWizardPage

    Public Sub New(ByVal alChecked As ArrayList, ByVal dict As Hashtable, ByVal dictControls As Hashtable)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_alChecked   = alChecked
        m_dict        = dict
        m_dictControls = dictControls
        ' The box starts out showing whether a shutdown is already queued when the page is built.
        cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()
        ' The shared event is unhooked again in OnPageParentChanged.
        AddHandler DeferredShutdown.OnShutdownQueued, AddressOf OnShutdownQueued
    End Sub

    ''' <summary>
    ''' A page that leaves the wizard does not come back (it is not kept in history), so it stops
    ''' listening to the shared event, which would keep it alive and call it.
    ''' </summary>
    Private Sub OnPageParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ParentChanged
        If Parent Is Nothing Then RemoveHandler DeferredShutdown.OnShutdownQueued, AddressOf OnShutdownQueued
    End Sub

    ''' <summary>
    ''' Ticked check boxes, in the order they are scanned; each Tag holds an ItemCategory.
    ''' </summary>
    Private m_alChecked      As ArrayList
    ''' <summary>
    ''' Passed unchanged to the results page together with m_dictControls.
    ''' </summary>
    Private m_dict           As Hashtable
    Private m_dictControls   As Hashtable

    ''' <summary>
    ''' Changed only on the UI thread, because OnListItemAdded marshals there before counting.
    ''' </summary>
    Private m_cFoundItems    As Long = 0
    ''' <summary>
    ''' Nothing means no scan is running. The worker clears it when it finishes and CancelOperations
    ''' clears it on abort, and CanGoForward reads it.
    ''' </summary>
    Private m_thread         As Thread

    ''' <summary>
    ''' WithEvents lets every item the scanners add raise OnListItemAdded; the same list becomes the
    ''' results page's input.
    ''' </summary>
    Private WithEvents m_list As New BasicItemList

    Private Sub OnPageLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The bar moves one step per category, so five ticked categories give five steps.
        pbStatus.Maximum = m_alChecked.Count
        ' The scan starts when the page loads, not in the constructor.
        m_thread = New Thread(AddressOf ThreadProc)
        m_thread.Start()
    End Sub

    Public Delegate Sub OnListItemAddedDelegate(ByVal item As BasicItem)
    Private Sub OnListItemAdded(ByVal item As BasicItem) Handles m_list.ItemAdded
        ' ItemAdded fires on the worker thread. Invoke is synchronous, so the worker waits until
        ' the label has been updated.
        If Me.InvokeRequired Then
            Me.Invoke(New OnListItemAddedDelegate(AddressOf OnListItemAdded), New Object() {item})
        Else
            m_cFoundItems += 1
            ' A count of 1 gives "1 item found...", and 3 gives "3 items found...".
            lblProgress.Text = System.String.Format("{0} item{1} found...", m_cFoundItems, IIf(m_cFoundItems = 1, "", "s"))
            lblProgress.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Draws the label text itself, centred horizontally across the label's full width.
    ''' </summary>
    Public Sub OnLabelPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles lblProgress.Paint
        Dim g As Graphics = e.Graphics
        Dim rect As RectangleF = New RectangleF(0, 0, lblProgress.Width, lblProgress.Height)
        Dim format As StringFormat = StringFormat.GenericDefault
        format.Alignment = StringAlignment.Center

        ' The background is cleared first so that a shorter new text leaves none of the old text
        ' behind.
        g.Clear(lblProgress.BackColor)
        g.DrawString(lblProgress.Text, lblProgress.Font, SystemBrushes.ControlText, rect, format)
        format.Dispose()
    End Sub

    ''' <summary>
    ''' Set while one side of the check box/queue sync is writing. For example, ticking the box
    ''' calls QueueShutdown, and if that raises OnShutdownQueued the flag is already set, so the box
    ''' is not rewritten.
    ''' </summary>
    Private m_bIgnore As Boolean = False
    Private Sub OnShutdownQueued()
        ' Any exception while updating the box is swallowed.
        Try
            If Not m_bIgnore Then
                m_bIgnore = True
                cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()
                m_bIgnore = False
            End If
        Catch
        End Try
    End Sub

    Private Sub OnShutdownCheckBoxChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbShutdown.CheckedChanged
        If Not m_bIgnore Then
            m_bIgnore = True
            If cbShutdown.Checked Then
                DeferredShutdown.QueueShutdown()
            Else
                DeferredShutdown.Clear()
            End If
            m_bIgnore = False
        End If
    End Sub

    Public Overrides Sub CancelOperations()
        MyBase.CancelOperations()

        ' Copied to a local because the worker sets m_thread to Nothing itself when it finishes.
        Dim worker As Thread = m_thread
        If Not worker Is Nothing Then
            ' Abort raises ThreadAbortException inside ThreadProc, which catches it there, so
            ' NavigateAway is never reached.
            worker.Abort()
            m_thread = Nothing
        End If
    End Sub

    Private Sub ThreadProc()
        Try
            ' Counted once when the run starts, even if it is cancelled later.
            Statistics.TotalScans += 1

            Thread.Sleep(1000)

            For Each chk As CheckBox In m_alChecked
                ' Tag must hold an ItemCategory, or the conversion fails.
                Dim cat As ItemCategory = chk.Tag

                ' Categories without their own scanner are matched here against ItemHelper
                ' readers, and only the first matching branch runs. A category that matches no
                ' branch adds nothing but still advances the bar.
                If cat.Scanner Is Nothing Then

                    If ItemCategory.Check(cat, ItemCategories.InternetExplorerAddressBarHistory) Then
                        ItemHelper.GetAddressBarHistory(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.InternetExplorerCache) Then
                        ItemHelper.GetInternetExplorerCacheItems(m_list, False, False)

                    ElseIf ItemCategory.Check(cat, ItemCategories.InternetExplorerCookies) Then
                        ItemHelper.GetInternetExplorerCacheItems(m_list, True, False)

                    ElseIf ItemCategory.Check(cat, ItemCategories.InternetExplorerVisitedURLs) Then
                        ' The third flag selects visited URLs; the second flag, used above,
                        ' selects cookies.
                        ItemHelper.GetInternetExplorerCacheItems(m_list, False, True)

                        Try
                            ' One history entry is added only when the COM class with this CLSID
                            ' can be created and cast to IUrlHistoryStg2. Any failure skips the
                            ' entry silently.
                            Dim clsid As New Guid("3C374A40-BAE4-11CF-BF7D-00AA006946EE")
                            Dim comType As Type = Type.GetTypeFromCLSID(clsid, True)
                            Dim obj As Object = Activator.CreateInstance(comType)
                            Dim pUrlStg As NativeMethods.IUrlHistoryStg2 = CType(obj, NativeMethods.IUrlHistoryStg2)

                            m_list.Add(New InternetExplorerHistoryItem(cat))
                        Catch
                        End Try

                    ElseIf ItemCategory.Check(cat, ItemCategories.InternetExplorerAutoComplete) Then
                        ItemHelper.GetInternetExplorerData(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxHistory) Then
                        ' Two readers feed the same list for one category, as they also do for
                        ' downloads below.
                        ItemHelper.GetFireFoxHistory(m_list)
                        ItemHelper.GetFireFoxHistorySQL(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxCookies) Then
                        ItemHelper.GetFireFoxCookieItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxCache) Then
                        ItemHelper.GetFireFoxCacheItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxSavedForms) Then
                        ItemHelper.GetFireFoxSavedFormItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxPasswords) Then
                        ItemHelper.GetFireFoxSavedPasswords(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.FireFoxDownloads) Then
                        ItemHelper.GetFireFoxDownloadHistory(m_list)
                        ItemHelper.GetFireFoxDownloadHistorySQL(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Documents) Then
                        ItemHelper.GetDocumentHistory(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.RecycleBin) Then
                        ItemHelper.GetRecycledItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Run) Then
                        ItemHelper.GetRunHistory(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Search) Then
                        ItemHelper.GetSearchedItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.WindowsTemp) Then
                        ItemHelper.GetWindowsTemporaryItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.StartMenuClick) Then
                        ItemHelper.GetStartMenuClickHistory(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.StartMenuOrder) Then
                        ItemHelper.GetStartMenuItemsOrder(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Temp) Then
                        ItemHelper.GetTemporaryItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Clipboard) Then
                        ItemHelper.GetClipboardItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.Paint) Then
                        ItemHelper.GetPaintItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.WordPad) Then
                        ItemHelper.GetWordPadItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.MediaPlayerHistory) Then
                        ItemHelper.GetMediaPlayerItems(m_list)

                    ElseIf ItemCategory.Check(cat, ItemCategories.MediaPlayerLists) Then
                        ItemHelper.GetMediaPlayerListItems(m_list)
                    End If

                Else
                    ' Categories that carry their own scanner handle themselves.
                    cat.Scanner.Scan(m_list, cat)
                End If


                ' Called once per category whatever was found, so the bar ends at its maximum.
                UpdateProgressBar()
                Thread.Sleep(75)
            Next

            ' After the pause, m_thread is cleared so that CanGoForward is already True when
            ' GoForward asks.
            Thread.Sleep(1500)
            m_thread = Nothing

            NavigateAway()
        Catch abort As ThreadAbortException
        End Try
    End Sub

    Public Delegate Sub UpdateProgressBarDelegate()
    Private Sub UpdateProgressBar()
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressBarDelegate(AddressOf UpdateProgressBar))
        Else
            ' One step per finished category.
            pbStatus.Value += 1
        End If
    End Sub

    Public Delegate Sub NavigateAwayDelegate()
    Private Sub NavigateAway()
        If Me.InvokeRequired Then
            Me.Invoke(New NavigateAwayDelegate(AddressOf NavigateAway))
        Else
            ' Wizard can be Nothing once the page has left the wizard.
            If Not Wizard Is Nothing Then
                Wizard.GoForward()
            End If
        End If
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        ' The results page gets the same list object the scan filled.
        Return New AeroWizardScanResultsPage(m_alChecked, m_dict, m_dictControls, m_list)
    End Function

    ''' <summary>
    ''' The page cannot be closed while it is shown.
    ''' </summary>
    Public Overrides ReadOnly Property CanClose() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The page moves on by itself through NavigateAway, so no forward button is needed.
    ''' </summary>
    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoForward() As Boolean
        Get
            ' True only after the worker has finished or been cancelled.
            Return m_thread Is Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property KeepInHistory() As Boolean
        Get
            ' Back never returns to this page, which is why the shutdown handler is removed when
            ' the page leaves its parent.
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property AllowResizing() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsBusy() As Boolean
        Get
            ' The page always reports itself as busy.
            Return True
        End Get
    End Property


    Public Overrides ReadOnly Property ShouldPreventScreensaverAndShutdown() As Boolean
        Get
            ' Screensaver and shutdown stay blocked for as long as this page is shown.
            Return True
        End Get
    End Property

End Class
