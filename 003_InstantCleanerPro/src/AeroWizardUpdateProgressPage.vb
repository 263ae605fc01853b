Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Net
Imports System.Threading
Imports System.Data
Imports System.Windows.Forms
Imports System.IO

Friend Class AeroWizardUpdateProgressPage
    Inherits AeroWizardPage
    ''' <summary>
    ''' Delegates to the full constructor in the check phase, where the passed list is ignored and a
    ''' new one is built, so a Nothing list is acceptable here.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing, UpdatePhase.Check)
    End Sub
    ''' <summary>
    ''' The phase decides which status label is shown and where m_UpdateInfos comes from: Check
    ''' starts an empty list that HandleDataDownloaded fills from the manifest, while Download
    ''' reuses the caller's list, whose selected entries decide which files are fetched.
    ''' </summary>
    Public Sub New(ByVal updateInfos As UpdateInfoList, ByVal phase As UpdatePhase)
        InitializeComponent()
        m_UpdatePhase = phase

        Select Case phase
            Case UpdatePhase.Check
                lblStatusCheck.Visible = True
                m_UpdateInfos = New UpdateInfoList
            Case UpdatePhase.Download
                lblStatusDownload.Visible = True
                m_UpdateInfos = updateInfos
        End Select
    End Sub
#Region "Properties"
    Public Enum UpdatePhase
        Check
        Download
    End Enum
    Private m_UpdatePhase As UpdatePhase
    ''' <summary>
    ''' Shared between the worker thread, which fills it or sets its Error, and GetNextPage, which
    ''' reads it on the UI thread after the worker has finished.
    ''' </summary>
    Private m_UpdateInfos As UpdateInfoList
#End Region
#Region "Downloading"
    Private WithEvents m_downloader As WebClient = New WebClient
    ''' <summary>
    ''' Runs on the worker thread. An exception is stored as the list's Error, which later makes
    ''' GetNextPage return to the update page. Otherwise every element child of the /updates root
    ''' becomes an UpdateInfo, and elements that fail to construct are skipped by the empty Catch,
    ''' so one bad entry does not discard the rest.
    ''' </summary>
    Private Sub HandleDataDownloaded(ByVal filePath As String, ByVal cancelled As Boolean, ByVal ex As Exception)
        If cancelled Then
            m_UpdateInfos.Error = New Exception("The operation has been aborted", ex)
        End If
        If Not ex Is Nothing Then
            m_UpdateInfos.Error = ex
        Else
            Dim Model As New Xml.XmlDocument
            Model.Load(filePath)
            Dim base As Xml.XmlNode = Model.SelectSingleNode("/updates")
            If Not base Is Nothing Then
                For Each Node As Xml.XmlNode In base
                    Try
                        If Node.NodeType = Xml.XmlNodeType.Element Then
                            m_UpdateInfos.Add(New UpdateInfo(Node))
                        End If
                    Catch
                    End Try
                Next
            End If
        End If
        ' Fills the bar after parsing or failure alike, so the page always ends on a full bar.
        UpdateProgressBar(pbStatus.Maximum)
        Helper.DoEvents(Me)
    End Sub
    ''' <summary>
    ''' Counterpart of HandleDataDownloaded for the download phase: it only records an error and
    ''' completes the bar, since the downloaded files are used later by GetNextPage.
    ''' </summary>
    Private Sub HandleFileDownloaded(ByVal cancelled As Boolean, ByVal ex As Exception)
        If cancelled Then
            m_UpdateInfos.Error = New Exception("The operation has been aborted", ex)
        End If
        If Not ex Is Nothing Then
            m_UpdateInfos.Error = ex
        End If
        UpdateProgressBar(pbStatus.Maximum)
        Helper.DoEvents(Me)
    End Sub
    ''' <summary>
    ''' Chooses the worker by phase and disables closing before starting it; CanClose and
    ''' CanGoForward stay False until the worker clears m_thread.
    ''' </summary>
    Public Overrides Sub Reload()
        Select Case m_UpdatePhase
            Case UpdatePhase.Check
                m_thread = New Thread(AddressOf ThreadProcCheckForUpdates)
            Case UpdatePhase.Download
                m_thread = New Thread(AddressOf ThreadProcDownloadUpdates)
        End Select
        Wizard.CanCloseChange(False)
        m_thread.Start()
        MyBase.Reload()
    End Sub
    ''' <summary>
    ''' Abort raises ThreadAbortException in the worker, whose catch is re-raised automatically at
    ''' the end of the Catch block, so the worker never reaches its own m_thread reset or
    ''' NavigateAway; this method clears m_thread itself instead.
    ''' </summary>
    Public Overrides Sub CancelOperations()
        MyBase.CancelOperations()
        Dim worker As Thread = m_thread
        If worker IsNot Nothing Then
            worker.Abort()
            m_thread = Nothing
        End If
    End Sub
    Private m_thread As Thread
    ''' <summary>
    ''' Streams url into filePath in 4096-byte chunks. With a known length the bar's maximum is that
    ''' length and grows per chunk; for example 10000 bytes gives reads of 4096, 4096 and 1808, so
    ''' the bar shows 4096, 8192 and 10000. With an unknown length the maximum is 1 and the bar
    ''' stays at 0 until the completion handler fills it.
    ''' </summary>
    Private Sub ThreadProcDownload(ByVal filePath As String, ByVal url As String)
        UpdateProgressBar(0)
        UpdateProgressBarMax(1)

        Dim request As WebRequest = WebRequest.Create(url)
        Using response As WebResponse = request.GetResponse
            Dim data As IO.Stream = response.GetResponseStream
            Using outFile As IO.Stream = System.IO.File.Create(filePath)
                Dim knownFileSize As Boolean = response.ContentLength > 0
                Dim numRead As Integer = 0
                Dim buf(4095) As Byte

                If knownFileSize Then
                    UpdateProgressBarMax(CInt(response.ContentLength))
                Else
                    UpdateProgressBarMax(1)
                End If

                ' Read returns 0 only at end of stream, which ends the loop; writing that last
                ' zero-length chunk has no effect.
                Do
                    numRead = data.Read(buf, 0, 4096)
                    outFile.Write(buf, 0, numRead)
                    If knownFileSize Then UpdateProgressBar(pbStatus.Value + numRead)
                Loop While numRead > 0
                outFile.Close()
            End Using
            response.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Downloads the manifest into a fresh temp file and parses it. The one-second sleep keeps the
    ''' finished bar visible. m_thread is cleared before NavigateAway so CanClose and CanGoForward
    ''' report True once the page moves on.
    ''' </summary>
    Private Sub ThreadProcCheckForUpdates()
        Try
            Dim tempFile As String = System.IO.Path.GetTempFileName
            ThreadProcDownload(tempFile, m_strUpdateInfoUrl)
            HandleDataDownloaded(tempFile, False, Nothing)
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            HandleDataDownloaded(Nothing, False, ex)
        End Try
        Thread.Sleep(1000)
        m_thread = Nothing
        NavigateAway()
    End Sub
    ''' <summary>
    ''' The doubled braces survive the first String.Format as {0} for the per-file number; with 3
    ''' files the first pass gives "({0} of 3 files)" and file 2 then shows "(2 of 3 files)".
    ''' </summary>
    Private m_strFormatDownloading As String = "Instant Cleaner Pro is downloading the available update ({{0}} of {0} file{1})..."
    Private Sub ThreadProcDownloadUpdates()
        Try
            'count the number of files that need to be downloaded
            Dim fileCount As Integer = 0
            ' Only selected updates count, matching the download loop below so the file number
            ' never exceeds the total.
            For Each info As UpdateInfo In m_UpdateInfos
                If info.Selected Then fileCount += info.Files.Count
            Next
            Dim strFormatDownloading As String = String.Format(m_strFormatDownloading, _
                                                               fileCount, _
                                                               IIf(fileCount = 1, "", "s"))
            Dim tmpPath As String = Helper.GetTempPath()
            Dim fileNumber As Integer = 1
            For Each info As UpdateInfo In m_UpdateInfos
                If info.Selected Then
                    For i As Integer = 0 To info.Files.Count - 1
                        Dim strDownloadUrl As String = info.Files(i)
                        ' The local name is the last segment of the URL. It is stored in
                        ' LocalFiles at the same index as the URL, and GetNextPage later reads it
                        ' there to install the file.
                        Dim localFile As String = Path.Combine(tmpPath, Path.GetFileName(strDownloadUrl))

                        info.LocalFiles(i) = localFile
                        UpdateStatus(String.Format(strFormatDownloading, fileNumber))
                        ThreadProcDownload(localFile, strDownloadUrl)
                        fileNumber += 1
                        ' Pauses between files so each status message stays readable.
                        Thread.Sleep(1000)
                    Next
                End If
            Next
            HandleFileDownloaded(False, Nothing)
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            HandleFileDownloaded(False, ex)
        End Try
        Me.m_thread = Nothing
        NavigateAway()
    End Sub
    Public Delegate Sub UpdateProgressBarDelegate(ByVal value As Integer)
    Public Delegate Sub UpdateProgressBarMaxDelegate(ByVal value As Integer)
    Public Delegate Sub UpdateStatusDelegate(ByVal content As String)
    ''' <summary>
    ''' Invoke is synchronous, so the worker waits until the UI thread has applied the value. Values
    ''' above Maximum are clamped, because ProgressBar rejects a Value beyond its Maximum.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal value As Integer)
        If Me.InvokeRequired Then
            Invoke(New UpdateProgressBarDelegate(AddressOf UpdateProgressBar), value)
        Else
            If value > pbStatus.Maximum Then value = pbStatus.Maximum
            pbStatus.Value = value
        End If
    End Sub
    Private Sub UpdateProgressBarMax(ByVal value As Integer)
        If Me.InvokeRequired Then
            Invoke(New UpdateProgressBarMaxDelegate(AddressOf UpdateProgressBarMax), value)
        Else
            pbStatus.Maximum = value
        End If
    End Sub
    Private Sub UpdateStatus(ByVal content As String)
        If Me.InvokeRequired Then
            Invoke(New UpdateStatusDelegate(AddressOf UpdateStatus), content)
        Else
            lblStatusDownload.Text = content
        End If
    End Sub
    Public Delegate Sub NavigateAwayDelegate()
    ''' <summary>
    ''' Marshals to the UI thread before asking the wizard to advance, which ends up calling
    ''' GetNextPage.
    ''' </summary>
    Private Sub NavigateAway()
        If Me.InvokeRequired Then
            Me.Invoke(New NavigateAwayDelegate(AddressOf NavigateAway))
        Else
            If Not Wizard Is Nothing Then Wizard.GoForward()
        End If
    End Sub
    ''' <summary>
    ''' After any recorded error the update page is shown again with the list. The check phase moves
    ''' on to selection. The download phase first offers the notifier; if it is not taken,
    ''' extensions are copied and the major installer is launched here.
    ''' </summary>
    Public Overrides Function GetNextPage() As AeroWizardPage
        If m_UpdateInfos.Error Is Nothing Then
            Select Case m_UpdatePhase
                Case UpdatePhase.Check
                    Return New AeroWizardUpdatePage(m_UpdateInfos)
                Case UpdatePhase.Download
                    'show the update notifier, which informs the user when the download is complete
                    ' and handles the install process
                    If frmNotify.CreateDownloadAndNotify(Me) Then Return Nothing Else frmNotify.Destroy()

                    ' now execute downloaded batch here
                    Dim major As UpdateInfo = Nothing
                    Dim extensions As New StringList
                    Dim fExit As Boolean = False
                    ' Only one major update is kept, the last selected one in list order, while
                    ' the files of every selected extension are gathered.
                    For i As Integer = 0 To m_UpdateInfos.Count - 1
                        Dim info As UpdateInfo = m_UpdateInfos(i)
                        If info.Selected Then
                            If info.IsMajorUpdate Then
                                major = info
                            ElseIf info.IsExtension Then
                                extensions.AddRange(info.LocalFiles)
                            End If
                        End If
                    Next

                    If extensions.Count > 0 Then
                        Dim strDir As String = IO.Path.Combine(Settings.ApplicationDirectory, "Extensions")
                        ' files and targetFiles are paired by index: each source keeps its file
                        ' name under the application's Extensions folder.
                        Dim files As String() = New String(extensions.Count - 1) {}
                        Dim targetFiles As String() = New String(extensions.Count - 1) {}
                        extensions.CopyTo(files)
                        For i As Integer = 0 To files.Length - 1
                            targetFiles(i) = IO.Path.Combine(strDir, IO.Path.GetFileName(files(i)))
                        Next
                        Dim fileOp As New NativeMethods.ShellFileOperation
                        fileOp.Operation = NativeMethods.ShellFileOperation.FileOperations.FO_COPY
                        fileOp.OperationFlags = fileOp.OperationFlags Or NativeMethods.ShellFileOperation.ShellFileOperationFlags.FOF_NOCONFIRMMKDIR
                        ' Name collisions are renamed rather than overwritten, and the Extensions
                        ' folder is created without a prompt.
                        fileOp.OperationFlags = fileOp.OperationFlags Or NativeMethods.ShellFileOperation.ShellFileOperationFlags.FOF_RENAMEONCOLLISION
                        fileOp.OwnerWindow = ParentForm.Handle
                        fileOp.SourceFiles = files
                        fileOp.DestFiles = targetFiles
                        ' The extension info is updated only when the whole shell copy reports
                        ' success; each selected extension whose Tag holds an IExtension is
                        ' flagged Uninstalling and saved to settings.
                        If fileOp.DoOperation Then
                            For Each info As UpdateInfo In m_UpdateInfos
                                If info.Selected AndAlso info.IsExtension Then
                                    Dim ext As Extensibility.IExtension = CType(info.Tag, Extensibility.IExtension)
                                    If Not ext Is Nothing Then
                                        ext.Info.Uninstalling = True
                                        Settings.WriteExtensionInfo(ext.Info)
                                    End If
                                End If
                            Next
                        End If
                    End If

                    If Not major Is Nothing Then
                        ' A successful silent elevated launch makes the wizard force-close below;
                        ' a failed one leaves the user with a message and the task page.
                        If Helper.RunElevated(major.LocalFile, "/SILENT", False, False) Then
                            fExit = True
                        Else
                            MessageBox.Show("Could not execute " & major.LocalFile & ". Please start the update manually.", "Instant Cleaner Pro", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                    ' Without a wizard, and after a forced close, the method falls through to
                    ' return Nothing.
                    If Not Wizard Is Nothing Then
                        If fExit Then
                            Wizard.ForceClose()
                        Else
                            Return New AeroWizardTaskPage
                        End If
                    End If
            End Select
        Else
            Return New AeroWizardUpdatePage(m_UpdateInfos)
        End If
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' True only while no worker thread is referenced.
    ''' </summary>
    Public Overrides ReadOnly Property CanClose() As Boolean
        Get
            Return m_thread Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' The page advances itself through NavigateAway, so no forward button is needed.
    ''' </summary>
    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoForward() As Boolean
        Get
            Return m_thread Is Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property KeepInHistory() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property AllowResizing() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsBusy() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShouldPreventScreensaverAndShutdown() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Manifest location used only by the check-phase worker.
    ''' </summary>
    Private Const m_strUpdateInfoUrl As String = "http://www.updates.example/history/updates/updates.xml"
End Class
