Option Explicit On

Imports InstantCleanerPro.Scanner

''' <summary>
''' One check box per category under a check box per section with its logo: the built-in sections
''' and the plug-ins' ExtensionSupport.ScanSections. Clicking a logo opens the section's
''' categories in AeroWizardScanPageHelperDialog. The checked names are kept under
''' Settings.RememberScanPrefs; an automated run goes on with them by itself.
''' </summary>
Partial Friend Class AeroWizardScanPage

    ' section check box (Tag = ScanSection) -> ArrayList of its category check boxes
    Private m_dict As New Hashtable
    ' category check box (Tag = ItemCategory) -> its section check box
    Private m_dictControls As New Hashtable
    ' every category check box, in the order shown
    Private m_alCategories As New ArrayList
    ' caption and check box name of each built-in category, which is created without them
    Private m_captions As New Hashtable
    Private m_strSaved As String
    Private m_nTop As Integer = 4
    Private m_bSuspend As Boolean = False

    Public Sub New()
        InitializeComponent()

        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(AeroWizardScanPage))
        Dim ie As New ScanSection("&Internet Explorer")
        ie.Logo = CType(resources.GetObject("InternetExplorer.Logo"), Image)
        AddCaption(ie, ItemCategories.InternetExplorerAddressBarHistory, "Address bar history", "cbIEAddressBar")
        AddCaption(ie, ItemCategories.InternetExplorerCache, "Temporary Internet files", "cbIECache")
        AddCaption(ie, ItemCategories.InternetExplorerCookies, "Cookies", "cbIECookies")
        AddCaption(ie, ItemCategories.InternetExplorerVisitedURLs, "Visited web sites", "cbIEVisited")
        AddCaption(ie, ItemCategories.InternetExplorerAutoComplete, "AutoComplete data", "cbIEAutoComplete")

        Dim ff As New ScanSection("&FireFox")
        ff.Logo = CType(resources.GetObject("FireFox.Logo"), Image)
        AddCaption(ff, ItemCategories.FireFoxHistory, "History", "cbFFHistory")
        AddCaption(ff, ItemCategories.FireFoxCookies, "Cookies", "cbFFCookies")
        AddCaption(ff, ItemCategories.FireFoxCache, "Cache", "cbFFCache")
        AddCaption(ff, ItemCategories.FireFoxSavedForms, "Saved forms", "cbFFForms")
        AddCaption(ff, ItemCategories.FireFoxPasswords, "Saved passwords", "cbFFPasswords")
        AddCaption(ff, ItemCategories.FireFoxDownloads, "Download history", "cbFFDownloads")

        Dim win As New ScanSection("&Windows")
        win.Logo = CType(resources.GetObject("Windows.Logo"), Image)
        AddCaption(win, ItemCategories.Documents, "Recent documents", "cbDocuments")
        AddCaption(win, ItemCategories.RecycleBin, "Recycle Bin", "cbRecycleBin")
        AddCaption(win, ItemCategories.Run, "Run history", "cbRun")
        AddCaption(win, ItemCategories.Search, "Search history", "cbSearch")
        AddCaption(win, ItemCategories.Temp, "Temporary files", "cbTemp")
        AddCaption(win, ItemCategories.WindowsTemp, "Windows temporary files", "cbWindowsTemp")
        AddCaption(win, ItemCategories.StartMenuClick, "Start menu click history", "cbStartMenuClick")
        AddCaption(win, ItemCategories.StartMenuOrder, "Start menu order", "cbStartMenuOrder")
        AddCaption(win, ItemCategories.Clipboard, "Clipboard", "cbClipboard")

        Dim apps As New ScanSection("&Applications")
        apps.Logo = CType(resources.GetObject("Applications.Logo"), Image)
        AddCaption(apps, ItemCategories.Paint, "Paint recent files", "cbPaint")
        AddCaption(apps, ItemCategories.WordPad, "WordPad recent files", "cbWordPad")
        AddCaption(apps, ItemCategories.MediaPlayerHistory, "Media Player history", "cbMediaPlayerHistory")
        AddCaption(apps, ItemCategories.MediaPlayerLists, "Media Player lists", "cbMediaPlayerLists")

        m_strSaved = Settings.ReadString(Settings.RememberScanPrefs)
        pnlSections.SuspendLayout()
        For Each section As ScanSection In New ScanSection() {ie, ff, win, apps}
            AddSection(section)
        Next
        ' Nothing before ExtensionSupport.LoadExtensions has run.
        If ExtensionSupport.ScanSections IsNot Nothing Then
            For Each section As ScanSection In ExtensionSupport.ScanSections
                AddSection(section)
            Next
        End If
        pnlSections.ResumeLayout()
    End Sub

    Private Sub AddCaption(ByVal section As ScanSection, ByVal category As ItemCategory, ByVal text As String, ByVal name As String)
        section.Categories.Add(category)
        m_captions(category) = New String() {text, name}
    End Sub

    Private Function NewCheckBox(ByVal text As String, ByVal x As Integer, ByVal width As Integer) As CheckBox
        Dim cb As New CheckBox
        cb.Text = text
        cb.FlatStyle = FlatStyle.System
        cb.Location = New Point(x, m_nTop)
        cb.Size = New Size(width, 19)
        pnlSections.Controls.Add(cb)
        Return cb
    End Function

    ''' <summary>
    ''' The logo sits left, the section box beside it and its categories in two columns below.
    ''' With nothing saved yet every category starts checked.
    ''' </summary>
    Private Sub AddSection(ByVal section As ScanSection)
        Dim top As Integer = m_nTop
        Dim cb As CheckBox = NewCheckBox(section.Name, 88, 240)
        cb.Font = New Font(Font, FontStyle.Bold)
        ' The page's own section with a copy of the logo, for this page and the results page:
        ' Options reloads the plug-ins, whose Destroy disposes theirs, then goes back to either.
        cb.Tag = New ScanSection(section.Name) With {.Logo = New Bitmap(section.Logo)}

        Dim pb As New PictureBox
        pb.Location = New Point(8, top)
        pb.Size = New Size(72, 72)
        pb.SizeMode = PictureBoxSizeMode.Zoom
        pb.Image = CType(cb.Tag, ScanSection).Logo
        pb.Tag = cb
        pb.Cursor = Cursors.Hand
        toolTip.SetToolTip(pb, "Click to choose the categories...")
        AddHandler pb.Click, AddressOf OnLogoClicked
        pnlSections.Controls.Add(pb)

        Dim children As New ArrayList
        For Each category As ItemCategory In section.Categories
            If children.Count Mod 2 = 0 Then m_nTop += 22
            Dim caption As String() = CType(m_captions(category), String())
            If caption Is Nothing Then caption = New String() {category.Text, category.Name}
            Dim child As CheckBox = NewCheckBox(caption(0), 104 + (children.Count Mod 2) * 216, 210)
            child.Name = caption(1)
            child.Tag = category
            child.Checked = m_strSaved.Length = 0 OrElse (";" & m_strSaved & ";").Contains(";" & child.Name & ";")
            AddHandler child.CheckedChanged, AddressOf OnCategoryCheckedChanged
            children.Add(child)
            m_dictControls(child) = cb
            m_alCategories.Add(child)
        Next
        m_dict(cb) = children
        UpdateSection(cb)
        AddHandler cb.CheckedChanged, AddressOf OnSectionCheckedChanged

        m_nTop = Math.Max(m_nTop + 22, top + 72) + 10
    End Sub

    ''' <summary>
    ''' Checked when all its categories are, indeterminate when some are.
    ''' </summary>
    Private Sub UpdateSection(ByVal cb As CheckBox)
        Dim children As ArrayList = CType(m_dict(cb), ArrayList)
        Dim nChecked As Integer = 0
        For Each child As CheckBox In children
            If child.Checked Then nChecked += 1
        Next
        m_bSuspend = True
        If nChecked = 0 Then
            cb.CheckState = CheckState.Unchecked
        ElseIf nChecked = children.Count Then
            cb.CheckState = CheckState.Checked
        Else
            cb.CheckState = CheckState.Indeterminate
        End If
        m_bSuspend = False
    End Sub

    Private Sub OnSectionCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_bSuspend Then Return
        Dim cb As CheckBox = CType(sender, CheckBox)
        m_bSuspend = True
        For Each child As CheckBox In CType(m_dict(cb), ArrayList)
            child.Checked = cb.Checked
        Next
        m_bSuspend = False
        UpdateNext()
    End Sub

    Private Sub OnCategoryCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_bSuspend Then Return
        UpdateSection(CType(m_dictControls(sender), CheckBox))
        UpdateNext()
    End Sub

    Private Sub UpdateNext()
        If Wizard IsNot Nothing Then
            Wizard.ForwardButtonNecessaryChange(ForwardButtonNecessary)
        End If
    End Sub

    Private Sub OnLogoClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As CheckBox = CType(CType(sender, PictureBox).Tag, CheckBox)
        Using dlg As New AeroWizardScanPageHelperDialog
            dlg.Text = cb.Text.Replace("&", "")
            dlg.PopulateItems(CType(m_dict(cb), ArrayList))
            dlg.ShowDialog(FindForm())
        End Using
    End Sub

    Private Function GetCheckedCategories() As ArrayList
        Dim alChecked As New ArrayList
        For Each child As CheckBox In m_alCategories
            If child.Checked Then alChecked.Add(child)
        Next
        Return alChecked
    End Function

    ''' <summary>
    ''' The progress and results pages get only the checked categories and the sections that have
    ''' any, so a section the user left out is not reported as "No items found".
    ''' </summary>
    Public Overrides Function GetNextPage() As AeroWizardPage
        Dim alChecked As ArrayList = GetCheckedCategories()
        If alChecked.Count = 0 Then Return Nothing

        Dim dict As New Hashtable
        Dim dictControls As New Hashtable
        Dim names(alChecked.Count - 1) As String
        For i As Integer = 0 To alChecked.Count - 1
            Dim child As CheckBox = CType(alChecked(i), CheckBox)
            child.Tag = CurrentCategory(CType(child.Tag, ItemCategory))
            Dim cb As CheckBox = CType(m_dictControls(child), CheckBox)
            If Not dict.Contains(cb) Then dict(cb) = New ArrayList
            CType(dict(cb), ArrayList).Add(child)
            dictControls(child) = cb
            names(i) = child.Name
        Next
        Settings.WriteString(Settings.RememberScanPrefs, String.Join(";", names))

        Return New AeroWizardScanProgressPage(alChecked, dict, dictControls)
    End Function

    ''' <summary>
    ''' Options > Next reloads the plug-ins, whose scanners know only their new categories, so a
    ''' plug-in category of this page is scanned as the loaded one of its Name.
    ''' </summary>
    Private Shared Function CurrentCategory(ByVal category As ItemCategory) As ItemCategory
        If category.Scanner IsNot Nothing AndAlso ExtensionSupport.ScanSections IsNot Nothing Then
            For Each section As ScanSection In ExtensionSupport.ScanSections
                For Each loaded As ItemCategory In section.Categories
                    If loaded.Name = category.Name Then Return loaded
                Next
            Next
        End If
        Return category
    End Function

    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return GetCheckedCategories().Count > 0
        End Get
    End Property
End Class


Friend Class AeroWizardScanPageHelperDialog

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private m_list As New ArrayList

    Public Sub PopulateItems(ByVal al As ArrayList)
        Dim source, c As CheckBox
        Dim nItemHeight As Integer = 19
        Dim nItemOffset As Integer = 3
        Dim nMargin As Integer = 12
        Dim p As New Point(nMargin, nMargin)
        For Each source In al
            c = New CheckBox
            c.Text = source.Text
            c.Font = source.Font
            c.Checked = source.Checked
            c.Tag = source
            c.FlatStyle = source.FlatStyle
            c.Size = New Size(Width - p.X, nItemHeight)
            c.Location = p
            p.Offset(0, c.Height + nItemOffset)
            c.Visible = True
            Me.Controls.Add(c)
            Me.m_list.Add(c)

        Next

        ' Height fits the stacked boxes, footer and margin. For example, three items give 12 + 3 ×
        ' 22 = 78, plus 41 + 12 = 131.
        Me.ClientSize = New Size(ClientSize.Width, p.Y + awFooter.Height + nMargin)

        Helper.SetAccessible(Me)
    End Sub

    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim c As CheckBox
        For Each c In Me.m_list
            ' Tag holds the source checkbox. Choices copy back only through Close or Escape;
            ' closing from the title bar leaves the sources unchanged.
            CType(c.Tag, CheckBox).Checked = c.Checked
        Next

        Me.Close()
    End Sub

End Class

Friend Class AeroWizardScanPageConfimationDialog

    Public Sub New(ByVal p As Point)
        MyBase.New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Location = p
    End Sub

    Private Sub OnYesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        If Me.cbDoNotAsk.Checked Then
            ' No writes nothing, so the stored value stays as it was.
            Settings.WriteInteger(Settings.ShowConfirmationDialog, Settings.DoNot)
        Else
            Settings.WriteInteger(Settings.ShowConfirmationDialog, Settings.Always)
        End If
        Me.Close()
    End Sub

    Private Sub OnNoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.Close()
    End Sub
End Class
