Public Class ReportTests
    ' Jobs 4 and 5: the README's example asks for every service; the answer is saved and each
    ' section of the report shows what the stand-in's records hold.
    <Fact>
    Public Sub ExampleRequestIsPostedAndReported()
        Dim dir As String = Folder()
        Using service As New Service()
            Assert.Equal(0, XMLPost(dir, "request.xml", "127.0.0.1:" & service.Port, "NOSHOW", ".\reports"))
            Dim answer As String = File.ReadAllText(Path.Combine(dir, "reports", "resp_request.xml"))
            Assert.StartsWith("<SolneTiaResponses>", answer)
            Assert.EndsWith("</SolneTiaResponses>", answer)
            Dim html As String = File.ReadAllText(Path.Combine(dir, "reports", "request.html"))
            Assert.Contains("SSN: 512-34-****", Section(html, "uploadedinfo"))
            Assert.Contains("Midcity, NV 89001", Section(html, "ssnresponse"))
            Dim piv As String = Section(html, "pivresponse")
            Assert.Contains("12 Oak Street<br/>", piv)
            Assert.DoesNotContain("Elm", piv)
            Assert.Contains("Phone - No Match", piv)
            Assert.Contains("Address - Match", piv)
            Assert.Contains("Doe Household", Section(html, "phonelookup"))
            Dim bank As String = Section(html, "aovresponse")
            Assert.Contains("Route Number - 11100****", bank)
            Assert.Contains("Account Number - 1234****", bank)
            Assert.Contains("TRANSACTION VERIFIED", bank)
            Assert.Contains("Contoso Foods Payroll (555)010-0202", Section(html, "employernumber"))
            Assert.Contains("Mary Jones", Section(html, "landlordnumber"))
            Assert.Contains("Oakwood Apartments (555)010-0404", Section(html, "landlordnumber"))
            Assert.Contains("5 Birch Lane", Section(html, "personalref"))
            Assert.Contains("Acme Rentals : 5550100800", Section(html, "reportinquiry"))
            Assert.Contains("Account Number: A-7781", Section(html, "alert1one"))
            ' The port shown in the report must be the one that answered.
            Assert.Contains("Port: " & service.Port, html)
        End Using
    End Sub

    ' Job 5: without services, and with nothing on record, each section says so.
    <Fact>
    Public Sub RequestWithoutServicesSaysSo()
        ' Every service field is "n", and the SSN and home phone are chosen to match nothing on
        ' record, so the phone, skip and inquiry sections have no data either.
        Dim dir As String = Folder("SSN", "512-34-6780", "HomePhone", "5550109999", "SSNVerification", "n", "PersonalVerification", "n",
                                   "EmployerVerification", "n", "ReferenceVerification", "n", "LandlordVerification", "n", "ChkVerification", "n", "ProcessCheck", "n")
        Using service As New Service()
            ' The service is disposed right after the post, since the report is already written
            ' when XMLPost returns.
            XMLPost(dir, "request.xml", "127.0.0.1:" & service.Port, "NOSHOW", ".\reports")
        End Using
        Dim html As String = File.ReadAllText(Path.Combine(dir, "reports", "request.html"))
        For Each id As String In {"ssnresponse", "pivresponse", "aovresponse", "employernumber", "landlordnumber", "personalref"}
            Assert.Contains("Service Not Requested", Section(html, id))
        Next
        For Each id As String In {"phonelookup", "reportinquiry", "alert1one"}
            Assert.Contains("Nothing Returned", Section(html, id))
        Next
    End Sub

    ' Job 5: a home phone with no listings says Nothing Returned, and the sections after its
    ' lookup keep their own data.
    <Fact>
    Public Sub LookupWithoutListingsSaysNothingReturned()
        ' Only the home phone changes, so the lookup returns an empty PhoneLookup while the
        ' employer lookup and the skip data still come back.
        Dim dir As String = Folder("HomePhone", "5550109999")
        Using service As New Service()
            XMLPost(dir, "request.xml", "127.0.0.1:" & service.Port, "NOSHOW", ".\reports")
        End Using
        Dim html As String = File.ReadAllText(Path.Combine(dir, "reports", "request.html"))
        Assert.Contains("Nothing Returned", Section(html, "phonelookup"))
        Assert.Contains("Contoso Foods Payroll (555)010-0202", Section(html, "employernumber"))
        Assert.Contains("Account Number: A-7781", Section(html, "alert1one"))
    End Sub

    ' Job 5: an answer without the employer's phone says Nothing Returned, and the section closes
    ' only the blocks it opened.
    <Fact>
    Public Sub EmployerWithoutPhoneSaysNothingReturned()
        Dim port As Integer = FreePort()
        Dim dir As String = Folder()
        ' The fixed answer turns employment verification on but has no employer elements at all.
        Answering(port, "<SolneTiaResponses><RequestSettings><EmploymentVerification>ON</EmploymentVerification></RequestSettings></SolneTiaResponses>",
                  Sub() XMLPost(dir, "request.xml", "127.0.0.1:" & port, "NOSHOW", ".\reports"))
        Dim employer As String = Section(File.ReadAllText(Path.Combine(dir, "reports", "request.html")), "employernumber")
        Assert.Contains("Nothing Returned", employer)
        ' The counts of opening and closing div tags must be equal, which shows the section closed
        ' only the blocks it opened.
        Assert.Equal(Text.RegularExpressions.Regex.Matches(employer, "<div").Count, Text.RegularExpressions.Regex.Matches(employer, "</div>").Count)
    End Sub

    ' Job 5: the other four outcomes of the bank check.
    <Fact>
    Public Sub BankOutcomesAreReported()
        Using service As New Service()
            For Each c As String() In {({"BankRoute", "999999999", "Invalid Routing Number - Please verify and retry"}),
                                       ({"BankRoute", "222000111", "NON-PARTICIPATING BANK/INSTITUTION"}),
                                       ({"BankAccountNumber", "99999999", "INVALID ACCOUNT NUMBER"}),
                                       ({"BankCheckAmount", "900.00", "TRANSACTION DECLINED"})}
                ' A new folder for each case keeps the reports from overwriting one another.
                Dim dir As String = Folder(c(0), c(1))
                XMLPost(dir, "request.xml", "127.0.0.1:" & service.Port, "NOSHOW", ".\reports")
                Assert.Contains(c(2), Section(File.ReadAllText(Path.Combine(dir, "reports", "request.html")), "aovresponse"))
            Next
        End Using
    End Sub
End Class
