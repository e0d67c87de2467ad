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

        ' With no port of 7015..7038 answering, the retries end and the last refusal stays logged.
        dir = Folder()
        Assert.Equal(0, XMLPost(dir, "request.xml", "127.0.0.1:" & FreePort(), "NOSHOW", ".\reports"))
        Assert.Equal("ErrorResponse", XElement.Load(Path.Combine(dir, "reports", "error_request.xml")).Name.LocalName)
        Assert.False(File.Exists(Path.Combine(dir, "reports", "request.html")))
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
End Class
