Public Class InputTests
    ' Job 1: the request's folder comes from the first argument, so the answer and the report go
    ' there when no report folder is given.
    <Fact>
    Public Sub RequestInASubfolderIsAnsweredThere()
        Dim dir As String = Subfolder()
        Using service As New Service()
            Assert.Equal(0, XMLPost(dir, ".\in\request.xml", "127.0.0.1:" & service.Port, "noshow"))
            Assert.Contains("<SolneTiaResponses>", File.ReadAllText(Path.Combine(dir, "in", "resp_request.xml")))
            Assert.Contains("Port: " & service.Port, File.ReadAllText(Path.Combine(dir, "in", "request.html")))
        End Using
    End Sub

    ' Job 2: a missing file or one that is not ".xml" gets the message box and nothing is written.
    <Fact>
    Public Sub WrongInputFileShowsTheBoxAndWritesNothing()
        Dim dir As String = Folder()
        File.Copy(Path.Combine(dir, "request.xml"), Path.Combine(dir, "request.txt"))
        For Each name As String In {"request.txt", "missing.xml"}
            Using p As Process = Start("XMLPost.exe", dir, name)
                Dim seen As Boolean = False
                For i As Integer = 1 To 60
                    Dim window As String = Xdotool("search", "--name", "Attention!")
                    seen = seen Or window <> ""
                    If window <> "" Then Xdotool("key", "--window", window.Split(CChar(vbLf))(0), "Return")
                    If p.WaitForExit(500) Then Exit For
                Next
                Assert.True(seen And p.HasExited)
                Assert.Equal(0, p.ExitCode)
            End Using
        Next
        Assert.Equal({"request.txt", "request.xml"}, Directory.GetFiles(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(dir, "reports")))
    End Sub

    Private Function Xdotool(ParamArray args() As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output As String = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ' Job 3: each broken rule is listed in error_<name>.html, in the request's folder when the
    ' report folder does not exist, and nothing is posted.
    <Fact>
    Public Sub BrokenRulesAreListedBesideTheRequest()
        Dim dir As String = Folder("SSN", "111-11-1111", "HomePhone", "555010010", "Zip", "9000", "DOB", "notadate",
                                   "BankCheckAmount", "-5", "State", "ZZ", "EmployerState", "California", "LandlordState", "ca", "LandlordPhone", Nothing)
        XMLPost(dir, "request.xml", "127.0.0.1:" & FreePort(), "NOSHOW", ".\missing")
        Dim html As String = File.ReadAllText(Path.Combine(dir, "error_request.html"))
        Assert.Contains("<h3>Validation Error</h3>", html)
        For Each message As String In {"Custom path: .\missing\ does not exists.", "111-11-1111 is not a correct format for SSN",
                "555010010 is not a correct format for HomePhone", "9000 is not a correct format for Zip", "notadate is not a correct format for DOB",
                "-5 is not a correct format for BankCheckAmount", "ZZ is not a correct format for State",
                "California is not a correct format for EmployerState", "Landlord Phone Number not provided"}
            Assert.Contains(message, html)
        Next
        Assert.DoesNotContain("ca is not", html)
        Assert.False(File.Exists(Path.Combine(dir, "resp_request.xml")))
    End Sub

    ' Job 3: with an existing report folder the list goes there; an ascending SSN and a check
    ' service without its bank fields are refused.
    <Fact>
    Public Sub BrokenRulesAreListedInTheReportFolder()
        Dim dir As String = Folder("SSN", "123-45-6789", "BankRoute", Nothing)
        XMLPost(dir, "request.xml", "127.0.0.1:" & FreePort(), "NOSHOW", ".\reports")
        Dim html As String = File.ReadAllText(Path.Combine(dir, "reports", "error_request.html"))
        Assert.Contains("123-45-6789 is not a correct format for SSN", html)
        Assert.Contains("Bank Route, Bank Account Number, Bank Check Amount, and Bank Check Number must be provided", html)
        Assert.False(File.Exists(Path.Combine(dir, "reports", "resp_request.xml")))
    End Sub
End Class
