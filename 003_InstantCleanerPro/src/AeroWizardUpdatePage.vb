''' <summary>
''' Shows the result of the update check: its error, "up to date", or the newer updates to select.
''' Next downloads the selected ones; in an automated check with the Notify method it stops at the
''' update notifier instead.
''' </summary>
Friend Class AeroWizardUpdatePage
   Inherits AeroWizardPage

   Private m_updateInfos As UpdateInfoList

   Public Sub New(ByVal updateInfos As UpdateInfoList)
      InitializeComponent()
      m_updateInfos = updateInfos

      If updateInfos.Error IsNot Nothing Then
         lblStatus.Text = "Instant Cleaner Pro could not check for updates: " & updateInfos.Error.Message
      Else
         For Each info As UpdateInfo In updateInfos
            If info.IsNewer Then clbUpdates.Items.Add(info, True)
         Next
         If clbUpdates.Items.Count = 0 Then lblStatus.Text = "Instant Cleaner Pro is up to date."
      End If
      clbUpdates.Visible = clbUpdates.Items.Count > 0
   End Sub

   Public Overrides Function GetNextPage() As AeroWizardPage
      For i As Integer = 0 To clbUpdates.Items.Count - 1
         CType(clbUpdates.Items(i), UpdateInfo).Selected = clbUpdates.GetItemChecked(i)
      Next
      If frmNotify.CreateNotify(Me) Then Return Nothing Else frmNotify.Destroy()

      Return New AeroWizardUpdateProgressPage(m_updateInfos, AeroWizardUpdateProgressPage.UpdatePhase.Download)
   End Function

   Public Overrides ReadOnly Property CanGoForward() As Boolean
      Get
         Return clbUpdates.Items.Count > 0
      End Get
   End Property

   ''' <summary>With nothing to install an automated check ends here.</summary>
   Public Overrides ReadOnly Property IsFinishedTask() As Boolean
      Get
         Return Not CanGoForward
      End Get
   End Property
End Class
