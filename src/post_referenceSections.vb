''' <summary>
''' Builds the HTML body of a report by appending sections to the shared htmlText string: a landlord
''' phone check, personal phone references, report inquiries, Alert1One responses and a fixed
''' footer. Each Sub opens one outer div with an id and an h2 heading, then writes "Service Not
''' Requested", "Nothing Returned" or one block per record, using flags, lists and arrays held
''' outside this module. Field values go through encodeText before they enter the markup, and fixed
''' text is written as literal HTML. Sections appear in htmlText in the order the Subs are called.
''' buildDRIr and buildDA1Or set their input lists to Nothing when done, so those lists must be
''' filled again before either Sub runs a second time.
''' </summary>
Module post
    ''' <summary>
    ''' iR, iP, uP and zcount are module-level, not local, and only buildPPRr sets them here. zcount
    ''' is the upper bound of the reference loop over iR, and uP is the upper bound of the result
    ''' loop over iP. Their last values stay in place after buildPPRr returns.
    ''' </summary>
    Private iR As Integer
    Private iP As Integer
    Private uP As Integer
    Private zcount As Integer
    ''' <summary>
    ''' Written into the footer as "Port: " followed by the number's text. Nothing in this module
    ''' assigns it.
    ''' </summary>
    Private gPort As Integer
    ''' <summary>
    ''' Output buffer that every Sub appends to and that nothing here clears. Each append first
    ''' passes the buffer through RTrim, which removes only trailing spaces. Every fragment ends in
    ''' vbCrLf, so the line breaks stay in place.
    ''' </summary>
    Private htmlText As String

    ''' <summary>
    ''' Landlord details for the left column of the landlord section. Each field is tested against
    ''' "" on its own, so a blank field only leaves out its own line.
    ''' </summary>
    Private LLFirstName As String
    Private LLLastName As String
    Private LLCity As String
    Private LLState As String
    Private LLZip As String
    Private LLPhone As String

    ''' <summary>
    ''' Writes the landlord phone section. If the landlordVerification flag is off, it writes
    ''' "Service Not Requested". If arrLLPhoneSearchList is empty, it writes "Nothing Returned".
    ''' Otherwise it writes the landlord's details on the left and every search result on the right.
    ''' </summary>
    Sub buildLPNVr()

        'LANDLORD VERIFICATION
        htmlText = RTrim(htmlText) & vbTab & "<div id=""landlordnumber"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Landlord Phone Number Verification:</h2>" & vbCrLf
        Dim intCntr As Integer
        ' The flag is tested before the list, so an empty list still shows "Service Not Requested"
        ' when the service was not ordered.
        If landlordVerification = False Then 'no verification required
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf

        ElseIf arrLLPhoneSearchList.Count.Equals(0) Then 'nothing on file
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            Dim nums As Integer = arrLLPhoneSearchList.Count

            'LANDLORD INFO
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            ' Only the first name decides whether the name span is written. If it is present, the
            ' last name is appended even when blank, leaving a trailing space inside the span.
            If LLFirstName <> "" Then
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(RTrim(LLFirstName)) & " " & encodeText(RTrim(LLLastName)) & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</span>" & vbCrLf
            End If

            If LLPhone <> "" Then
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & encodeText(formatPhone(LLPhone)) & "<br/>" & vbCrLf
            End If

            ' City decides the whole line, so state and zip are written only alongside a city,
            ' even when they are blank.
            If LLCity <> "" Then
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & encodeText(LLCity) & " " & encodeText(LLState) & ", " & encodeText(LLZip) & vbCrLf
            End If
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf

            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""right"">" & vbCrLf
            ' One "address" block per search result, in list order. The phone in each block goes
            ' through formatPhone before encodeText.
            For Each LLPhoneSearchVar As LLPhoneSearch In arrLLPhoneSearchList
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""address"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(LLPhoneSearchVar.ListingName) & " " & encodeText(formatPhone(LLPhoneSearchVar.Phone)) & "<br/>" & vbCrLf
                If LLPhoneSearchVar.Address <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(LLPhoneSearchVar.Address) & "<br/>" & vbCrLf
                End If
                If LLPhoneSearchVar.City <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(LLPhoneSearchVar.City) & ", " & encodeText(LLPhoneSearchVar.State) & " " & encodeText(LLPhoneSearchVar.Zip) & vbCrLf
                End If
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                ' intCntr starts at the Integer default of 0. A rule goes between entries but not
                ' after the last one. For example, with nums = 3 it is written after intCntr = 0 and
                ' intCntr = 1 but not after intCntr = 2.
                If (nums > 1 And intCntr <> nums - 1) Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<hr class=""hr1""/>" & vbCrLf
                End If
                intCntr = intCntr + 1
            Next
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf

        End If
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes the personal reference section from parallel arrays. RefFirstName, RefLastName and
    ''' RefPhone hold one entry per reference. The two-dimensional ps arrays hold, for each
    ''' reference index, a row of lookup results.
    ''' </summary>
    Sub buildPPRr()

        'PERSONAL - PHONE REFERENCE VERIFICATION
        htmlText = RTrim(htmlText) & vbTab & "<div id=""personalref"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Personal-Phone References:</h2>" & vbCrLf
        ' The referenceVerification flag wins over the data check, just as the landlord flag does
        ' in buildLPNVr.
        If referenceVerification = False Then 'no verification required
            'personal reference verificaiton
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        ElseIf RefFirstName(0) = "" And RefLastName(0) = "" And RefPhone(0) = "" Then 'nothing on file
            'personal reference verificaiton

            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            ' The loop stops one element before the end of RefFirstName. For example, Length = 4
            ' gives zcount = 2, so iR runs 0, 1, 2 and index 3 is never listed.
            zcount = RefFirstName.Length - 2
            For iR = 0 To zcount 'each reference
                ' Stops at the first reference with no first name, last name or phone. Any entries
                ' after it are not written.
                If RefFirstName(iR) = "" And RefLastName(iR) = "" And RefPhone(iR) = "" Then Exit For
                ' Upper bound for iP, taken from the second dimension of psFirstName minus one.
                ' For example, a second dimension of 0 to 5 gives uP = 4, so iP runs 0 through 4.
                ' The value is the same on every pass.
                uP = psFirstName.GetUpperBound(1) - 1
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<span>" & vbCrLf
                ' If either name part is present, both are written followed by the phone. If both
                ' are blank, a fixed label stands in for the name.
                If RefFirstName(iR) <> "" Or RefLastName(iR) <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(RefFirstName(iR)) & " " & encodeText(RefLastName(iR)) & " : " & encodeText(formatPhone(RefPhone(iR))) & vbCrLf
                Else
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & "Reference Name Not Provided : " & encodeText(formatPhone(RefPhone(iR))) & vbCrLf
                End If
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</span>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf

                ' Only result slot 0 of this reference is tested. If its first and last names are
                ' both blank, the right column says "Nothing Returned" without looking at later
                ' slots.
                If psFirstName(iR, 0) = "" And psLastName(iR, 0) = "" Then 'no phone returned on this reference
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""right"">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                Else
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""right"">" & vbCrLf
                    For iP = 0 To uP 'phone addresses
                        ' Result rows with both names blank are skipped, so gaps between filled
                        ' slots produce no output.
                        If psFirstName(iR, iP) <> "" Or psLastName(iR, iP) <> "" Then
                            htmlText = RTrim(htmlText) & encodeText(RTrim(psFirstName(iR, iP))) & " " & encodeText(RTrim(psLastName(iR, iP))) & " " & encodeText(formatPhone(psPhone(iR, iP))) & "<br/>" & vbCrLf
                            htmlText = RTrim(htmlText) & "<div class=""refaddress"">" & vbCrLf
                            ' VB string comparison treats Nothing and "" as equal, so this leaves
                            ' out the address line for a blank or Nothing address.
                            If psAddress(iR, iP) <> vbNullString Then
                                htmlText = RTrim(htmlText) & encodeText(RTrim(psAddress(iR, iP))) & "<br/>" & vbCrLf
                            End If
                            ' City, state and zip are written without any blank check and
                            ' separated by plain spaces, unlike the comma layout used in the other
                            ' sections.
                            htmlText = RTrim(htmlText) & encodeText(RTrim(psCity(iR, iP))) & " " & encodeText(RTrim(psState(iR, iP))) & " " & encodeText(RTrim(psZip(iR, iP))) & vbCrLf
                            htmlText = RTrim(htmlText) & "</div>" & vbCrLf
                        End If
                    Next
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                End If
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf

                ' VB's And and Or evaluate every operand, so the iR + 1 index is read even when iR
                ' = zcount. It stays within bounds because zcount is Length - 2. For example, with
                ' zcount = 2 a rule follows iR = 0 and iR = 1, but only when the next reference
                ' has a name or phone.
                If zcount > 1 And iR <> zcount And _
                    (RefFirstName(iR + 1) <> "" Or RefLastName(iR + 1) <> "" Or RefPhone(iR + 1) <> "") Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<hr class=""hr2""/>" & vbCrLf
                End If
            Next
        End If
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes one "wrap" block per entry in arrInquiryList, holding the date, the company name and
    ''' phone, and the address lines.
    ''' </summary>
    Sub buildDRIr() 'REPORT INQUIRY
        htmlText = RTrim(htmlText) & vbTab & "<div id=""reportinquiry"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Northwind Reporting - Report Inquiry:</h2>" & vbCrLf
        If arrInquiryList.Count.Equals(0) Then 'nothing on file
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""middle"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            Dim intCntr As Integer = 0
            For Each rInq As Inquiry In arrInquiryList
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""middle"">" & vbCrLf
                ' Company date and phone are written as given, through encodeText only. Unlike the
                ' other sections, they are not passed to formatPhone.
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyDate) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyName) & " : " & encodeText(rInq.CompanyPhone) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyAddress1A) & "<br/>" & vbCrLf
                If rInq.CompanyAddress2A <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyAddress2A) & "<br/>" & vbCrLf
                End If
                ' Missing parts of the city line are shown as "N/S". For example, a blank city
                ' with state and zip present gives "N/S , " followed by state and zip. When two or
                ' all three parts are blank, the Else branch writes the fixed "N/S , N/S N/S"
                ' line, even if one part has a value.
                If (rInq.CompanyCity <> "" And rInq.CompanyState <> "" And rInq.CompanyZip <> "") Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyCity) & ", " & encodeText(rInq.CompanyState) & " " & encodeText(rInq.CompanyZip) & "<br/>" & vbCrLf
                ElseIf (rInq.CompanyCity = "" And rInq.CompanyState <> "" And rInq.CompanyZip <> "") Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & "N/S , " & encodeText(rInq.CompanyState) & " " & encodeText(rInq.CompanyZip) & "<br/>" & vbCrLf
                ElseIf (rInq.CompanyCity <> "" And rInq.CompanyState = "" And rInq.CompanyZip <> "") Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyCity) & ", " & "N/S " & encodeText(rInq.CompanyZip) & "<br/>" & vbCrLf
                ElseIf (rInq.CompanyCity <> "" And rInq.CompanyState <> "" And rInq.CompanyZip = "") Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(rInq.CompanyCity) & ", " & encodeText(rInq.CompanyState) & " " & "N/S " & "<br/>" & vbCrLf
                Else
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & "N/S , N/S N/S<br/>" & vbCrLf
                End If
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                ' The separator follows the same rule as the landlord list. For example, with 3
                ' inquiries, intCntr = 0 and intCntr = 1 get a rule and intCntr = 2 does not.
                If (arrInquiryList.Count > 1 And intCntr <> arrInquiryList.Count - 1) Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<hr class=""hr2""/>" & vbCrLf
                End If
                intCntr = intCntr + 1
            Next
        End If
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
        ' Clears the list once its section is written. The next caller must supply a new list
        ' before this Sub is used again.
        arrInquiryList = Nothing 'clear out the array
    End Sub

    ''' <summary>
    ''' Writes one block per entry in arrSkipResponseList, with labelled account, provider, subject,
    ''' address and credit fields. Unlike the other list sections, no separator rule goes between
    ''' entries.
    ''' </summary>
    Sub buildDA1Or() 'ALERT1ONE RESPONSES 
        htmlText = RTrim(htmlText) & vbTab & "<div id=""alert1one"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Northwind Reporting - Alert1One Responses:</h2>" & vbCrLf
        If arrSkipResponseList.Count.Equals(0) Then 'nothing on file
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""middle"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            For Each skipResp As SkipResponse In arrSkipResponseList
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""middle"">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Account Number: " & encodeText(skipResp.AccountNumber) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Provider: " & encodeText(skipResp.ContactName) & ", " & encodeText(formatPhone(skipResp.ContactPhone)) & "<br/>" & vbCrLf
                ' The subject is written as last name, first name, middle name, then the phone
                ' after formatPhone. A blank middle name leaves two spaces before the phone.
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Concerning: " & encodeText(skipResp.LastName) & ", " & encodeText(skipResp.FirstName) & " " & encodeText(skipResp.MiddleName) & " " & encodeText(formatPhone(skipResp.Phone)) & "<br/>" & vbCrLf
                ' Only the two address lines are optional. Every labelled credit field after them
                ' is written even when its value is blank.
                If skipResp.AddressOne <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(skipResp.AddressOne) & " <br/>" & vbCrLf
                End If
                If skipResp.AddresssTwo <> "" Then
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(skipResp.AddresssTwo) & " <br/>" & vbCrLf
                End If
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "OpenDate: " & encodeText(skipResp.OpenDate) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "DLP: " & encodeText(skipResp.LastPayment) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "HC: " & encodeText(skipResp.HighCredit) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "CBal: " & encodeText(skipResp.CurrentBalance) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Past Due: " & encodeText(skipResp.PastDueBalance) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Rating: " & encodeText(skipResp.Rating) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "# First Notices: " & encodeText(skipResp.FirstNotices) & " <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "# Bad Checks: " & encodeText(skipResp.BadChecks) & " <br/>" & vbCrLf
                ' Terms are written as the loan length and the monthly amount joined by "x".
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Terms: " & encodeText(skipResp.LoanLength) & "x" & encodeText(skipResp.MonthlyAmount) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Notes: " & encodeText(skipResp.Notes) & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
            Next
        End If
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
        arrSkipResponseList = Nothing 'clear out the array
    End Sub

    ''' <summary>
    ''' Appends the closing footer of fixed text, followed by the version number of the running
    ''' assembly and the port value held in gPort.
    ''' </summary>
    Sub buildFootNVersion()
        htmlText = RTrim(htmlText) & vbTab & "<div id=""footer"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div id=""alertclaim"">" & vbCrLf
        ' The footer text is fixed markup written without encodeText, so entities such as &trade;,
        ' &amp; and &copy; must already be in their escaped form here.
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span style=""font-size: 24px;"">Alert1One</span>&trade; - The National Skip Stolen Database with email alerts available by calling (555)555-0100 <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div id=""notice"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Notice: To comply with applicable laws, store in a secure place and limit access to those with actual business need to view. The Report is only intended for the purpose requested and the company requesting this report. Do NOT forward this Report on to any other party. Only dispose of this Report as described by Federal, State or Local Laws. This Report is protected under copyright. Requester agrees to hold <b>Northwind Reporting Co.</b> harmless in connection of any part of this report and its usage. <b>Northwind Reporting Co.</b> will attempt to maintain the highest accuracy of information accepting information, doesn't warrant the accuracy of information contain within this report." & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<br/><br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Social Security Number, Bank Routing Number &amp; Bank Account Number last 4 positions are masked to help minimize potential consumer fraud on this report." & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<br/><br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Account Numbers may be masked or encrypted to help minimize potential consumer fraud on this report." & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<br/><br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "&copy;2011, <b>Northwind Reporting Co.</b> — All rights reserved worldwide" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<br/><br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Software Licensed to Northwind Reporting Co. by Fabrikam Labs Corp." & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span>" & vbCrLf
        ' The version is read at run time from the assembly that contains this code, so it follows
        ' that assembly's version attribute, not a hard-coded value.
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "XMLPost Version: " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString() & " <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Port: " & gPort & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</span>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub
End Module
