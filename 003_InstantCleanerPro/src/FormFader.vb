''' <summary>
''' Fades forms in and out through Form.Opacity.
''' </summary>
Friend Class FormFader
    Private Const FadeStep As Double = 0.1
    Private Const FadeInterval As Integer = 20

    Public Shared Sub InitializeFadeIn(ByVal form As Form)
        form.Opacity = 0
    End Sub

    ''' <summary>Raises the opacity step by step on the form's own message loop.</summary>
    Public Shared Sub FadeIn(ByVal form As Form)
        Dim t As New Timer()
        t.Interval = FadeInterval
        AddHandler t.Tick, Sub()
                               If form.IsDisposed Then
                                   t.Dispose()
                                   Return
                               End If
                               form.Opacity = Math.Min(1.0, form.Opacity + FadeStep)
                               If IsOpaque(form) Then t.Dispose()
                           End Sub
        t.Start()
    End Sub

    Public Shared Sub InitializeFadeOut(ByVal form As Form)
        If Not form.IsDisposed Then form.Opacity = 1.0
    End Sub

    ''' <summary>Lowers the opacity to nothing before the form goes away.</summary>
    Public Shared Sub FadeOut(ByVal form As Form)
        Do While Not form.IsDisposed AndAlso form.Opacity > 0
            form.Opacity = Math.Max(0.0, form.Opacity - FadeStep)
            Threading.Thread.Sleep(FadeInterval)
        Loop
    End Sub

    Public Shared Function IsOpaque(ByVal form As Form) As Boolean
        Return form.Opacity >= 1.0
    End Function
End Class
