' Orders up to three dated addresses from an SSN verification result by recency, formats phone
' numbers, and writes XML error files. OrderAddressDates copies the most recent address into the
' PIV verification object. It also stores the first, second and third addresses in module-level
' fields, so those fields hold whatever the last ordered record left. formatPhone and
' WriteErrorLog are standalone helpers that use no shared state.
Imports System.Xml
Imports System.Text
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports XMLPost.MatchCode

Partial Module post

	''' <summary>
	''' These hold the first, second and third most recent address parts and are set by
	''' OrderAddressDates. Second and third are assigned only when the dates are strictly ordered,
	''' so on ties they keep the values from an earlier call.
	''' </summary>
	Private fAddr, fCity, fState, fZip As String, sAddr, sCity, sState, sZip As String, tAddr, tCity, tState, tZip As String

	Public Class SkipResponse
		Public AccountNumber, ContactName, ContactPhone, LastName, FirstName, MiddleName, Phone, AddressOne, AddresssTwo, City, State, Zip, OpenDate, LastPayment, HighCredit, CurrentBalance, PastDueBalance, Rating, FirstNotices, BadChecks, LoanLength, MonthlyAmount, Notes As String
	End Class

	Public Class Inquiry
		Public CompanyDate, CompanyName, CompanyPhone, CompanyAddress1A, CompanyAddress2A, CompanyCity, CompanyState, CompanyZip As String
	End Class

	Public Class POE
		Public POECompany, POEAddress, POECity, POEState, POEZip, POEPhone As String
	End Class

    Public Class POEPhoneSearch
		Public LastName, FirstName, ListingName, Address, City, State, Zip, Phone As String

		Public MatchLastName, MatchFirstName, MatchAddress, MatchCity, MatchState, MatchZip, MatchPhone As String
	End Class

    Public Class LLPhoneSearch
        Public LastName, FirstName, ListingName, Address, City, State, Zip, Phone As String

        Public MatchLastName, MatchFirstName, MatchAddress, MatchCity, MatchState, MatchZip, MatchPhone As String
    End Class

    Public Class PLPhoneSearch
		Public plLastName, plFirstName, plListingName, plAddress, plCity, plState, plZip, plPhone As String

		Public plMatchLastName, plMatchFirstName, plMatchAddress, plMatchCity, plMatchState, plMatchZip, plMatchPhone As String
	End Class

	''' <summary>
	''' Each of the three addresses carries its own date. An unset Date equals Nothing
	''' (Date.MinValue), which compares as older than any real date in OrderAddressDates.
	''' </summary>
	Public Class SSNVerificationInfo
		Public FirstName, MiddleName, LastName, Gender, Phone, DOB, Dead As String

		Public Addr1DC As Date
		Public Addr1, City1, State1, Zip1 As String

		Public Addr2DC As Date
		Public Addr2, City2, State2, Zip2 As String

		Public Addr3DC As Date
		Public Addr3, City3, State3, Zip3 As String
	End Class

	''' <summary>
	''' OrderAddressDates fills Addr1 through Zip1 with the most recent address from
	''' SSNVerificationInfo.
	''' </summary>
	Public Class PIVVerification
		Public FirstName, MiddleName, LastName, Gender, Phone, DOB, Dead As String

		Public Addr1, City1, State1, Zip1 As String

		Public MatchFirstName, MatchLastName, MatchPhone, MatchAddr1, MatchCity1, MatchState1, MatchZip1 As String
	End Class


	''' <summary>
	''' Picks the address with the latest date, copies it into the PIV object's first-address fields
	''' and returns that same object. For example, with Addr2DC latest, Addr1DC next and Addr3DC
	''' oldest, Addr2 becomes first, Addr1 second and Addr3 third. No return type is declared, so
	''' the result is typed Object.
	''' </summary>
	Public Function OrderAddressDates(ByVal _PIVVerification As PIVVerification, ByVal _SSNVerification As SSNVerificationInfo)

		With _SSNVerification
			' Not applies to the whole comparison. So this branch takes Addr1 when it is non-empty
			' and the other two dates are unset, and it leaves the second and third fields
			' untouched.
			If Not .Addr1 = Nothing And .Addr2DC = Nothing And .Addr3DC = Nothing Then
				fAddr = .Addr1 : fCity = .City1 : fState = .State1 : fZip = .Zip1
				_PIVVerification.Addr1 = .Addr1 : _PIVVerification.City1 = .City1 : _PIVVerification.State1 = .State1 : _PIVVerification.Zip1 = .Zip1
			Else
				' When the two highest dates are equal, the lower-numbered address is taken.
				If (.Addr1DC >= .Addr2DC) And (.Addr1DC >= .Addr3DC) Then
					fAddr = .Addr1 : fCity = .City1 : fState = .State1 : fZip = .Zip1
					_PIVVerification.Addr1 = .Addr1 : _PIVVerification.City1 = .City1 : _PIVVerification.State1 = .State1 : _PIVVerification.Zip1 = .Zip1
					' Second and third are assigned only when the two remaining dates differ and
					' both fall strictly below the latest; otherwise they stay as they were.
					If (.Addr2DC > .Addr3DC) And (.Addr2DC < .Addr1DC) Then
						sAddr = .Addr2 : sCity = .City2 : sState = .State2 : sZip = .Zip2
						tAddr = .Addr3 : tCity = .City3 : tState = .State3 : tZip = .Zip3
					ElseIf (.Addr3DC > .Addr2DC) And (.Addr3DC < .Addr1DC) Then
						sAddr = .Addr3 : sCity = .City3 : sState = .State3 : sZip = .Zip3
						tAddr = .Addr2 : tCity = .City2 : tState = .State2 : tZip = .Zip2
					End If
				ElseIf (.Addr2DC > .Addr1DC) And (.Addr2DC >= .Addr3DC) Then
					fAddr = .Addr2 : fCity = .City2 : fState = .State2 : fZip = .Zip2
					_PIVVerification.Addr1 = .Addr2 : _PIVVerification.City1 = .City2 : _PIVVerification.State1 = .State2 : _PIVVerification.Zip1 = .Zip2
					If (.Addr1DC > .Addr3DC) And (.Addr1DC < .Addr2DC) Then
						sAddr = .Addr1 : sCity = .City1 : sState = .State1 : sZip = .Zip1
						tAddr = .Addr3 : tCity = .City3 : tState = .State3 : tZip = .Zip3
					ElseIf (.Addr3DC > .Addr1DC) And (.Addr3DC < .Addr2DC) Then
						sAddr = .Addr3 : sCity = .City3 : sState = .State3 : sZip = .Zip3
						tAddr = .Addr1 : tCity = .City1 : tState = .State1 : tZip = .Zip1
					End If
				ElseIf (.Addr3DC > .Addr1DC) And (.Addr3DC > .Addr2DC) Then
					fAddr = .Addr3 : fCity = .City3 : fState = .State3 : fZip = .Zip3
					_PIVVerification.Addr1 = .Addr3 : _PIVVerification.City1 = .City3 : _PIVVerification.State1 = .State3 : _PIVVerification.Zip1 = .Zip3
					If (.Addr2DC > .Addr1DC) And (.Addr2DC < .Addr3DC) Then
						sAddr = .Addr2 : sCity = .City2 : sState = .State2 : sZip = .Zip2
						tAddr = .Addr1 : tCity = .City1 : tState = .State1 : tZip = .Zip1
					ElseIf (.Addr1DC > .Addr2DC) And (.Addr1DC < .Addr3DC) Then
						sAddr = .Addr1 : sCity = .City1 : sState = .State1 : sZip = .Zip1
						tAddr = .Addr2 : tCity = .City2 : tState = .State2 : tZip = .Zip2
					End If
				End If
			End If
		End With

		Return _PIVVerification

	End Function

	' BEGIN STANDARD ROUTINES

	Public Function formatPhone(ByVal strPhone As String) As String

		' An 11-character value drops its last character, so only the first ten are kept.
		If Len(strPhone) = 11 Then
			strPhone = Left(strPhone, 10)
		End If

		' Any value that is not ten characters after trimming trailing spaces is returned
		' unformatted. For example, 1234567890 becomes (123)456-7890.
		If Len(RTrim(strPhone)) <> 10 Then
			Return RTrim(strPhone)
		Else
			Return "(" & Left(strPhone, 3) & ")" & Mid(strPhone, 4, 3) & "-" & Right(RTrim(strPhone), 4)
		End If

	End Function

	Private Sub WriteErrorLog(ByRef errMsg As Object, ByRef destURL As String, ByRef sendPath As String, ByRef sendFile As String, Optional ByRef port As Integer = 0, Optional ByRef pathReport As String = "")

		' sendFile is ByRef, so the caller's variable also becomes none when it was empty.
		If sendFile = "" Then sendFile = "none"

		Dim writeToLog As Object

		' The report directory is used only when it is given and exists. The folder is joined
		' directly to error_ and the file name, so it must end with a separator, and the writer
		' replaces any existing file of that name.
		If Not pathReport = "" And My.Computer.FileSystem.DirectoryExists(pathReport) Then
			writeToLog = New System.IO.StreamWriter(RTrim(pathReport & "error_" & sendFile))
		Else
			writeToLog = New System.IO.StreamWriter(RTrim(sendPath & "error_" & sendFile))
		End If

		writeToLog.Write("<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf)
		writeToLog.Write("<ErrorResponse>" & vbCrLf)
		writeToLog.Write("<ErrorText>Unable to process - please contact technical support</ErrorText>" & vbCrLf)
		' errMsg is Object, so this concatenation is late-bound; port shows as 0 when it is not
		' supplied.
		writeToLog.Write("<ErrorMessage>" + errMsg + " >  Host: " + RTrim(destURL) + ":" + port.ToString + ", File Name: " + RTrim(sendFile) + "</ErrorMessage>" + vbCrLf)
		writeToLog.Write("</ErrorResponse>" & vbCrLf)
		writeToLog.Close()

	End Sub

End Module
