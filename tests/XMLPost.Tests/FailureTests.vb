Public Class FailureTests
    ' Job 7: a refused connection is logged in error_<name>.xml and the next port is tried.
    <Fact>
    Public Sub UnreachableServiceIsLoggedAndTheNextPortTried()
        Dim dir As String = Folder()
        Using service As New Service()
            Assert.Equal(0, XMLPost(dir, "request.xml", "127.0.0.1:" & (service.Port - 1), "NOSHOW", ".\reports"))
            Dim log As XElement = XElement.Load(Path.Combine(dir, "reports", "error_request.xml"))
            Assert.Equal("ErrorResponse", log.Name.LocalName)
            Assert.Contains("Host: 127.0.0.1:" & (service.Port - 1) & ", File Name: request.xml", log.<ErrorMessage>.Value)
            Assert.Contains("Port: " & service.Port, File.ReadAllText(Path.Combine(dir, "reports", "request.html")))
        End Using
    End Sub

    ' Job 6: a malformed answer gives error_<name>.html with the parser's message, and an answer
    ' with no ">" is cut to nothing and gives noDataMsg; both beside the other reports.
    <Fact>
    Public Sub BadAnswerGivesAnErrorReport()
        Dim port As Integer = FreePort()
        Dim dir As String = Subfolder()
        Answering(port, "<SolneTiaResponses><RequestData></Oops>", Sub() XMLPost(dir, ".\in\request.xml", "127.0.0.1:" & port, "NOSHOW"))
        Assert.Contains("Oops", File.ReadAllText(Path.Combine(dir, "in", "error_request.html")))

        dir = Folder()
        Answering(port, "no markup at all", Sub() XMLPost(dir, "request.xml", "127.0.0.1:" & port, "NOSHOW", ".\reports"))
        Assert.Contains("Please check the information submitted", File.ReadAllText(Path.Combine(dir, "reports", "error_request.html")))
    End Sub

    ' Serves one connection on port as the service does, with the given answer, while run runs.
    Private Sub Answering(ByVal port As Integer, ByVal answer As String, ByVal run As Action)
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
                    stream.Write(Text.Encoding.UTF8.GetBytes("ACK"), 0, 3)
                    Threading.Thread.Sleep(300)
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
End Class
