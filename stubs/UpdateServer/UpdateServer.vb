' Stands in for the update server behind http://www.updates.example/ (the feed updates.xml and
' the update files). It serves the files of a folder on 127.0.0.1:<port> only. The program reaches
' it through the http_proxy environment variable, so a request carries the absolute URL in its
' request line; the URL's path (/history/updates/updates.xml) is mapped into the folder.
' A TcpListener, not HttpListener: Mono's HttpListener refuses a request whose host
' (www.updates.example) is not the prefix's host unless it listens on every address.
' Usage: UpdateServer.exe <folder> <port>   (runs until it is killed)
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class Server
	Private m_listener As TcpListener
	Private m_folder As String

	Public Sub Start(ByVal folder As String, ByVal port As Integer)
		m_folder = folder
		m_listener = New TcpListener(IPAddress.Loopback, port)
		m_listener.Start()
		Dim t As New Thread(AddressOf Serve)
		t.IsBackground = True
		t.Start()
	End Sub

	Public Sub [Stop]()
		m_listener.Stop()
	End Sub

	Private Sub Serve()
		Do
			Dim client As TcpClient
			Try
				client = m_listener.AcceptTcpClient()
			Catch
				Return
			End Try
			Try
				Dim stream As NetworkStream = client.GetStream()
				Dim reader As New StreamReader(stream, Encoding.ASCII)
				' e.g. "GET http://www.updates.example/history/updates/updates.xml HTTP/1.1"
				Dim target As String = reader.ReadLine().Split(" "c)(1)
				Do While reader.ReadLine() <> ""
				Loop
				Dim file As String = Path.Combine(m_folder, New Uri(New Uri("http://localhost/"), target).AbsolutePath.TrimStart("/"c))
				Dim status As String = "200 OK"
				Dim data As Byte() = New Byte() {}
				If System.IO.File.Exists(file) Then data = System.IO.File.ReadAllBytes(file) Else status = "404 Not Found"
				Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Length: " & data.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
				stream.Write(head, 0, head.Length)
				stream.Write(data, 0, data.Length)
			Catch
				' a client that went away or sent no request line
			End Try
			client.Close()
		Loop
	End Sub
End Class

Module Program
	Sub Main(ByVal args As String())
		Dim s As New Server
		s.Start(args(0), CInt(args(1)))
		Console.WriteLine("Serving {0} on 127.0.0.1:{1}", args(0), args(1))
		Thread.Sleep(Timeout.Infinite)
	End Sub
End Module
