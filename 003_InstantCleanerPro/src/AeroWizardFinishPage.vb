''' <summary>
''' The last page of a clean, a shred or a free-space wipe: it tells how the job went.
''' </summary>
Friend Class AeroWizardFinishPage

    ''' <summary>
    ''' success chooses the title and wording, and isWipeFreeSpace picks between the two messages.
    ''' The error is read only when success is False.
    ''' </summary>
    Public Sub New(ByVal success As Boolean, ByVal isWipeFreeSpace As Boolean, ByVal [error] As Exception)
        InitializeComponent()

        If success Then
            Title = "The task has been completed"
            If isWipeFreeSpace Then
                lblContent.Text = "The free disk space has been wiped successfully."
            Else
                lblContent.Text = "The selected items have been erased successfully."
            End If
        Else
            Title = "The task could not be completed"
            If isWipeFreeSpace Then
                lblContent.Text = "The free disk space could not be wiped."
            Else
                lblContent.Text = "Some of the selected items could not be erased."
            End If
            ' When an error is given, its message is added after a blank line. Without one, only
            ' the general text is shown.
            If [error] IsNot Nothing Then
                lblContent.Text &= vbNewLine & vbNewLine & [error].Message
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks this page as the end of a job.
    ''' </summary>
    Public Overrides ReadOnly Property IsFinishedTask() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The container raises ForwardButtonNecessaryChanged with this value ANDed with CanGoForward,
    ''' so False always reports Next as unneeded here.
    ''' </summary>
    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
