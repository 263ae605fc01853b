' Shows the results of a scan grouped into sections, each with its categories. The user picks
' which categories to erase, and the page then leads on to deletion. Reload calls PopulateItems,
' which builds fresh checkboxes, logos and count/size labels from the dictionaries given to the
' constructor; RecountItems then derives each checkbox state from the items' Excluded flags. The
' checkbox handlers write the choices back as Excluded flags on the shared item list, and
' m_bSuspend stops the handlers from recounting while the code itself is changing checkbox states.
' GetNextPage either moves to the deletion page after its confirmations, or shows the info panel
' and stays on this page.
Imports System.Diagnostics.CodeAnalysis
Imports InstantCleanerPro.Scanner
Friend Class AeroWizardScanResultsPage
#Region "Constructor"
    ''' <summary>
    ''' Only stores the caller's collections; no controls are built until Reload runs PopulateItems.
    ''' PopulateItems removes entries from alChecked, so the caller's ArrayList object is changed in
    ''' place.
    ''' </summary>
    <SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
    Public Sub New(ByVal alChecked As ArrayList, _
                   ByVal dict As Hashtable, _
                   ByVal dictControls As Hashtable, _
                   ByVal list As BasicItemList)
        InitializeComponent()
        m_alChecked = alChecked
        m_oldDict = dict
        m_oldDictControls = dictControls
        m_list = list
        lblInfo.Text = "Please purchase Instant Cleaner Pro in order to be able to erase the selected items." & vbCrLf & "Click here to &learn more..."
    End Sub
#End Region
    ''' <summary>
    ''' Checkboxes whose Tag is an ItemCategory. PopulateItems prunes the ones that have no matching
    ''' items.
    ''' </summary>
    Private m_alChecked As ArrayList
    ''' <summary>
    ''' Maps each source section checkbox (Tag is a ScanSection) to an ArrayList of its category
    ''' checkboxes. PopulateItems copies their text, font, colour and Tag into new controls.
    ''' </summary>
    Private m_oldDict As Hashtable
    Private m_oldDictControls As Hashtable
    ' all items on pape; checkbox has collection of CheckBoxes inside
    Private m_dict As New Hashtable
    ' each delete item is mathed with its main category item
    Private m_dictControls As New Hashtable
    ' label with item counts; key is checkbox
    Private m_dictLabelsCount As New Hashtable
    ' label with total size: key is checkbox
    Private m_dictLabelsSize As New Hashtable
    ''' <summary>
    ''' Maps each "Details..." MenuItem to the section or category checkbox that owns it, so
    ''' OnDetailsClicked can find its target.
    ''' </summary>
    Private m_dictMenuItems As New Hashtable
    ' there is only one list for this wizard page
    Private m_list As BasicItemList
    ''' <summary>
    ''' The singular format is used when the count is exactly 1, otherwise the plural one, e.g. 1
    ''' gives "1 item" and 0 gives "0 items".
    ''' </summary>
    Private m_strFormatCountOne As String = "{0} item"
    Private m_strFormatCount As String = "{0} items"
    ''' <summary>
    ''' True while this class itself changes checkbox states, so the CheckedChanged handlers skip
    ''' cascading or recounting.
    ''' </summary>
    Private m_bSuspend As Boolean = False
    Private m_strToolTip As String = "Right-click for details..."
    Private m_strIconToolTip As String = "Click for details..."
    ''' <summary>
    ''' Result of the last confirmation dialog. It starts as Yes, so nothing is blocked before the
    ''' dialog has been shown.
    ''' </summary>
    Private m_tConfirmResult As DialogResult = DialogResult.Yes
    Private m_tConfirmPos As Point

    ''' <summary>
    ''' Short-circuits on the first non-excluded item that is in a browser category or whose
    ''' category reports AffectsInternetBrowsers. GetNextPage uses it only when a browser is
    ''' running.
    ''' </summary>
    Private Function HasInternetExplorerOrFireFoxItems() As Boolean
        For Each item As BasicItem In m_list
            If Not item.Excluded AndAlso ( _
            ItemCategory.Check(item.Category, _
                               ItemCategories.FireFoxCache, _
                               ItemCategories.FireFoxCookies, _
                               ItemCategories.FireFoxDownloads, _
                               ItemCategories.FireFoxHistory, _
                               ItemCategories.FireFoxPasswords, _
                               ItemCategories.FireFoxSavedForms, _
                               ItemCategories.InternetExplorerAddressBarHistory, _
                               ItemCategories.InternetExplorerAutoComplete, _
                               ItemCategories.InternetExplorerCache, _
                               ItemCategories.InternetExplorerCookies, _
                               ItemCategories.InternetExplorerVisitedURLs _
                               ) _
                               OrElse item.Category.AffectsInternetBrowsers) Then

                Return True

            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same pattern as the browser check, limited to the media player list category.
    ''' </summary>
    Private Function HasMediaPlayerItems() As Boolean
        For Each item As BasicItem In m_list
            If Not item.Excluded AndAlso ( _
            ItemCategory.Check(item.Category, _
                               ItemCategories.MediaPlayerLists _
                               ) _
                               ) Then
                Return True

            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returning Nothing keeps the wizard on this page. If every item is excluded, it goes straight
    ''' to the finish page without any dialogs.
    ''' </summary>
    Public Overrides Function GetNextPage() As AeroWizardPage
        If GetNonExcludedItemCount() = 0 Then
            Return New AeroWizardFinishPage(True, False, Nothing)
        Else
            ' A registered or trial user gets the confirmation steps and then the deletion page.
            ' Any other user only sees the info panel and stays here.
            If Settings.IsRegistered OrElse Settings.CanTry Then
                ' check if the confirmation message is enabled
                If Not Wizard.IsAutomated Then
                    ' if set to 'always show' show confirmation dialog
                    If Settings.ReadInteger(Settings.ShowConfirmationDialog) <> Settings.DoNot Then
                        ' The dialog appears unless the stored setting equals DoNot; answering No
                        ' or Cancel keeps the user on this page.
                        Dim conf As New AeroWizardScanPageConfimationDialog(Me.m_tConfirmPos)
                        conf.StartPosition = FormStartPosition.Manual
                        conf.ShowDialog()
                        m_tConfirmResult = conf.DialogResult
                        conf.Dispose()
                        Select Case m_tConfirmResult
                            Case DialogResult.No, DialogResult.Cancel
                                Return Nothing
                        End Select
                    End If
                    ' The running-application checks are made only when CheckBeforeScans is on.
                    ' Each one asks only if relevant items are still included.
                    If Settings.CheckBeforeScans Then
                        If Helper.IsAnyBrowserRunning AndAlso Me.HasInternetExplorerOrFireFoxItems Then
                            ' Generate the confirmation message
                            Dim result As DialogResult = MessageBox.Show( _
                            "Internet Explorer or FireFox is currently running. Do you want to continue and erase the selected items anyway?", _
                            "Instant Cleaner Pro", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.No OrElse result = DialogResult.Cancel Then
                                Return Nothing
                            End If
                        End If
                        If Helper.IsMediaPlayerRunning AndAlso HasMediaPlayerItems() Then
                            Dim result As DialogResult = MessageBox.Show( _
                             "Windows Media Player is currently running. Please close it before you continue erasing the files." & vbNewLine & vbNewLine & "Do you want to continue and continue and erase the selected items anyway?", _
                             "Instant Cleaner Pro", _
                             MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            If result = DialogResult.No OrElse result = DialogResult.Cancel Then
                                Return Nothing
                            End If
                        End If
                    End If
                End If
                ' Passes the same list whose Excluded flags the checkboxes have set, so only the
                ' included items go to deletion.
                Return New AeroWizardDeletionProgressPage(m_list, False)
            Else
                ' If the panel is already visible, it is flashed twice: about 200 ms highlighted
                ' and then 200 ms normal, four pauses (roughly 800 ms) in all. DoEvents lets each
                ' colour change paint before the thread sleeps.
                If pnlInfo.Visible Then
                    For i As Integer = 0 To 1
                        OnInfoPanelMouseEnter(Me, EventArgs.Empty)
                        Helper.DoEvents(Me)
                        Threading.Thread.Sleep(200)
                        OnInfoPanelMouseLeave(Me, EventArgs.Empty)
                        Helper.DoEvents(Me)
                        Threading.Thread.Sleep(200)
                    Next
                    Return Nothing
                Else

                    ' Otherwise the panel slides open from height 0 back to its designed height,
                    ' one pixel per DoEvents step. For example, a 40-pixel panel takes 40 steps;
                    ' without resizing it jumps there at once.
                    Dim h As Integer = pnlInfo.Height
                    pnlInfo.Height = 0
                    pnlInfo.Visible = True
                    pnlSeparator.Visible = True

                    If Helper.DoResizing Then
                        For i As Integer = 0 To h - 1
                            pnlInfo.Height += 1
                            Helper.DoEvents(Me)
                        Next
                    Else
                        pnlInfo.Height = h
                    End If

                    Return Nothing
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' PopulateItems must run first, because it recreates m_dict and the label dictionaries that
    ''' RecountItems and HideNextIfNecessary read. Scrolling is switched back on only after the
    ''' controls have been rebuilt.
    ''' </summary>
    Public Overrides Sub Reload()
        pnlItems.AutoScroll = False
        Me.PopulateItems()
        pnlItems.AutoScroll = True
        For Each cb As CheckBox In m_dict.Keys
            RecountItems(cb)
        Next
        HideNextIfNecessary()
        MyBase.Reload()
    End Sub

#Region "Count and recount routines"
    ''' <summary>
    ''' Adds to the caller's count and totalSize without resetting them, so callers must start them
    ''' at zero or they get running sums. Excluded items are skipped.
    ''' </summary>
    Private Sub GetItemInfo(ByVal filter As ItemCategory, ByRef count As Integer, ByRef totalSize As Long)
        For Each item As BasicItem In m_list
            If ItemCategory.Check(item.Category, filter) AndAlso Not item.Excluded Then
                count += 1
                totalSize += item.Size
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts excluded items too, so layout and sorting depend only on what the scan found, not on
    ''' the current selection.
    ''' </summary>
    Private Sub GetItemInfoWithExcluded(ByVal filter As ItemCategory, ByRef count As Integer, ByRef totalSize As Long)
        For Each item As BasicItem In m_list
            If ItemCategory.Check(item.Category, filter) Then
                count += 1
                totalSize += item.Size
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts included items across every category. Zero sends GetNextPage to the finish page.
    ''' </summary>
    Private Function GetNonExcludedItemCount() As Integer
        Dim nResult As Integer = 0

        For Each item As BasicItem In m_list
            If Not item.Excluded Then
                nResult += 1
            End If
        Next

        Return nResult
    End Function

    ''' <summary>
    ''' For one category, nTypeAll counts every matching item and nTypeChecked only the non-excluded
    ''' ones. Both accumulate on the caller's values.
    ''' </summary>
    Private Sub GetNonExcludedItemCount(ByVal category As ItemCategory, ByRef nTypeChecked As Integer, ByRef nTypeAll As Integer)
        For Each item As BasicItem In m_list
            If ItemCategory.Check(item.Category, category) Then
                nTypeAll += 1
                If Not item.Excluded Then
                    nTypeChecked += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' nChecked accumulates on the caller's value, while nAll is overwritten with this section's
    ''' child count. A child in the Indeterminate state counts as checked, because CheckBox.Checked
    ''' is true for any state other than Unchecked.
    ''' </summary>
    Private Sub GetItemCount(ByVal cb As CheckBox, ByRef nChecked As Integer, ByRef nAll As Integer)
        Dim items As ArrayList = CType(m_dict(cb), ArrayList)
        For Each child As CheckBox In items
            If child.Checked Then
                nChecked += 1
            End If
        Next
        nAll = items.Count
    End Sub

    ''' <summary>
    ''' Rebuilds one section from item data. Each child gets a tri-state and a count and size of its
    ''' included items; the section gets totals and its own state.
    ''' </summary>
    Private Sub RecountItems(ByVal cb As CheckBox)
        Dim nChecked, nAllItemsCount As Integer
        nChecked = 0
        nAllItemsCount = 0
        Me.GetItemCount(cb, nChecked, nAllItemsCount)
        Dim itemsCount As Integer = 0
        Dim total As Long = 0
        For Each child As CheckBox In CType(m_dict(cb), ArrayList)
            Dim nAllNonExcludedCount As Integer = 0
            Dim nAllWithExcludedCount As Integer = 0
            Dim nAllItemsSize As Long = 0
            Me.GetNonExcludedItemCount(CType(child.Tag, ItemCategory), nAllNonExcludedCount, nAllWithExcludedCount)
            ' Example: 5 matching items with 2 excluded gives 3 against 5, so the child becomes
            ' Indeterminate and its label reads "3 items". 0 included gives Unchecked, and 5 of 5
            ' gives Checked.
            If nAllNonExcludedCount = 0 Then
                child.Checked = False
            ElseIf nAllNonExcludedCount = nAllWithExcludedCount Then
                child.Checked = True
            Else
                child.CheckState = CheckState.Indeterminate
            End If
            If nAllNonExcludedCount = 1 Then
                CType(m_dictLabelsCount(child), Label).Text = String.Format(m_strFormatCountOne, nAllNonExcludedCount)
            Else
                CType(m_dictLabelsCount(child), Label).Text = String.Format(m_strFormatCount, nAllNonExcludedCount)
            End If
            ' Sums the size of the child's included items for its size label; only nAllItemsSize
            ' from this call is displayed.
            Me.GetItemInfo(CType(child.Tag, ItemCategory), nAllNonExcludedCount, nAllItemsSize)
            CType(m_dictLabelsSize(child), Label).Text = FileSize.GetFileSize(nAllItemsSize)
            ' Children that are still checked, including Indeterminate ones, add their included
            ' items to the section's count and size totals.
            If child.Checked Then
                Me.GetItemInfo(CType(child.Tag, ItemCategory), itemsCount, total)
            End If
        Next
        ' Counted again because the loop above may have changed the children's states.
        nChecked = 0
        nAllItemsCount = 0
        Me.GetItemCount(cb, nChecked, nAllItemsCount)
        If itemsCount = 1 Then
            CType(m_dictLabelsCount(cb), Label).Text = String.Format(m_strFormatCountOne, itemsCount)
        Else
            CType(m_dictLabelsCount(cb), Label).Text = String.Format(m_strFormatCount, itemsCount)
        End If
        CType(m_dictLabelsSize(cb), Label).Text = FileSize.GetFileSize(total)
        ' Suspended so that OnMainItemCheckedUnchecked does not push the section state down to
        ' every child, which would wipe out a partial selection.
        Me.m_bSuspend = True
        ' Example: 3 children with 2 checked and included items present gives Indeterminate; 3 of
        ' 3 gives Checked; no included items gives Unchecked whatever the children show.
        If itemsCount > 0 Then
            If nChecked = nAllItemsCount Then
                cb.CheckState = CheckState.Checked
            Else
                cb.CheckState = CheckState.Indeterminate
            End If
        Else
            cb.CheckState = CheckState.Unchecked
        End If
        Me.m_bSuspend = False
    End Sub
    ''' <summary>
    ''' Sums the checked children over every section in m_dict and enables the forward button only
    ''' when that sum is above zero, returning the same test. Without a wizard it returns False and
    ''' changes nothing.
    ''' </summary>
    Private Function HideNextIfNecessary() As Boolean
        Dim nItems, nItemsChecked As Integer
        If Not (Wizard Is Nothing) Then
            For Each cb As CheckBox In m_dict.Keys
                Me.GetItemCount(cb, nItemsChecked, nItems)
            Next
            Wizard.ForwardButtonNecessaryChange(nItemsChecked > 0)
            Return nItemsChecked > 0
        Else
            Return False
        End If
    End Function
#End Region
#Region "Creating controls"
    ''' <summary>
    ''' Adds a right-aligned grey label in a 100-pixel column on the checkbox's row and records it
    ''' by checkbox for later updates. The count column sits two columns from the right edge and the
    ''' size column one column from it. For example, a client width of 600 puts the count label at
    ''' X=384 and the size label at X=484.
    ''' </summary>
    Private Sub AddLabelItem(ByVal cb As CheckBox, ByVal data As Object, ByVal isMainItem As Boolean, ByVal isItemCount As Boolean)

        Dim labelLocation As System.Drawing.Point = cb.Location

        ' determine size of one panel (either item count or size)
        Dim panelWidth As Integer = 100


        ' determine number of panels for item count and size
        Dim panels As Integer = CType(IIf(isItemCount, 2, 1), Integer)

        ' move to columns (from the right side)
        labelLocation.X = Me.ClientSize.Width - (panels * panelWidth) - 16

        Dim lblValue As New Label
        If isItemCount Then
            ' For counts, data is a boxed Integer; for sizes it is a Long that FileSize formats.
            If CType(data, Integer) = 1 Then
                lblValue.Text = String.Format(m_strFormatCountOne, data)
            Else
                lblValue.Text = String.Format(m_strFormatCount, data)
            End If
            Me.m_dictLabelsCount(cb) = lblValue
        Else
            lblValue.Text = FileSize.GetFileSize(CType(data, Long))
            Me.m_dictLabelsSize(cb) = lblValue
        End If
        If isMainItem Then
            lblValue.ForeColor = Drawing.Color.DimGray
        Else
            lblValue.ForeColor = Drawing.Color.DarkGray
        End If
        lblValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        lblValue.TextAlign = ContentAlignment.TopRight
        lblValue.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblValue.ClientSize = New System.Drawing.Size(panelWidth, cb.Height)
        lblValue.Location = labelLocation
        Me.pnlItems.Controls.Add(lblValue)
    End Sub
    ''' <summary>
    ''' Throws away all previous dictionaries and panel controls and rebuilds them. Handlers and
    ''' menu entries therefore belong only to the controls created here.
    ''' </summary>
    Private Sub PopulateItems()
        m_dict = New Hashtable
        m_dictControls = New Hashtable
        m_dictLabelsCount = New Hashtable
        m_dictLabelsSize = New Hashtable
        m_dictMenuItems = New Hashtable
        pnlItems.Controls.Clear()
        ' Runs backwards so that Remove does not shift the elements still to be visited. A
        ' category is dropped when no item matches it, whether or not that item is excluded.
        For j As Integer = m_alChecked.Count - 1 To 0 Step -1
            Dim cbChecked As CheckBox = CType(m_alChecked(j), CheckBox)
            Dim cat As ItemCategory = CType(cbChecked.Tag, ItemCategory)
            Dim cnt As Integer = 0
            For Each item As BasicItem In m_list
                If ItemCategory.Check(item.Category, cat) Then
                    cnt += 1
                End If
            Next
            If cnt = 0 Then
                m_alChecked.Remove(cbChecked)
            End If
        Next
        ' Section headers start at X=88, which leaves room on their left for a 72-pixel logo;
        ' category rows are indented 16 pixels and spaced by their height plus 3.
        Dim offset As Point = New Point(88, 2)
        Dim rowLocation As Point = offset
        Dim indent As Integer = 16
        Dim upDown As Integer = 3
        Dim paddingRight As Integer = -8
        Dim index As Integer = 0
        rowLocation.Offset(indent, 0)
        ' The keys are copied into an array so that SortCategories can reorder them; a Hashtable
        ' has no usable order of its own.
        Dim catArray(m_oldDict.Keys.Count - 1) As CheckBox
        m_oldDict.Keys.CopyTo(catArray, 0)
        SortCategories(catArray)
        For Each cbOldSection As CheckBox In catArray
            Dim arrayItems As ArrayList = CType(m_oldDict(cbOldSection), ArrayList)
            Dim arrayItemsNew As New ArrayList
            Dim cbSection As New CheckBox
            cbSection.Name = cbOldSection.Name
            cbSection.Text = cbOldSection.Text
            ' Starts checked; RecountItems in Reload later sets the state that matches the items.
            cbSection.Checked = True
            cbSection.ForeColor = cbOldSection.ForeColor
            cbSection.Font = cbOldSection.Font
            cbSection.FlatStyle = cbOldSection.FlatStyle
            cbSection.Tag = cbOldSection.Tag
            cbSection.Location = offset
            cbSection.ClientSize = cbOldSection.ClientSize
            toolTip.SetToolTip(cbSection, m_strToolTip)
            Dim menuContext As New ContextMenu()
            Dim mnuDetails As New MenuItem("&Details...", New EventHandler(AddressOf OnDetailsClicked))
            menuContext.MenuItems.Add(mnuDetails)
            cbSection.ContextMenu = menuContext
            Me.m_dictMenuItems(mnuDetails) = cbSection
            cbSection.TabIndex = index
            index += 1
            AddHandler cbSection.CheckedChanged, AddressOf OnMainItemCheckedUnchecked
            ' Moves the row cursor below the section header before the category rows are placed.
            rowLocation.Offset(0, upDown + cbSection.Height)
            Dim pb As New PictureBox
            pb.Size = New Size(72, 72)
            pb.Image = CType(cbSection.Tag, ScanSection).Logo
            ' The logo ends 8 pixels before the header, e.g. X = 88 - 8 - 72 = 8 for the section
            ' column.
            Dim logoLocation As Point = New Point(offset.X + paddingRight - pb.ClientSize.Width, offset.Y)
            pb.Location = logoLocation
            pb.Tag = cbSection
            Me.pnlItems.Controls.Add(pb)
            Dim totalAll As Integer = 0
            Dim totalSize As Long = 0

            For Each cbOldCategory As CheckBox In arrayItems
                Dim itemsCount As Integer = 0
                Dim total As Long = 0
                ' Counts include excluded items, so a category whose items are all excluded still
                ' gets a row and can be re-checked.
                Me.GetItemInfoWithExcluded(CType(cbOldCategory.Tag, ItemCategory), itemsCount, total)

                totalAll += itemsCount
                totalSize += total
                ' A category with no items at all gets no row, no labels and no entry in
                ' m_dictControls.
                If itemsCount > 0 Then
                    Dim cbCategory As New CheckBox
                    cbCategory.Name = cbOldCategory.Name
                    cbCategory.Text = cbOldCategory.Text
                    cbCategory.Checked = True
                    cbCategory.ForeColor = cbOldCategory.ForeColor
                    cbCategory.Font = cbOldCategory.Font
                    cbCategory.Tag = cbOldCategory.Tag
                    cbCategory.FlatStyle = cbOldCategory.FlatStyle
                    cbCategory.Location = rowLocation
                    cbCategory.ClientSize = cbSection.ClientSize
                    Me.toolTip.SetToolTip(cbCategory, m_strToolTip)
                    Dim categoryMenu As New ContextMenu()
                    Dim mnuCategoryDetails As New MenuItem("&Details...", New EventHandler(AddressOf OnDetailsClicked))
                    categoryMenu.MenuItems.Add(mnuCategoryDetails)
                    cbCategory.ContextMenu = categoryMenu
                    m_dictMenuItems(mnuCategoryDetails) = cbCategory
                    cbCategory.TabIndex = index
                    index += 1
                    pnlItems.Controls.Add(cbCategory)
                    Me.m_dictControls.Add(cbCategory, cbSection)
                    arrayItemsNew.Add(cbCategory)
                    AddHandler cbCategory.CheckedChanged, AddressOf OnItemCheckedUnchecked
                    Me.AddLabelItem(cbCategory, itemsCount, False, True)
                    Me.AddLabelItem(cbCategory, total, False, False)
                    rowLocation.Offset(0, upDown + cbCategory.Height)
                End If
            Next
            ' Keeps the next section below this logo. For example, the first logo ends at Y = 2 +
            ' 72 = 74, so a section with one short row is pushed down to 74.
            If rowLocation.Y < logoLocation.Y + pb.Height Then
                rowLocation.Y = logoLocation.Y + pb.Height
            End If
            ' An empty section is shown as a plain label plus "No items found". Its checkbox never
            ' joins the panel or m_dict, so recounting and the forward-button check skip it.
            If totalAll = 0 Then
                Dim lbl As New Label
                lbl.Text = cbSection.Text
                lbl.ForeColor = cbSection.ForeColor
                lbl.FlatStyle = System.Windows.Forms.FlatStyle.System
                lbl.Location = cbSection.Location
                lbl.ClientSize = cbSection.ClientSize
                pnlItems.Controls.Add(lbl)
                Dim lblNone As New Label
                lblNone.Text = "No items found"
                lblNone.ForeColor = Drawing.Color.DarkGray
                lblNone.FlatStyle = System.Windows.Forms.FlatStyle.System
                lblNone.Location = New Point(lbl.Location.X + indent, lbl.Location.Y + lbl.ClientSize.Height + upDown)
                lblNone.ClientSize = cbSection.ClientSize
                pnlItems.Controls.Add(lblNone)
                pb.ContextMenu = Nothing
                toolTip.SetToolTip(cbSection, Nothing)
            Else
                toolTip.SetToolTip(pb, m_strIconToolTip)
                pb.Cursor = Cursors.Hand
                AddHandler pb.MouseUp, AddressOf OnCategoryIconMouseUp
                ' Only sections with items are added to m_dict, so Reload, HideNextIfNecessary and
                ' the detail handlers only ever see those sections.
                m_dict.Add(cbSection, arrayItemsNew)
                pnlItems.Controls.Add(cbSection)
                pb.ContextMenu = cbSection.ContextMenu
                toolTip.SetToolTip(cbSection, m_strToolTip)
                Me.AddLabelItem(cbSection, totalAll, True, True)
                Me.AddLabelItem(cbSection, totalSize, True, False)
            End If
            ' Leaves a 6-pixel gap between sections, and the next header goes back to the
            ' unindented column.
            rowLocation.Offset(0, 2 * upDown)
            offset = rowLocation
            offset.Offset(-indent, 0)
        Next
    End Sub
#End Region
#Region "Category sorter"
    ''' <summary>
    ''' Sorts in place: sections with more items (excluded ones included) come first, and equal
    ''' counts are ordered by text. For example, sections with 3 and 5 items come out as the 5-item
    ''' one first; two sections with 4 items each are ordered alphabetically. If an exception
    ''' occurs, the array keeps whatever order it had reached.
    ''' </summary>
    Private Sub SortCategories(ByVal categories() As CheckBox)
        Dim itemCounts As New Hashtable(categories.Length)
        For Each cb As CheckBox In categories
            Dim arr As ArrayList = CType(Me.m_oldDict(cb), ArrayList)
            Dim cnt As Integer = 0
            For Each child As CheckBox In arr
                Dim itemsCount As Integer = 0
                Dim total As Long = 0
                Me.GetItemInfoWithExcluded(CType(child.Tag, ItemCategory), itemsCount, total)
                cnt += itemsCount
            Next
            itemCounts(cb) = cnt
        Next
        Try
            For i As Integer = 0 To categories.Length - 2
                For j As Integer = i + 1 To categories.Length - 1
                    ' Counts come from the table built above, so a comparison never rescans the
                    ' item list.
                    Dim ii As Integer = CType(itemCounts(categories(i)), Integer)
                    Dim jj As Integer = CType(itemCounts(categories(j)), Integer)
                    If ii < jj Then
                        Dim temp As CheckBox = categories(i)
                        categories(i) = categories(j)
                        categories(j) = temp
                    ElseIf (ii = jj) Then
                        ' Accelerator ampersands are removed first, so "&Cache" compares as
                        ' "Cache".
                        If categories(i).Text.Replace("&", "").CompareTo(categories(j).Text.Replace("&", "")) > 0 Then
                            Dim temp As CheckBox = categories(i)
                            categories(i) = categories(j)
                            categories(j) = temp
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Return
        End Try
    End Sub
#End Region
#Region "Handling visibility and text changes"
    ''' <summary>
    ''' The user toggled a section. Its state is copied to every child while suspended, so each
    ''' child handler only updates the Excluded flags; a single recount and button check follow at
    ''' the end.
    ''' </summary>
    Private Sub OnMainItemCheckedUnchecked(ByVal sender As Object, ByVal e As EventArgs)
        If m_bSuspend Then
            Return
        End If
        m_bSuspend = True
        Dim cb As CheckBox = CType(sender, CheckBox)
        Dim arr As ArrayList = CType(Me.m_dict(cb), ArrayList)
        For Each child As CheckBox In arr
            child.Checked = cb.Checked
        Next
        m_bSuspend = False
        Me.RecountItems(cb)
        Me.HideNextIfNecessary()
    End Sub
    ''' <summary>
    ''' The Excluded flags are written before the suspend check, so a cascade from the section still
    ''' reaches the items even though the recount is skipped.
    ''' </summary>
    Private Sub OnItemCheckedUnchecked(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As CheckBox = CType(sender, CheckBox)
        Dim cat As ItemCategory = CType(cb.Tag, ItemCategory)
        For Each item As BasicItem In m_list
            If ItemCategory.Check(item.Category, cat) Then
                ' Every item of the category is included or excluded together, matching the single
                ' checkbox.
                item.Excluded = Not (cb.Checked)
            End If
        Next
        If m_bSuspend Then
            Return
        End If
        ' m_dictControls gives the section that owns this child, so only that section is
        ' recounted.
        Me.RecountItems(CType(Me.m_dictControls(sender), CheckBox))
        Me.HideNextIfNecessary()
    End Sub
    ''' <summary>
    ''' A section's menu opens details for all of its listed categories; a category's menu opens
    ''' details for that category alone.
    ''' </summary>
    Private Sub OnDetailsClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim mi As MenuItem = CType(sender, MenuItem)
        Dim cb As CheckBox = CType(Me.m_dictMenuItems(mi), CheckBox)
        ' The Tag type tells a section (ScanSection) apart from a category checkbox.
        If cb.Tag.GetType Is GetType(ScanSection) Then
            Dim arr As ArrayList = CType(Me.m_dict(cb), ArrayList)
            Dim cat(arr.Count - 1) As ItemCategory
            Dim lbl(arr.Count - 1) As String
            For i As Integer = 0 To arr.Count - 1
                Dim c As CheckBox = CType(arr(i), CheckBox)
                cat(i) = CType(c.Tag, ItemCategory)
                lbl(i) = c.Text.Replace("&", "")
            Next
            Wizard.Page = New AeroWizardDetailsPage(m_list, cb.Text, lbl, cat)
        Else
            Wizard.Page = New AeroWizardDetailsPage(m_list, cb.Text, New String() {cb.Text.Replace("&", "")}, New ItemCategory() {CType(cb.Tag, ItemCategory)})
        End If
    End Sub
    ''' <summary>
    ''' Hover highlight for the info panel; GetNextPage also calls it directly to flash the panel.
    ''' </summary>
    Private Sub OnInfoPanelMouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles lblInfo.MouseEnter, pnlInfo.MouseEnter, lblInfoClose.MouseEnter
        pnlInfo.BackColor = SystemColors.Highlight
        pnlInfo.ForeColor = SystemColors.HighlightText
    End Sub
    Private Sub OnInfoPanelMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles lblInfo.MouseLeave, pnlInfo.MouseLeave, lblInfoClose.MouseLeave
        pnlInfo.BackColor = SystemColors.Info
        pnlInfo.ForeColor = SystemColors.ControlText
    End Sub
    ''' <summary>
    ''' Clicking the panel opens the web page and then hides both the panel and its separator.
    ''' </summary>
    Private Sub OnInfoPanelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles pnlInfo.Click, lblInfo.Click
        Helper.OpenPage("http://www.cleaner-product.example")
        pnlInfo.Visible = False
        pnlSeparator.Visible = False
    End Sub
    ''' <summary>
    ''' Only the left button opens details, because the logo shares its section's context menu for
    ''' right-clicks.
    ''' </summary>
    Private Sub OnCategoryIconMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim cb As CheckBox = CType(CType(sender, PictureBox).Tag, CheckBox)
            If cb.Tag.GetType Is GetType(ScanSection) Then
                Dim arr As ArrayList = CType(Me.m_dict(cb), ArrayList)
                If Not (arr Is Nothing) Then
                    Dim cat(arr.Count - 1) As ItemCategory
                    Dim lbl(arr.Count - 1) As String
                    For i As Integer = 0 To arr.Count - 1
                        Dim child As CheckBox = CType(arr(i), CheckBox)
                        cat(i) = CType(child.Tag, ItemCategory)
                        lbl(i) = child.Text.Replace("&", "")
                    Next
                    Wizard.Page = New AeroWizardDetailsPage(m_list, cb.Text, lbl, cat)
                End If
            End If
        End If
    End Sub
#End Region
#Region "Close"
    ''' <summary>
    ''' Hides the panel; the next GetNextPage call for an unlicensed user slides it in again because
    ''' Visible is now false.
    ''' </summary>
    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As EventArgs) Handles lblInfoClose.Click
        pnlInfo.Visible = False
        pnlSeparator.Visible = False
    End Sub
#End Region
#Region "Finishing"
    ''' <summary>
    ''' For a registered or trial user, the task is finished when anything is checked, and reading
    ''' the property also updates the forward button. Any other user always gets True.
    ''' </summary>
    Public Overrides ReadOnly Property IsFinishedTask() As Boolean
        Get
            If Settings.IsRegistered OrElse Settings.CanTry Then
                Return Me.HideNextIfNecessary
            Else
                Return True
            End If
        End Get

    End Property
    ''' <summary>
    ''' Always True, whatever the page's state.
    ''' </summary>
    Public Overrides ReadOnly Property IsBusy() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
End Class
