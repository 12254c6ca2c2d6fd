Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets

' Stand-in for the mod's web server: answers HTTP GETs, proxy requests included, with the file
' under the data folder at the URL's path, whatever the host; "X.zip" for a folder X is that
' folder zipped, the folder itself at the top of the archive. Usage: Server.exe PORT FOLDER
Public Module Server
    Sub Main(args As String())
        Serve(New TcpListener(IPAddress.Loopback, Integer.Parse(args(0))), args(1))
    End Sub

    Public Sub Serve(listener As TcpListener, root As String)
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim url As String = reader.ReadLine().Split(" "c)(1)
                Do While reader.ReadLine() <> ""
                Loop
                Dim file As String = Path.Combine(root, Uri.UnescapeDataString(New Uri(New Uri("http://localhost"), url).AbsolutePath).TrimStart("/"c))
                Dim body As Byte() = Nothing
                If IO.File.Exists(file) Then
                    body = IO.File.ReadAllBytes(file)
                ElseIf file.EndsWith(".zip") AndAlso Directory.Exists(file.Substring(0, file.Length - 4)) Then
                    Dim zip As String = Path.GetTempFileName()
                    IO.File.Delete(zip)
                    ZipFile.CreateFromDirectory(file.Substring(0, file.Length - 4), zip, CompressionLevel.Optimal, True)
                    body = IO.File.ReadAllBytes(zip)
                    IO.File.Delete(zip)
                End If
                Dim head As Byte() = Text.Encoding.ASCII.GetBytes(If(body Is Nothing, "HTTP/1.0 404 Not Found" & vbCrLf & "Content-Length: 0", "HTTP/1.0 200 OK" & vbCrLf & "Content-Length: " & body.Length) & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                If body IsNot Nothing Then stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub
End Module
