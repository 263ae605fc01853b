''' <summary>
''' The frame of the caption-less main window. Mono draws no non-client area of its own that could
''' be painted over, so every message goes on to the form's WndProc.
''' </summary>
Friend Class BorderHelper
    ''' <returns>True when the message was fully handled here.</returns>
    Public Shared Function OnNonClientAreaPaint(ByRef m As Message, ByVal form As Form) As Boolean
        Return False
    End Function
End Class
