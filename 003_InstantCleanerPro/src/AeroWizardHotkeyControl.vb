''' <summary>
''' A text box that records the key pressed with its modifiers and shows it as e.g.
''' "Ctrl + Shift + K". Backspace or Delete clears it to None.
''' </summary>
Friend Class AeroWizardHotkeyControl
    Inherits TextBox

    Private m_hotkey As Keys = Keys.None
    Private m_modifiers As Keys = Keys.None

    ''' <summary>
    ''' The key code without modifiers; Keys.None means no hotkey.
    ''' </summary>
    Public Property Hotkey() As Keys
        Get
            Return m_hotkey
        End Get
        Set(ByVal value As Keys)
            m_hotkey = value
            ShowHotkey()
        End Set
    End Property

    ''' <summary>
    ''' Keys.Control, Keys.Shift and Keys.Alt, or'ed.
    ''' </summary>
    Public Property HotkeyModifiers() As Keys
        Get
            Return m_modifiers
        End Get
        Set(ByVal value As Keys)
            m_modifiers = value
            ShowHotkey()
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Nothing is typed into the box; it only shows the recorded key.
        e.SuppressKeyPress = True
        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.ControlKey, Keys.Menu
                ' A modifier alone waits for the key that goes with it.
                Return
            Case Keys.Back, Keys.Delete
                m_hotkey = Keys.None
                m_modifiers = Keys.None
            Case Else
                m_hotkey = e.KeyCode
                m_modifiers = e.Modifiers
        End Select
        ShowHotkey()
    End Sub

    Private Sub ShowHotkey()
        If m_hotkey = Keys.None Then
            Text = "None"
        Else
            Dim s As String = ""
            If (m_modifiers And Keys.Control) <> 0 Then s &= "Ctrl + "
            If (m_modifiers And Keys.Shift) <> 0 Then s &= "Shift + "
            If (m_modifiers And Keys.Alt) <> 0 Then s &= "Alt + "
            Text = s & m_hotkey.ToString()
        End If
    End Sub
End Class
