Imports System.IO
Imports InstantCleanerPro.Scanner

''' <summary>
''' The files and folders to shred: those a /SHRED start passed through the shared mapping, plus
''' those the user adds here.
''' </summary>
Friend Class AeroWizardShredDetailsPage

    Private m_strMsgReg As String = "Please purchase Instant Cleaner Pro in order to be able to shred files." & vbNewLine & vbNewLine & "Do you want to purchase it now?"

    Private Shared s_instance As AeroWizardShredDetailsPage

    Public Sub New()
        InitializeComponent()
        s_instance = Me
        AppendItems()
    End Sub

    ''' <summary>
    ''' The page created last, which is the one shown when frmMain finds this page type showing.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As AeroWizardShredDetailsPage
        Get
            Return s_instance
        End Get
    End Property

    ''' <summary>
    ''' Takes the paths waiting in the shared mapping and empties it, so a later /SHRED start
    ''' brings only its own.
    ''' </summary>
    Public Sub AppendItems()
        AddPaths(InterProcessHelper.GetSelectedFiles())
        InterProcessHelper.SetSelectedFiles(New String() {})
    End Sub

    Private Sub AddPaths(ByVal paths As String())
        For Each p As String In paths
            ' Only what exists can be shredded; this also drops the recycle bin's shell name that
            ' an empty /SHRED argument stands for.
            If (File.Exists(p) OrElse Directory.Exists(p)) AndAlso Not lvItems.Items.ContainsKey(p) Then
                lvItems.Items.Add(p, p, "")
            End If
        Next
        UpdateNext()
    End Sub

    Private Sub UpdateNext()
        If Wizard IsNot Nothing Then
            Wizard.ForwardButtonNecessaryChange(ForwardButtonNecessary)
        End If
    End Sub

    Private Sub OnAddFilesClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddFiles.Click
        Using dlg As New OpenFileDialog
            dlg.Multiselect = True
            If dlg.ShowDialog(FindForm()) = DialogResult.OK Then AddPaths(dlg.FileNames)
        End Using
    End Sub

    Private Sub OnAddFolderClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddFolder.Click
        Using dlg As New FolderBrowserDialog
            If dlg.ShowDialog(FindForm()) = DialogResult.OK Then AddPaths(New String() {dlg.SelectedPath})
        End Using
    End Sub

    Private Sub OnRemoveClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Do While lvItems.SelectedItems.Count > 0
            lvItems.SelectedItems(0).Remove()
        Loop
        UpdateNext()
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        If Settings.IsRegistered OrElse Settings.CanTry Then
            Dim list As New BasicItemList
            For i As Integer = lvItems.Items.Count - 1 To 0 Step -1
                ' A path shredded already (Back after a shred) or deleted since leaves the list, as
                ' AddPaths leaves it out.
                Dim p As String = lvItems.Items(i).Text
                If File.Exists(p) OrElse Directory.Exists(p) Then list.Insert(0, New FileItem(p, ItemCategories.ShreddedFiles)) Else lvItems.Items.RemoveAt(i)
            Next
            ' With nothing left the page stays, as with an empty list.
            UpdateNext()
            If list.Count = 0 Then Return Nothing
            Return New AeroWizardDeletionProgressPage(list, True)
        End If

        If MessageBox.Show(m_strMsgReg, "Instant Cleaner Pro", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
            Helper.OpenPage("http://www.vendor.example")
        End If
        Return Nothing
    End Function

    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return lvItems.Items.Count > 0
        End Get
    End Property
End Class
