' Validates a screening-request XML file before it is posted, and writes an HTML error page when
' it fails. ParseCommandLineArgs splits the command line into the input file's folder and name,
' the destination host and port, a report-display flag and an optional report folder. precheck
' then reads that file and passes each recognised element's text to a check routine. The check
' routines add messages to the shared errors list and set presence flags passed ByRef, which
' precheck then uses to confirm that each requested service has the data it needs. precheck
' returns True only when errors is empty and no exception occurred.
Imports System.IO
Partial Module post
    Private rptVersion As Integer = 0
    ''' <summary>
    ''' Shared message list. The check routines add to it, and precheck turns every entry into one
    ''' list item of the error page, so anything already in it when precheck runs also makes
    ''' precheck return False.
    ''' </summary>
    Private errors As New ArrayList

    Private noDataMsg As String = "Please check the information submitted, correct and request again.<br><br>Thank you for your cooperation - Example Screening, Inc."

    ' data set reports: ref lastname, ref firstname, phone
    Private RefFirstName(5) As String
    ''' <summary>
    ''' VB array bounds are upper indices, so each of these holds six entries, indices 0 through 5.
    ''' </summary>
    Private RefLastName(5) As String
    Private RefPhone(5) As String


    ' data set reports: phone search
    Private psLastName(5, 50) As String
    ''' <summary>
    ''' Bounds (5, 50) give 6 by 51 slots per array, indices 0-5 by 0-50, and every phone-search
    ''' array here has that same shape.
    ''' </summary>
    Private psFirstName(5, 50) As String
    Private psListingName(5, 50) As String
    Private psAddress(5, 50) As String
    Private psCity(5, 50) As String
    Private psState(5, 50) As String
    Private psZip(5, 50) As String
    Private psPhone(5, 50) As String
    Private psMatchLastName(5, 50) As String
    Private psMatchFirstName(5, 50) As String
    Private psMatchAddress(5, 50) As String
    Private psMatchCity(5, 50) As String
    Private psMatchState(5, 50) As String
    Private psMatchZip(5, 50) As String
    Private psMatchPhone(5, 50) As String

    ' bankchex response
    Private BankResponse As String

    ' bank info
    Private BankName As String = ""
    Private BankAddress As String = ""
    Private BankPhone As String = ""
    Private BankRoute As String = ""

    ' counters
    Private iTranResp As Integer = 0
    Private iE As Integer

    ' check information
    Private CheckAmount As String
    Private CheckNumber As String
    Private AccountNumber As String = ""

    ' account verification options
    Private accessLevel As String

    ' upload data: id

    ' upload data: houseName, houseNumber, housePhone, houseZip, houseCity, houseState

    ' upload data; firstname, lastname, employer, requestid, ssn, dob

    ' upload data: tranID
    Private transactionNumber As String = ""

    ' upload push data LLFirstName, LLLastName, LLCity, LLState, LLZip, LLPhone, fAddr, fCity, fState, fZip, sAddr, sCity, sState, sZip, tAddr, tCity, tState, tZip



    Private landlordVerification As Boolean = False
    ''' <summary>
    ''' precheck does not touch these module-level service flags, because it declares locals of the
    ''' same names that hide them.
    ''' </summary>
    Private employerVerification As Boolean = False
    Private personalVerification As Boolean = False
    Private referenceVerification As Boolean = False
    Private SSNVerification As Boolean = False
    Private chkVisaPOS As Boolean = False
    Private chkVerification As Boolean = False
    Private chkACH As Boolean = False
    Private chkRCK As Boolean = False
    Private processCheck As Boolean = False

    ' http post data

    ' skip response fields
    Private arrSkipResponseList As New ArrayList
    Private arrInquiryList As New ArrayList

    ' ABI lists
    Private arrPOE As New ArrayList
    Private arrPOEPhoneSearchList As New ArrayList

    ' Checksys lists
    Private arrSSNVerification As New ArrayList
    Private arrPIVVerification As New ArrayList

    ' Locate Plus Lists
    Private arrLLPhoneSearchList As New ArrayList
    Private arrPLPhoneSearch As New ArrayList

    'run time vars

    Private packetMessage As String


    ''' <summary>
    ''' Fills the ByRef outputs from up to four command-line arguments, and an output whose argument
    ''' is absent keeps the caller's value. Any exception, for example CInt failing on a non-numeric
    ''' port, is caught and written to the error log along with the values parsed so far.
    ''' </summary>
    Public Sub ParseCommandLineArgs(ByRef destURL As String, ByRef port As Integer, ByRef sendPath As String, ByRef sendFile As String, ByRef showRpt As String, ByRef pathReport As String)
        Dim xargs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim i As Integer

        Try
            xargs = My.Application.CommandLineArgs

            If xargs.Count <> 0 Then
                ' first argument is the input file name
                sendFile = xargs.Item(0)
                xargs.Item(0).Remove(0, xargs.Item(0).Length)

                ' Example: C:\data\req.xml has its last backslash at position 8, so sendPath
                ' becomes C:\data\ (slash kept) and sendFile becomes the remaining 7 characters,
                ' req.xml.
                i = InStrRev(sendFile, "\", , vbTextCompare)
                If i > 0 Then
                    ' parse the path and file name
                    sendPath = Left(sendFile, i)
                    sendFile = Microsoft.VisualBasic.Right(sendFile, Len(RTrim(sendFile)) - i)
                Else
                    ' A bare file name is resolved against the current directory.
                    sendPath = ".\"
                End If
                ' second argument is the destination (optional)
                If xargs.Count > 1 Then
                    destURL = xargs.Item(1)

                    ' look for a port
                    i = InStrRev(destURL, ":", , vbTextCompare)
                    ' The last colon splits off the port: srv:8080 gives port 8080 and destURL
                    ' srv. Without a colon, port keeps its incoming value.
                    If i > 0 Then
                        port = CInt(Right(destURL, Len(RTrim(destURL)) - i))
                        destURL = Left(destURL, i - 1)
                    End If
                End If

                ' third argument is the show report status (optional)
                If xargs.Count > 2 Then
                    ' Stored in upper case, so show and SHOW yield the same value.
                    showRpt = xargs.Item(2).ToUpper
                End If

                ' fourth argument is alterante display path (optional)
                If xargs.Count > 3 Then
                    pathReport = xargs.Item(3)
                    ' A trailing backslash is guaranteed so that a file name can be appended
                    ' directly, as precheck does.
                    If Not pathReport.EndsWith("\") Then
                        pathReport = pathReport & "\"
                    End If
                End If
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message, destURL, sendPath, sendFile, port, pathReport)
        End Try
    End Sub
    ''' <summary>
    ''' Validates the file at sendPath &amp; sendFile and returns True when nothing was found wrong;
    ''' otherwise it builds an HTML error page and returns False. On the failure paths sendFile, and
    ''' either sendPath or pathReport, are rewritten ByRef to name the report file, so callers see
    ''' the report's path afterwards. destURL and port are used only for error logging, while pPort
    ''' is printed in the report footer.
    ''' </summary>
    Public Function precheck(ByRef sendPath As String, ByRef sendFile As String, ByRef pPort As Integer, Optional ByRef pathReport As String = "", Optional ByRef destURL As String = "", Optional ByRef port As Integer = 0) As Boolean
        Dim ssnSet As Boolean
        Dim phoneSet As Boolean
        Dim refphoneSet As Boolean
        Dim empphoneSet As Boolean
        Dim llphoneSet As Boolean
        Dim bankrouteSet As Boolean
        Dim bankchkamtSet As Boolean
        Dim bankacctnumSet As Boolean
        Dim bankchknumSet As Boolean
        Dim errWriter As StreamWriter
        Dim pos As Integer
        Dim rtn As Boolean = True
        ' These locals hide the module-level flags of the same names, so requested services are
        ' tracked only for this call.
        Dim personalVerification As Boolean = False
        Dim referenceVerification As Boolean = False
        Dim employerVerification As Boolean = False
        Dim landlordVerification As Boolean = False
        Dim SSNVerification As Boolean = False
        Dim ChkVerification As Boolean = False
        Dim processCheck As Boolean = False
        precheck = False
        processCheck = False
        llphoneSet = False
        empphoneSet = False
        refphoneSet = False
        phoneSet = False
        ssnSet = False
        SSNVerification = False
        ChkVerification = False
        bankrouteSet = False
        bankchkamtSet = False
        bankacctnumSet = False
        bankchknumSet = False

        Try

            ' A missing custom folder is reported as an error and clears rtn, which later sends
            ' the report next to the input file instead.
            If (pathReport <> "" AndAlso Not My.Computer.FileSystem.DirectoryExists(pathReport)) Then
                ' we are saving the report to the custom path
                errors.Add("Custom path: " & pathReport & " does not exists.")
                rtn = False
            End If


            Dim reader As New System.Xml.XmlTextReader(sendPath & sendFile)
            ' Setting XmlResolver to Nothing stops the reader from resolving external resources
            ' such as DTDs.
            reader.XmlResolver = Nothing
            reader.WhitespaceHandling = Xml.WhitespaceHandling.None

            Do While (reader.Read())
                reader.MoveToContent()
                'Process input XML file.
                If reader.NodeType = Xml.XmlNodeType.Element And Not reader.IsEmptyElement Then
                    Dim tname As String
                    Dim tvalue As String
                    Select Case reader.Name
                        Case "DateRequest", "DOB"
                            tvalue = reader.ReadString
                            ' ReadString leaves the reader on the element's end tag, whose Name is
                            ' the same, so tname still holds the field name.
                            tname = reader.Name
                            checkDate(tvalue, tname)
                        Case "SSN"
                            tvalue = reader.ReadString
                            tname = reader.Name
                            checkSSN(tvalue, tname, ssnSet)
                        Case "HomePhone", "EmployerPhone", "Ref1Phone", "Ref2Phone", "Ref3Phone", "Ref4Phone", "LandlordPhone"
                            tvalue = reader.ReadString
                            tname = reader.Name
                            checkPhone(tvalue, tname, phoneSet, refphoneSet, empphoneSet, llphoneSet)
                        Case "BankRoute", "BankCheckAmount", "BankAccountNumber", "BankCheckNumber"
                            tvalue = reader.ReadString
                            tname = reader.Name
                            checkBank(tvalue, tname, bankrouteSet, bankchkamtSet, bankacctnumSet, bankchknumSet)
                        Case "State", "EmployerState", "LandlordState"
                            tvalue = reader.ReadString
                            tname = reader.Name
                            checkState(tvalue, tname)
                        Case "Zip", "EmployerZip", "LandlordZip"
                            tvalue = reader.ReadString
                            tname = reader.Name
                            checkZip(tvalue, tname)
                        Case "PersonalVerification"
                            ' Only a value of y, in any case, requests a service; anything else
                            ' leaves the flag False.
                            If reader.ReadString.ToLower = "y" Then
                                personalVerification = True
                            End If
                        Case "ReferenceVerification"
                            If reader.ReadString.ToLower = "y" Then
                                referenceVerification = True
                            End If
                        Case "SSNVerification"
                            If reader.ReadString.ToLower = "y" Then
                                SSNVerification = True
                            End If
                        Case "ChkVerification"
                            If reader.ReadString.ToLower = "y" Then
                                ChkVerification = True
                            End If
                        Case "ProcessCheck"
                            If reader.ReadString.ToLower = "y" Then
                                processCheck = True
                            End If
                        Case "EmployerVerification"
                            If reader.ReadString.ToLower = "y" Then
                                employerVerification = True
                            End If
                        Case "LandlordVerification"
                            If reader.ReadString.ToLower = "y" Then
                                landlordVerification = True
                            End If
                    End Select
                End If
            Loop
            reader.Close()

            ' Each requested service must have its key data present. Presence is recorded even
            ' when the value failed its format check, so a malformed value yields a format message
            ' but not also a missing-data message.
            If (personalVerification Or SSNVerification) And ssnSet = False Then
                errors.Add("SSN not provided, unable to process Personal Verification or SSN Verification Services.")
            End If
            If (referenceVerification) And refphoneSet = False Then
                errors.Add("Reference Phone Numbers not found, unable to process Reference Verification Service.")
            End If
            If employerVerification And empphoneSet = False Then
                errors.Add("Employer Phone Number not provided, unable to process Employer Verification Service.")
            End If
            If landlordVerification And llphoneSet = False Then
                errors.Add("Landlord Phone Number not provided, unable to process Landlord Verification Service.")
            End If
            ' The check services need all four bank fields, and missing any one of them adds a
            ' single combined message.
            If (ChkVerification Or processCheck) And (bankrouteSet = False Or bankacctnumSet = False Or bankchkamtSet = False Or bankchknumSet = False) Then
                errors.Add("Bank Route, Bank Account Number, Bank Check Amount, and Bank Check Number must be provided to process Check Verification or Process Check Service.")
            End If

            ' Any entry in errors, including the custom-folder message, produces the report.
            If errors.Count <> 0 Then
                If pathReport <> "" And rtn = True Then

                    ' Report name: req.xml becomes error_req.xml, whose first dot is at position
                    ' 10. Left keeps error_req. and html is appended, giving error_req.html in the
                    ' report folder.
                    sendFile = "error_" & sendFile
                    pos = InStr(sendFile, ".")
                    pathReport = pathReport & (Left(sendFile, pos)) & "html"
                    If pathReport.Contains("\\") Then
                        pathReport.Replace("\\", "\")
                    End If
                    errWriter = New StreamWriter(RTrim(pathReport))
                Else

                    ' Without a usable custom folder the report is written beside the input file,
                    ' and sendPath now names that report.
                    sendFile = "error_" & sendFile
                    pos = InStr(sendFile, ".")
                    sendPath = sendPath & (Left(sendFile, pos)) & "html"
                    errWriter = New StreamWriter(RTrim(sendPath))
                End If
                ' The page is assembled in htmlText. The start, container, heading and subheading
                ' come first, then the validation list and footer are appended, and
                ' closeContainment and endHTML finish it in that order.
                startHTML()
                openContainment()
                buildHeading()
                buildSubHeading()
                htmlText = RTrim(htmlText) & "<div id=""validationmsg"">" & vbCrLf
                htmlText = RTrim(htmlText) & "<h3>Validation Error</h3>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & "<ol>" & vbCrLf
                Dim errText As String
                For Each errText In errors
                    ' Messages echo submitted values, so each is HTML-encoded before it is placed
                    ' in the page.
                    htmlText = RTrim(htmlText) & vbTab & "<li>" & System.Net.WebUtility.HtmlEncode(errText) & "</li>" & vbCrLf
                Next
                htmlText = RTrim(htmlText) & vbTab & "</ol>" & vbCrLf
                htmlText = RTrim(htmlText) & "</div>" & vbCrLf

                htmlText = RTrim(htmlText) & "<div id=""footer"">" & vbCrLf
                ' The footer stamps the current year, the running assembly's version and pPort, so
                ' a report shows which build and port produced it.
                htmlText = RTrim(htmlText) & "&copy;" & Year(Today) & ", <b>Example Screening, Inc.</b> &mdash; All rights reserved worldwide <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & "XMLPost Version: " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & "Port: " & pPort & vbCrLf
                htmlText = RTrim(htmlText) & "</div>" & vbCrLf

                closeContainment()
                If pathReport <> "" And rtn = True Then
                    endHTML(errWriter, "SHOW", pathReport)
                Else
                    endHTML(errWriter, "SHOW", sendPath)
                End If
                Return False

            Else
                Return True

            End If


            'Handle Errors
        Catch ex As Exception
            ' Any failure, such as an unreadable file or malformed XML, is logged and then
            ' reported through the same page layout, with the exception message in place of the
            ' validation list.
            WriteErrorLog(ex.Message, destURL, sendPath, sendFile, port, pathReport)
            Dim fileWriter As StreamWriter

            ' rtn here reflects only the custom-folder check, so the report location follows the
            ' same rule as on the validation path.
            If pathReport <> "" And rtn = True Then
                sendFile = "error_" & sendFile
                pos = InStr(sendFile, ".")
                pathReport = pathReport & (Left(sendFile, pos)) & "html"
                If pathReport.Contains("\\") Then
                    pathReport.Replace("\\", "\")
                End If
                fileWriter = New StreamWriter(RTrim(pathReport))
            Else
                sendFile = "error_" & sendFile
                pos = InStr(sendFile, ".")
                sendPath = sendPath & (Left(sendFile, pos)) & "html"
                fileWriter = New StreamWriter(RTrim(sendPath))
            End If
            startHTML()
            openContainment()
            buildHeading()
            buildSubHeading()

            htmlText = RTrim(htmlText) & "<div id=""errmsg"">" & vbCrLf & System.Net.WebUtility.HtmlEncode(ex.Message) & vbCrLf & "</div>" & vbCrLf

            htmlText = RTrim(htmlText) & "<div id=""footer"">" & vbCrLf
            htmlText = RTrim(htmlText) & "&copy;" & Year(Today) & ", <b>Example Screening, Inc.</b> &mdash; All rights reserved worldwide <br/>" & vbCrLf
            htmlText = RTrim(htmlText) & "XMLPost Version: " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & " <br/>" & vbCrLf
            htmlText = RTrim(htmlText) & "Port: " & pPort & vbCrLf
            htmlText = RTrim(htmlText) & "</div>" & vbCrLf

            closeContainment()

            If pathReport <> "" And rtn = True Then
                endHTML(fileWriter, "SHOW", pathReport)
            Else
                endHTML(fileWriter, "SHOW", sendPath)
            End If
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Marks the SSN as present whenever it is non-empty, then accepts only the 123-45-6789 or
    ''' 123456789 shapes. A wrong shape adds one message and returns early, while a valid shape goes
    ''' on to the repeated or sequential digit test below.
    ''' </summary>
    Private Sub checkSSN(ByRef inSSN As String, ByRef inName As String, ByRef ssnSet As Boolean)

        If inSSN <> "" Then
            ssnSet = True
            If Not System.Text.RegularExpressions.Regex.IsMatch(inSSN, "^\d{3}-\d{2}-\d{4}$") Then
                If Not System.Text.RegularExpressions.Regex.IsMatch(inSSN, "^\d{3}\d{2}\d{4}$") Then
                    errors.Add(inSSN & " is not a correct format for " & inName)
                    Exit Sub
                End If
            End If
            ' test for wack ssn (i.e. 111-11-1111)
            Dim digits(8) As Char
            Dim nextDigit As Integer
            Dim curDigit As Integer
            Dim isbad As Boolean

            ' Dashes are removed so the nine digits sit at indices 0-8, whichever shape was
            ' accepted.
            Dim nssn As String = inSSN.Replace("-", "")
            digits = nssn.ToCharArray()

            nextDigit = Convert.ToInt32(digits(0).ToString())

            ' The number is flagged when every later digit either equals the first digit or equals
            ' the first digit plus its position. 111111111 and 123456789 both match, while
            ' 123456780 fails at the last digit (expected 1 or 9, found 0), so isbad ends False
            ' and the number is accepted.
            For i As Integer = 1 To 8
                nextDigit = nextDigit + 1
                curDigit = Convert.ToInt32(digits(i).ToString())

                If digits(i).ToString() = digits(0) Or curDigit = nextDigit Then
                    isbad = True
                Else
                    isbad = False
                    ' The first digit that breaks the pattern ends the test, so a single mismatch
                    ' anywhere clears the flag.
                    Exit For
                End If
            Next

            If isbad = True Then

                errors.Add(inSSN & " is not a correct format for " & inName)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty values are ignored, and anything IsDate cannot read as a date under the current
    ''' culture adds a message.
    ''' </summary>
    Private Sub checkDate(ByRef inDate As String, ByRef inName As String)
        If inDate <> "" Then
            If Not IsDate(inDate) Then
                errors.Add(inDate & " is not a correct format for " & inName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records which kinds of phone number are present before checking the shape, so a malformed
    ''' number still satisfies the presence checks in precheck. Accepted shapes are 555-123-4567 or
    ''' ten bare digits, so 555 123 4567 or (555)123-4567 add a message.
    ''' </summary>
    Private Sub checkPhone(ByRef inPhone As String, ByRef inName As String, ByRef phoneSet As Boolean, ByRef refphoneSet As Boolean, ByRef empphoneSet As Boolean, ByRef llphoneSet As Boolean)
        If inPhone <> "" Then

            If inName = "HomePhone" Then
                phoneSet = True
            End If

            If inName = "Ref1Phone" Or inName = "Ref2Phone" Or inName = "Ref3Phone" Or inName = "Ref4Phone" Then
                refphoneSet = True
            End If

            If inName = "EmployerPhone" Then
                empphoneSet = True
            End If
            If inName = "LandlordPhone" Then
                llphoneSet = True
            End If

            If Not System.Text.RegularExpressions.Regex.IsMatch(inPhone, "^\d{3}-\d{3}-\d{4}$") Then
                If Not System.Text.RegularExpressions.Regex.IsMatch(inPhone, "^\d{3}\d{3}\d{4}$") Then
                    errors.Add(inPhone & " is not a correct format for " & inName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each bank field sets its presence flag when non-empty and is then checked by its own rule;
    ''' the element name picks exactly one branch.
    ''' </summary>
    Private Sub checkBank(ByRef inNum As String, ByRef inName As String, ByRef bankrouteSet As Boolean, ByRef bankchkamtSet As Boolean, ByRef bankacctnumSet As Boolean, ByRef bankchknumSet As Boolean)
        If inNum <> "" Then

            If inName = "BankRoute" Then
                bankrouteSet = True
                ' Routing numbers must be exactly nine digits.
                If Not System.Text.RegularExpressions.Regex.IsMatch(inNum, "^\d{9}$") Then
                    errors.Add(inNum & " is not a correct format for " & inName)
                End If
            End If
            If inName = "BankAccountNumber" Then
                ' max comes from the length of the element name, so the pattern here is
                ' ^\d{0,17}$, meaning digits only and at most 17 of them.
                Dim max As Integer = inName.Length
                Dim regexv As String = "^\d{0," + max.ToString + "}$"
                bankacctnumSet = True

                If Not System.Text.RegularExpressions.Regex.IsMatch(inNum, regexv) Then
                    errors.Add(inNum & " is not a correct format for " & inName)
                End If
            End If
            If inName = "BankCheckAmount" Then
                bankchkamtSet = True
                ' Numeric amounts of zero or more pass: 12.50 and 0 are accepted, while -5 is
                ' rejected. Non-numeric text is rejected without any conversion.
                If IsNumeric(inNum) Then
                    Dim value As Decimal
                    value = Convert.ToDecimal(inNum)
                    If value < 0D Then
                        errors.Add(inNum & " is not a correct format for " & inName)
                    End If
                Else
                    errors.Add(inNum & " is not a correct format for " & inName)

                End If
            End If
            If inName = "BankCheckNumber" Then
                ' Here the element name has 15 characters, which gives ^\d{0,15}$.
                Dim max As Integer = inName.Length
                Dim regexv As String = "^\d{0," + max.ToString + "}$"
                bankchknumSet = True

                If Not System.Text.RegularExpressions.Regex.IsMatch(inNum, regexv) Then
                    errors.Add(inNum & " is not a correct format for " & inName)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Accepts exactly two characters matching a listed state or DC code, in any case. The code is
    ''' wrapped in commas before the lookup so that only a whole entry matches: tx passes as ,TX,
    ''' while XX does not.
    ''' </summary>
    Private Sub checkState(ByRef inState As String, ByRef inName As String)
        If inState <> "" Then
            Dim statelist As String = ",AL,AK,AZ,AR,CA,CO,CT,DE,DC,FL,GA,HI,ID,IL,IN,IA,KS,KY,LA,ME,MD,MA,MI,MN,MS,MO,MT,NE,NV,NH,NJ,NM,NY,NC,ND,OH,OK,OR,PA,RI,SC,SD,TN,TX,UT,VT,VA,WA,WV,WI,WY,"
            If inState.Length <> 2 OrElse InStr(statelist, "," & UCase(inState) & ",") = 0 Then
                errors.Add(inState & " is not a correct format for " & inName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only five-digit ZIP codes pass, so a ZIP+4 value such as 12345-6789 adds an error.
    ''' </summary>
    Private Sub checkZip(ByRef inZip As String, ByRef inName As String)
        If inZip <> "" Then
            If Not System.Text.RegularExpressions.Regex.IsMatch(inZip, "^\d{5}$") Then
                errors.Add(inZip & " is not a correct format for " & inName)

            End If
        End If
    End Sub

End Module
