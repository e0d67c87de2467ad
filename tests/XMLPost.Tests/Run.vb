<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the built programs as their users do: each XMLPost run is a mono process of its own, started
' in a fresh folder, since the program serves one request per run and keeps its state in module fields.
Public Module Run
    Friend ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory

    ' A fresh folder with request.xml: the README's example request with the given fields changed
    ' (name, value pairs; Nothing removes the field).
    Public Function Folder(ParamArray changes() As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "xmlpost-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "reports"))
        Dim request As XElement = XElement.Load(Path.Combine(Bin, "example.xml"))
        For i As Integer = 0 To changes.Length - 1 Step 2
            request.SetElementValue(changes(i), changes(i + 1))
        Next
        request.Save(Path.Combine(dir, "request.xml"))
        Return dir
    End Function

    ' A fresh folder with the example request in its subfolder "in".
    Public Function Subfolder() As String
        Dim dir As String = Folder()
        Directory.CreateDirectory(Path.Combine(dir, "in"))
        File.Move(Path.Combine(dir, "request.xml"), Path.Combine(dir, "in", "request.xml"))
        Return dir
    End Function

    Public Function Start(ByVal program As String, ByVal dir As String, ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Bin, program) & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p As Process = Process.Start(info)
        p.BeginErrorReadLine()
        Return p
    End Function

    ' Runs XMLPost in dir and returns its exit code.
    Public Function XMLPost(ByVal dir As String, ParamArray args() As String) As Integer
        Using p As Process = Start("XMLPost.exe", dir, args)
            p.BeginOutputReadLine()
            Dim ended As Boolean = p.WaitForExit(60000)
            If Not ended Then p.Kill()
            Assert.True(ended, "XMLPost did not end")
            Return p.ExitCode
        End Using
    End Function

    ' A port in 7016..7038 on which nothing listens, nor on the port below it.
    Public Function FreePort() As Integer
        For port As Integer = 7016 To 7038
            If Free(port) AndAlso Free(port - 1) Then Return port
        Next
        Throw New InvalidOperationException("no free port in 7016..7038")
    End Function

    Private Function Free(ByVal port As Integer) As Boolean
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        Try
            listener.Start()
            Return True
        Catch ex As SocketException
            Return False
        Finally
            listener.Stop()
        End Try
    End Function

    ' Serves one connection on port as the service does, with the given answer, while run runs.
    Public Sub Answering(ByVal port As Integer, ByVal answer As String, ByVal run As Action)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim server As Task = Task.Run(
            Sub()
                Using client As TcpClient = listener.AcceptTcpClient()
                    Dim stream As NetworkStream = client.GetStream()
                    Dim buffer(8191) As Byte, received As String = ""
                    Do Until received.Contains("</Request>")
                        received &= Text.Encoding.UTF8.GetString(buffer, 0, stream.Read(buffer, 0, buffer.Length))
                    Loop
                    Dim data As Byte() = Text.Encoding.UTF8.GetBytes(answer)
                    stream.Write(data, 0, data.Length)
                    client.Client.Shutdown(SocketShutdown.Send)
                    Do While stream.Read(buffer, 0, buffer.Length) > 0
                    Loop
                End Using
            End Sub)
        Try
            run()
            Assert.True(server.Wait(10000))
        Finally
            listener.Stop()
        End Try
    End Sub

    ' The text of the report's section with the given id, up to the next section.
    Public Function Section(ByVal html As String, ByVal id As String) As String
        Dim start As Integer = html.IndexOf("<div id=""" & id & """>")
        Assert.True(start >= 0, id & " missing")
        Dim [end] As Integer = html.IndexOf(vbTab & "<div id=", start + 1)
        Return html.Substring(start, If([end] < 0, html.Length, [end]) - start)
    End Function
End Module

' The verification stand-in, listening on a free port until it is disposed.
Public Class Service
    Implements IDisposable
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly stub As Process = Start("VerificationService.exe", Bin, Port.ToString())

    Public Sub New()
        Assert.StartsWith("Verification stand-in listening", stub.StandardOutput.ReadLine())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        stub.Kill()
        stub.Dispose()
    End Sub
End Class
