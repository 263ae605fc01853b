Imports System.Threading
Imports System.Drawing.Drawing2D

#Region " Alpha Blended Form "

''' <summary>
''' Borderless layered window whose pixels come only from SetBitmap. It is shown and faded in by the
''' constructor, then faded out once the timer fires.
''' </summary>
Friend Class AlphaBlendedForm

#Region "Extern methods and Constants"

	' This method will give us the handle of any window (application or form) given its class name and its window name. 
	<System.Runtime.InteropServices.DllImport("User32")> _
	Friend Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
	End Function

	' This method will send a message to the window with handle hWnd. 
	<System.Runtime.InteropServices.DllImport("User32")> _
	Friend Shared Function SendMessage(ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	End Function

	' This function is very important, it updates the current bitmap (image) and transparency of the layered window. 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/layeredwindows/functionreference/layeredwindowfunctions/updatelayeredwindow.asp
	<System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
	Friend Shared Function UpdateLayeredWindow(ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As Point, ByRef psize As Size, ByVal hdcSrc As IntPtr, ByRef pprSrc As Point, ByVal crKey As Integer, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Integer) As Boolean
	End Function

	' Retrieves a handle to a display device context (DC) for the client area of a specified window or for the entire screen. 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/devcons_4ekg.asp
	<System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
	Friend Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
	End Function

	' Releases a device context (DC), freeing it for use by other applications. The effect of the ReleaseDC function depends on the type of device context. 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/devcons_4ekg.asp
	<System.Runtime.InteropServices.DllImport("User32", ExactSpelling:=True)> _
	Friend Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
	End Function

	' Creates a memory device context (DC) compatible with the specified device. 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/devcons_1wrs.asp
	<System.Runtime.InteropServices.DllImport("gdi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
	Friend Shared Function CreateCompatibleDC(ByVal hDC As IntPtr) As IntPtr
	End Function

	' Deletes the specified memory device context (DC). 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/devcons_18j2.asp
	<System.Runtime.InteropServices.DllImport("gdi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
	Friend Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
	End Function

	' Selects an object into the specified device context (DC). 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/devcons_0whc.asp
	<System.Runtime.InteropServices.DllImport("gdi32.dll", ExactSpelling:=True)> _
	Friend Shared Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
	End Function

	' Deletes a logical pen, brush, font, bitmap, region, or palette, freeing all system resources associated with the object. 
	' After the object is deleted, the specified handle is no longer valid. 
	' Deleting a brush or pen selected into a DC results in a NULL_PEN or NULL_BRUSH object being selected into the DC. 
	' It is not necessary to delete stock objects by calling DeleteObject. 
	' Description at MSDN: http://msdn.microsoft.com/library/en-us/gdi/bitmaps_432h.asp
	<System.Runtime.InteropServices.DllImport("gdi32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
	Friend Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
	End Function

	' Use the blend function's alpha values when updating the layered window
	Friend Const ULW_ALPHA As Integer = &H2

	' Paint the result in layers - default is AC_SRC_OVER = 0
	Friend Const AC_SRC_OVER As Byte = &H0

	' Determines if the source bitmap has alpha channel values or not
	' With this value the whole image with all it's alpha channel values will be used - default is AC_SRC_ALPHA = 1
	Friend Const AC_SRC_ALPHA As Byte = &H1

	' Structure used by the method UpdateLayeredWindow to update the bitmap and transparency of the layered window. 
	' More information and a detailed description of this structure at:
	' http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/layeredwindows/functionreference/structures/blendfunction.asp
	<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1)> _
	Friend Structure BLENDFUNCTION
		''' <summary>
		''' Field order and the one-byte size of each field must stay as declared, because the
		''' struct is marshalled as four packed bytes.
		''' </summary>
		Friend BlendOp As Byte
		Friend BlendFlags As Byte
		Friend SourceConstantAlpha As Byte
		Friend AlphaFormat As Byte
	End Structure

	' Every window message has a unique numeric value. Take a look at this document from MSDN that lists the predefined system message values and their associated symbolic constants. 
	' http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/windowreference/windowmessages/windowmessagesheader.asp
	' This symbolic constant is the first command passed to the system in the SendMessage function, thus this constant "tells" that the window's system menu was selected.
	Friend Const WM_SYSCOMMAND As Integer = &H112

	' This constant is the wParam value sent to the window along with WM_SYSCOMMAND. When wParam's value is SC_CLOSE
	' it tells the window that the user has selected "Close" in the program's system menu.
	' http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/windowreference/windowfunctions/defwindowproc.asp
	Friend Const SC_CLOSE As Integer = &HF060

#End Region ' Extern methods and Constants

	''' <summary>
	''' The interval is 2500 ms. AnimateForm flips Enabled at its end, so the timer runs only
	''' between the fade-in and the first tick.
	''' </summary>
	Private m_closeTimer As New System.Windows.Forms.Timer
	' This is the main form instance
	Private m_mainForm As frmMain = Nothing
	' The bitmap to paint
	Protected m_originalBitmap As Image = Nothing
	' Just to detect the first tick of the timer
	Private m_alreadyClosed As Boolean = False
	' Indicates if the form is animating
	Private m_isAnimating As Boolean = False

#Region "Initialization"

	Sub New()
		MyBase.New()

		' Must come before InitializeComponent, which sizes the client area from m_originalBitmap.
		' A Nothing here makes that call throw.
		m_originalBitmap = Helper.LoadImageState("splash", "icp")

		' Initialize design-time elements
		InitializeComponent()

		' Set the timer to close the splash after some seconds
		m_closeTimer.Interval = 2500
		' The timer is not started here. The toggle at the end of the fade-in call turns it on.
		AddHandler m_closeTimer.Tick, AddressOf Me.OnCloseTimerTick
		' Show the initial layered form
		Show()

		' Fade in the form with the bitmap
		AnimateForm(m_originalBitmap, True)
	End Sub

#End Region ' Initialization

#Region "Windows Methods"

	' Overrides the base WndProc so the whole form behaves like a caption bar and can be dragged with the mouse
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' WM_NCHITTEST or WM_NCLBUTTONDBLCLK
		If m.Msg = &H84 OrElse m.Msg = &HA3 Then
			' Report HTCAPTION for every point of the form
			m.Result = NativeMethods.HTCAPTION
			' Returning without the base call keeps HTCAPTION as the result. It also keeps the
			' system from acting on a caption double-click.
			Exit Sub
		End If

		' Let the window process itself
		MyBase.WndProc(m)
	End Sub

	' Calls SetBitmap using full opacity
	Friend Sub SetBitmap(ByVal bitmap As Bitmap)
		' 255 as SourceConstantAlpha leaves each pixel's own alpha unchanged.
		SetBitmap(bitmap, 255)
	End Sub

	' Used to animate the form forward or backward
	' If fadeIn is True the image zooms and fades in, then the main form is launched
	' If fadeIn is False it's the animation back while closing the window
	Friend Sub AnimateForm(ByVal png As Image, ByVal fadeIn As Boolean)
		' A call made while an animation runs draws nothing, but it still reaches the timer toggle
		' at the end.
		If m_isAnimating = False Then

			m_isAnimating = True

			Dim i As Byte
			Dim currentZoom As Single
			Dim zoomFactor As Single
			Dim lastPercentage As Single
			Dim alpha As Byte

			' Set before the Nothing check, so passing Nothing also clears the stored image.
			m_originalBitmap = png	' Need to set it here to force the form to adjust to the new image

			' Steps is the total number of image that will be drawn to make the animation
			Dim steps As Byte = 20
			zoomFactor = 0.0F

			' Only animate the form if a valid bitmap is set
			If png IsNot Nothing Then
				If fadeIn Then
					zoomFactor = 0.1F
				Else
					zoomFactor = -0.1F
					steps = 17
				End If

				' The initial blend is transparent so the last image must be set at this time
				SetBitmap(png, IIf(fadeIn, 0, 255))

				' Fade-in starts from half size and fade-out from full size. A 400x300 image
				' starts fade-in at 200x150.
				Dim originalRect As RectangleF = New RectangleF(New PointF(0, 0), IIf(fadeIn, New SizeF(m_originalBitmap.Width / 2, m_originalBitmap.Height / 2), New SizeF(m_originalBitmap.Size.Width, m_originalBitmap.Size.Height)))

				' Both bounds are inclusive: 21 frames for fade-in and 18 for fade-out. The last
				' frame has i = steps, so alpha reaches 255.
				For i = 0 To steps
					' Zoom factor for the current step
					lastPercentage = i * 0.5F
					' CInt rounds half to even, so i*0.5 gives 0, 1, 2, 2, 2, 3 for i = 1 to 6.
					' With width 400 and steps 20, i=4 gives 400/20*0.1 + 2 = 4.
					currentZoom = (m_originalBitmap.Width / steps * zoomFactor) + CInt(IIf(fadeIn, lastPercentage, -lastPercentage))

					' The current rectangle is just the old size changed by the zoom factor
					If fadeIn Then
						' The factor multiplies, so growth compounds over the steps, and it
						' shrinks the rectangle while currentZoom < 3. Width 400, i=0: (1+2)/4 =
						' 0.75. At i=4: (1+4)/4 = 1.25.
						originalRect.Width = originalRect.Width * ((1.0F + currentZoom) / 4.0F)
						originalRect.Height = originalRect.Height * ((1.0F + currentZoom) / 4.0F)
					Else
						' This adds instead of multiplying. With width 400 and i=0, currentZoom is
						' 400/17*-0.1 ≈ -2.35, so each side changes by about -0.34.
						originalRect.Width = originalRect.Width + ((1.0F + currentZoom) / 4.0F)
						originalRect.Height = originalRect.Height + ((1.0F + currentZoom) / 4.0F)
					End If

					' Now we set the location of the new rectangle to the center of the source
					originalRect.X = (m_originalBitmap.Width / 2) - (originalRect.Width / 2)
					originalRect.Y = (m_originalBitmap.Height / 2) - (originalRect.Height / 2)

					' Once a side reaches the bitmap size, the rectangle restarts at 0,0 with that
					' side clamped, so the draw never spills past the frame.
					If originalRect.Width >= m_originalBitmap.Width Then originalRect = New RectangleF(0, 0, m_originalBitmap.Width, originalRect.Height)
					If originalRect.Height >= m_originalBitmap.Height Then originalRect = New RectangleF(0, 0, originalRect.Width, m_originalBitmap.Height)

					' Now this rectangle will be the one used to draw it's corresponding portion of the png on the final bitmap
					' Create the new bitmap and associated graphics object
					Dim bmp As Bitmap = New Bitmap(m_originalBitmap.Width, m_originalBitmap.Height)
					' New Bitmap(w, h) is 32bpp ARGB, which SetBitmap requires. Every frame keeps
					' the full image size, so only the drawn rectangle changes.
					Dim g As Graphics = Graphics.FromImage(bmp)
					g.SmoothingMode = SmoothingMode.HighSpeed
					' Draw the source png into the current rectangle of the final image
					g.DrawImage(m_originalBitmap, originalRect)
					g.Dispose()

					' Make it transparent
					alpha = CType(i * (255 / steps), Byte)
					' Not on a Byte gives 255 minus the value, so fade-out ends at 0. With steps
					' 20 and i=10, alpha is 127.5, which converts to 128.
					SetBitmap(bmp, IIf(fadeIn, alpha, Not alpha))
					' Release the frame bitmap
					bmp.Dispose()
				Next

				' Cleared before the thread starts, so the timer tick can run the fade-out.
				m_isAnimating = False

				' Launch the main form thread once the splash has faded in
				If fadeIn Then
					Dim mainFormThread As Thread = New Thread(New ThreadStart(AddressOf StartICPThread))
					' Windows Forms needs a single-threaded apartment, and the state must be set
					' before Start.
					mainFormThread.ApartmentState = ApartmentState.STA
					mainFormThread.Start()
				End If

			End If

		End If

		' Only alter the time if the form wasn't closing
		If m_closeTimer.Interval <> 1 Then
			' The fade-out turns the timer back on. Its next tick only stops it, because
			' m_alreadyClosed is already set.
			m_closeTimer.Enabled = Not m_closeTimer.Enabled

			If m_closeTimer.Enabled Then
				m_closeTimer.Start()
			Else
				m_closeTimer.Stop()
			End If
		End If
	End Sub

	' Changes the current bits used by the layered window
	Friend Sub SetBitmap(ByVal bitmap As System.Drawing.Image, ByVal opacity As Byte)
		' Per-pixel alpha (AC_SRC_ALPHA) reads the alpha channel, hence 32bpp ARGB only. The cast
		' below further requires a Bitmap.
		If bitmap.PixelFormat <> Imaging.PixelFormat.Format32bppArgb Then Throw New ApplicationException("The bitmap must be 32bpp with alpha-channel.")

		' Get device contexts
		Dim screenDc As IntPtr = GetDC(IntPtr.Zero)
		Dim memDc As IntPtr = CreateCompatibleDC(screenDc)
		Dim hBitmap As IntPtr = IntPtr.Zero
		Dim hOldBitmap As IntPtr = IntPtr.Zero

		Try
			' Get handle to the new bitmap and select it into the current device context
			hBitmap = CType(bitmap, Bitmap).GetHbitmap(Color.FromArgb(0))
			' The previous bitmap is kept so it can be selected back before DeleteObject, since a
			' bitmap still selected into a DC is not freed.
			hOldBitmap = SelectObject(memDc, hBitmap)

			' Set parameters for layered window update.
			Dim newSize As Size = New Size(bitmap.Width, bitmap.Height)
			Dim sourceLocation As Point = New Point(0, 0)
			' The window keeps its current position, and only its image and size change.
			Dim newLocation As Point = New Point(Me.Left, Me.Top)
			' opacity scales the whole image on top of its per-pixel alpha. 0 hides the window.
			Dim blend As BLENDFUNCTION = New BLENDFUNCTION With {.BlendOp = AC_SRC_OVER, .BlendFlags = 0, .SourceConstantAlpha = opacity, .AlphaFormat = AC_SRC_ALPHA}

			' Update the window using the method explained at http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/layeredwindows/usinglayeredwindows.asp
			' Also the section "performing a layered window update" at http://msdn.microsoft.com/library/en-us/winui/winui/windowsuserinterface/windowing/layeredwindows/layeredwindowfunctions.asp
			' So here goes the update on the layered window...
			UpdateLayeredWindow(Me.Handle, screenDc, newLocation, newSize, memDc, sourceLocation, 0, blend, ULW_ALPHA)

		Finally
			' Set the form's size the the new bitmap size
			Me.Width = bitmap.Width
			' Set even if the update failed, so the form size always follows the last bitmap.
			Me.Height = bitmap.Height

			' Release the bitmap device context and delete the handle used by the bitmap
			ReleaseDC(IntPtr.Zero, screenDc)
			' Only when GetHbitmap succeeded is there a bitmap to deselect and delete.
			If Not hBitmap.Equals(IntPtr.Zero) Then
				SelectObject(memDc, hOldBitmap)
				DeleteObject(hBitmap)
			End If

			' Delete the new device context
			DeleteDC(memDc)
		End Try
	End Sub

#End Region ' Windows Methods

#Region "Properties"

	' Needed to paint layered windows transparent
	Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
		Get
			Dim cp As CreateParams = MyBase.CreateParams
			' WS_EX_LAYERED. Without it, UpdateLayeredWindow cannot draw this window.
			cp.ExStyle = cp.ExStyle Or &H80000
			Return cp
		End Get
	End Property

#End Region ' Properties

#Region "Events and Procedures"

	' The Timer closes the splash with the fade out animation
	Private Sub OnCloseTimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
		' Stopped first, so no further tick arrives while the fade-out runs.
		m_closeTimer.Stop()
		m_closeTimer.Enabled = False

		If m_isAnimating = False AndAlso m_alreadyClosed = False Then
			m_alreadyClosed = True
			AnimateForm(m_originalBitmap, False) : Close()
		End If
	End Sub

	' This procedure opens up the main form
	Private Sub StartICPThread()
		Try
			' Created on this thread, so its window handle and message loop belong here rather
			' than to the splash thread.
			m_mainForm = New frmMain
			' Create a context for the main form in a new thread
			Dim ctx As New ApplicationContext
			ctx.MainForm = m_mainForm

			Application.EnableVisualStyles()
			Application.DoEvents()

			m_mainForm.ShowDialogEx(Program.isBackground, Program.isShred)
			' The splash belongs to the UI thread, so its owner is set there.
			Try
				BeginInvoke(New MethodInvoker(Sub() Me.Owner = ctx.MainForm))
			Catch ex As InvalidOperationException
				' The splash has already closed: there is nothing left to own.
			End Try
			' Run the application
			Application.Run(ctx)
			' Reached when the main form's loop ends. Application.Exit tells every message loop in
			' the process to end, the splash thread's included.
			Application.Exit()
		Catch ex As Exception
			' Without its main form the program cannot go on: the error is shown and the program ends.
			Program.ShowGenericError(ex)
			Program.Exiting = True
			Application.Exit()
		End Try
	End Sub

#End Region ' Events and Procedures

End Class
#End Region
