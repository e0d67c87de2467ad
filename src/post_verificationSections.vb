' Renders four report sections as HTML by appending to the shared module-level string htmlText,
' with one public Sub per section. Each Sub opens a div with a fixed id and an h2 heading, then
' writes one of three bodies: Service Not Requested when its request flag or input is off, Nothing
' Returned when its results are empty, or the formatted results. All inputs are module state
' filled elsewhere: flags such as personalVerification, employerVerification and processCheck,
' collections such as arrPIVVerification, arrPLPhoneSearch and arrPOE, and scalar bank fields.
' Each Sub must therefore run after that state is populated. The sections appear in htmlText in
' the order the callers invoke the Subs.
Imports System.Math
Imports System.Net
Imports System.Xml.XPath
Partial Module post

    ''' <summary>
    ''' Writes the pivresponse section. Its body is chosen by personalVerification and
    ''' arrPIVVerification. Each record becomes an address column on the left and a column of seven
    ''' match flags on the right.
    ''' </summary>
    Public Sub buildPIVr()
        ' Every append first runs RTrim on the accumulated htmlText, which drops trailing spaces
        ' left by the previous fragment before the next line is added. The leading tabs only set
        ' indentation in the generated markup.
        htmlText = RTrim(htmlText) & vbTab & "<div id=" & Chr(34) & "pivresponse" & Chr(34) & ">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>PIV Response:</h2>" & vbCrLf
        Dim PV As PIVVerification
        ' The three branches are exclusive. Only the Else branch reads record fields, so an
        ' unrequested or empty result never touches arrPIVVerification's items.
        If (personalVerification = False) Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        ElseIf (personalVerification = True And arrPIVVerification.Count = 0) Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            ' Writes one left/right pair per record with no separator between records. Several
            ' records therefore stack as repeated address and flag pairs.
            For Each PV In arrPIVVerification
                With PV
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Address: <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "address" & Chr(34) & ">" & vbCrLf
                    ' Field values pass through encodeText before insertion, while the literal
                    ' labels and tags are written as they are.
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.Addr1) & "<br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.City1) & ", " & encodeText(.State1) & " " & encodeText(.Zip1) & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf

                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    ' Only the value NO produces the nomatch class. Because the comparison is made
                    ' after UCase, "no" and "No" also count. Every other value renders as Match.
                    ' The same rule applies to the six fields checked below.
                    If UCase(.MatchFirstName) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> First Name - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> First Name - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchLastName) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> Last Name - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> Last Name - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchPhone) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> Phone - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> Phone - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchAddr1) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> Address - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> Address - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchCity1) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> City - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> City - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchState1) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> State - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> State - Match </span>" & vbCrLf
                    End If
                    If UCase(.MatchZip1) = "NO" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "nomatch" & Chr(34) & "> Zip Code - No Match </span>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span class=" & Chr(34) & "match" & Chr(34) & "> Zip Code - Match </span>" & vbCrLf
                    End If
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                End With
            Next
        End If
        ' Closes the outer pivresponse div. It sits after the If block, so all three branches end
        ' balanced.
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes the phonelookup section. Unlike the other Subs, the body is chosen by whether
    ''' housePhone is empty rather than by a Boolean flag. Each result is one wrap/middle block, and
    ''' an hr separates consecutive results.
    ''' </summary>
    Public Sub buildPLr()
        htmlText = RTrim(htmlText) & vbTab & "<div id=" & Chr(34) & "phonelookup" & Chr(34) & ">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Phone Lookup Response:</h2>" & vbCrLf
        If housePhone = "" Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "wrap" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "middle" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            Dim pls As PLPhoneSearch
            Dim nums As Integer
            Dim lcv As Integer
            ' nums is read once before the loop and lcv counts the rendered entries. Together they
            ' decide where separators go.
            nums = arrPLPhoneSearch.Count
            lcv = 0
            If nums = 0 Then
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "wrap" & Chr(34) & ">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "middle" & Chr(34) & ">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
            Else
                For Each pls In arrPLPhoneSearch
                    With pls
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "wrap" & Chr(34) & ">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "middle" & Chr(34) & ">" & vbCrLf
                        ' The person's name and the listing name go on separate lines, each passed
                        ' through encodeText.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.plFirstName) & " " & encodeText(.plLastName) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.plListingName) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<p class=" & Chr(34) & "address" & Chr(34) & ">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.plAddress) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.plCity) & ", " & encodeText(.plState) & " " & encodeText(.plZip) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</p>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<span>" & vbCrLf
                        ' The phone passes through formatPhone first and then through encodeText,
                        ' so whatever formatPhone returns is what gets encoded.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(formatPhone(.plPhone)) & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</span>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                        lcv += 1
                        ' lcv is incremented before this test, so the rule falls between entries
                        ' and never after the last one. With nums = 3, lcv becomes 1, 2, 3 and
                        ' only the first two entries are followed by hr2. With nums = 1, no rule
                        ' is written.
                        If nums > 1 And lcv <> nums Then
                            htmlText = RTrim(htmlText) & vbTab & vbTab & "<hr class=" & Chr(34) & "hr2" & Chr(34) & "/>" & vbCrLf
                        End If
                    End With
                Next
            End If
        End If
        ' Closes the phonelookup div for every branch.
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes the aovresponse section from processCheck and the scalar bank fields. The left column
    ''' shows institution details and the right column shows a status block chosen by iTranResp.
    ''' </summary>
    Public Sub buildBAIr()
        htmlText = RTrim(htmlText) & vbTab & "<div id=" & Chr(34) & "aovresponse" & Chr(34) & ">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Bank Account Information:</h2>" & vbCrLf
        If processCheck = False Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        ElseIf RTrim(BankName) = "" And RTrim(BankAddress) = "" And RTrim(AccountNumber) = "" Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            ' This comparison has no RTrim, unlike the test above, so a name made only of spaces
            ' still takes this branch and prints an empty institution line.
            If BankName <> "" Then
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Institution: <br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "address" & Chr(34) & ">" & vbCrLf
                ' The institution name and its formatted phone share one line, separated by a
                ' slash.
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(RTrim(BankName)) & " / " & encodeText(formatPhone(BankPhone)) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(RTrim(BankAddress)) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                ' Route and account numbers are printed only inside this block. When BankName is
                ' empty, the Else branch shows neither, even if they were returned.
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Route Number - " & encodeText(RTrim(BankRoute)) & "<br/>" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Account Number - " & encodeText(RTrim(AccountNumber)) & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
            Else
                htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Institution Name Not Available" & vbCrLf
                htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
            End If
            ' iTranResp selects the status block: 1 verified, 2 declined, 3 invalid routing
            ' number, 4 invalid account number, 5 non-participating institution. Any other value,
            ' for example 0, matches no Case, so no right column is written and the section holds
            ' only the left column.
            Select Case iTranResp
                Case 1
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "verified" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "TRANSACTION VERIFIED <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<img alt=" & Chr(34) & "VERIFIED" & Chr(34) & " src=" & Chr(34) & "https://images.example/images/verified.png" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                Case 2
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "declined" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "TRANSACTION DECLINED <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<img alt=" & Chr(34) & "DECLINED" & Chr(34) & " src=" & Chr(34) & "https://images.example/images/declined.png" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                Case 3
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "invalid" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Invalid Routing Number - Please verify and retry <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<img alt=" & Chr(34) & "INVALID" & Chr(34) & " src=" & Chr(34) & "https://images.example/images/invalid.png" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                ' Cases 3 and 4 share the invalid class and image and differ only in their message
                ' text.
                Case 4
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "invalid" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "INVALID ACCOUNT NUMBER <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<img alt=" & Chr(34) & "INVALID" & Chr(34) & " src=" & Chr(34) & "https://images.example/images/invalid.png" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                Case 5
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "nonpart" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "NON-PARTICIPATING BANK/INSTITUTION <br/>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<img alt=" & Chr(34) & "NON-PART" & Chr(34) & " src=" & Chr(34) & "https://images.example/images/nonpart.png" & Chr(34) & ">" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
            End Select
        End If
        ' Closes the aovresponse div for all branches, including when no status Case matched.
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub
    ''' <summary>
    ''' Writes the employernumber section. For each record in arrPOE, it writes the employer details
    ''' in a left column and lists every entry of arrPOEPhoneSearchList in a right column. It clears
    ''' arrPOE when it finishes.
    ''' </summary>
    Public Sub buildEPNVr()
        htmlText = RTrim(htmlText) & vbTab & "<div id=" & Chr(34) & "employernumber" & Chr(34) & ">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Employment Phone Number Verification:</h2>" & vbCrLf
        If (employerVerification = False) Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        ElseIf (employerVerification = True And arrPOE.Count = 0) Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned<br/>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            Dim nums As Integer
            Dim POEc As POE
            Dim pl As POEPhoneSearch
            ' nums is the size of the phone-search list, not of arrPOE. It is used only to place
            ' separators in the right column.
            nums = arrPOEPhoneSearchList.Count
            For Each POEc In arrPOE
                With POEc
                    ' A record with an empty POEPhone writes Nothing Returned, and Exit For then
                    ' leaves the loop at once. That record gets no right column, and any later
                    ' records in arrPOE are not rendered.
                    If .POEPhone = "" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                        Exit For
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "left" & Chr(34) & ">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<span>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.POECompany) & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</span> <br/>" & vbCrLf
                        ' The phone runs through formatPhone and then encodeText, matching the
                        ' phone handling in buildPLr and buildBAIr.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Phone: " & encodeText(formatPhone(.POEPhone)) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & encodeText(.POEAddress) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & encodeText(.POECity) & ", " & encodeText(.POEState) & " " & encodeText(.POEZip) & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                    End If

                    ' The right column is opened only for records that have a phone, because the
                    ' empty-phone path has already exited the loop.
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=" & Chr(34) & "right" & Chr(34) & ">" & vbCrLf

                    ' When the search list is empty, a message is written inside the right column
                    ' instead of entries, so the column still appears.
                    If arrPOEPhoneSearchList.Count.Equals(0) Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Nothing Returned<br><br>" & vbCrLf
                    Else
                        Dim intCntr As Integer = 0
                        ' The whole arrPOEPhoneSearchList is listed under every POE record.
                        ' Nothing here ties a search entry to the current record, so with two
                        ' records the same list appears twice.
                        For Each pl In arrPOEPhoneSearchList
                            With pl
                                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=" & Chr(34) & "address" & Chr(34) & ">" & vbCrLf
                                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.ListingName) & " " & encodeText(formatPhone(.Phone)) & "<br/>" & vbCrLf
                                ' The address line is written only when Address is non-empty.
                                ' State and zip are written only together with a non-empty City,
                                ' so they are omitted when City is blank.
                                If .Address <> "" Then htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.Address) & "<br/>" & vbCrLf
                                If .City <> "" Then htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.City) & ", " & encodeText(.State) & " " & encodeText(.Zip) & vbCrLf
                                htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                                ' intCntr is tested before it is incremented, so it runs from 0 to
                                ' nums - 1 and the last entry gets no rule. With nums = 3, entries
                                ' 0 and 1 are followed by hr1 and entry 2 is not.
                                If nums > 1 And intCntr <> (nums - 1) Then
                                    htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<hr class=" & Chr(34) & "hr1" & Chr(34) & "/>" & vbCrLf
                                End If
                                intCntr += 1
                            End With
                        Next
                    End If
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                End With
            Next
            ' arrPOE is set to Nothing after the loop on both the normal and the Exit For paths.
            ' It must be filled again before this Sub runs with employerVerification True, because
            ' the ElseIf test reads arrPOE.Count.
            arrPOE = Nothing
        End If
        ' Closes the employernumber div for every branch.
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

End Module
