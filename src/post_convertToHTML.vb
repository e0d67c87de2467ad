Imports System.Xml
Imports System.IO


Partial Module post

    ''' <summary>
    ''' Reads the service's XML answer held in xmlStream into module-level fields and lists, then
    ''' writes an HTML report. Any exception raised here, including one from opening the report
    ''' file, ends in an error report instead. reqFile is ByRef, so the "error_" prefix added in the
    ''' error branches is visible to the caller.
    ''' </summary>
    Sub ConvertToHTML(ByRef sendPath As String, ByRef reqFile As String, ByRef xmlStream As String, ByRef showRpt As String, ByRef pathReport As String)

        ' One employer record serves the whole call, and every POE and Employer element in the
        ' answer writes into this object. It is added to arrPOE when an employer phone lookup
        ' closes, or otherwise after parsing. It is set to Nothing after each add, so the check
        ' after the loop does not store it again.
        Dim newPOE As New POE
        ' Holds the 1-based position of the first dot in reqFile. Each branch, here and in the
        ' handlers, recomputes it before cutting the name. So a value left from the Try is never
        ' reused for the "error_" name, whose dot sits six places further on.
        Dim pos As Short
        ' Declared outside the Try so the handlers can reach it. It starts as Nothing so a handler
        ' can tell whether the writer was opened before the failure. Because it is typed Object,
        ' Close and the other calls on it are bound at run time.
        Dim swHTMLReports As Object = Nothing
        ' Set once in the Try and again in whichever handler runs, then handed to endHTML. So the
        ' path endHTML receives is always the one of the writer opened last.
        Dim htmlFilePath As String
        ' The reference index and the phone-listing index are module-level and must start at zero
        ' for each answer, or reference data would be filed under the slots used by the previous
        ' call.
        iR = 0
        iP = 0

        ' Everything from opening the report file to the final endHTML call runs under this Try. A
        ' failure in parsing, in a build step or in endHTML itself is therefore routed by
        ' exception type to one of the three handlers. Each handler starts the report over under
        ' an "error_" name.
        Try

            ' Create and open an HTML report file
            If pathReport <> "" Then
                ' InStr gives the 1-based position of the first dot, and Left keeps the name up to
                ' and including it. For example, "req123.xml" becomes "req123.html", and "a.b.xml"
                ' becomes "a.html". Without a dot, InStr gives 0 and the name is just "html".
                pos = InStr(reqFile, ".")
                ' pathReport is joined to the name with nothing in between, so it must already end
                ' in a path separator. For example, pathReport "rpt\" and reqFile "req123.xml"
                ' give "rpt\req123.html". The StreamWriter constructor creates the file, or
                ' overwrites one already there.
                htmlFilePath = pathReport & Left(reqFile, pos) & "html"
                ' The file is opened before parsing, so an unusable folder raises an IOException
                ' before any XML is read.
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            Else
                ' Without a report folder, the same naming rule is applied to sendPath, which must
                ' likewise end in a separator of its own.
                pos = InStr(reqFile, ".")
                htmlFilePath = sendPath & Left(reqFile, pos) & "html"
                ' RTrim removes trailing spaces only, so spaces carried at the end of the folder
                ' or name arguments do not become part of the file name.
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            End If

            ' Read the XML in the stream
            If Len(xmlStream) = 0 Then
                ' An empty answer is raised as an XmlException so the XML error branch writes
                ' noDataMsg into the report.
                Throw New XmlException(noDataMsg)
            End If

            ' The context supplies no name table, no namespace manager and no xml:lang value, and
            ' XmlSpace.None sets no xml:space scope. XmlTextReader takes a context when it is
            ' built from a string together with a node type, as on the statement below.
            Dim context As New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None)

            ' xmlStream is the XML text itself, not a file path; this constructor parses the
            ' string as a whole document.
            Dim Reader As XmlTextReader = New XmlTextReader(xmlStream, XmlNodeType.Document, context)
            ' With no resolver, DTDs and external entities named in the answer are never fetched.
            Reader.XmlResolver = Nothing

            ' This outer loop only watches for the root element. The root loop below has no Exit
            ' of its own and reads until the text runs out, so once it ends this Read also returns
            ' False and parsing is over. Nodes before the root are simply read past.
            Do While Reader.Read
                ' MoveToContent skips whitespace, comments and processing instructions, so every
                ' Select below sees an element name. Reader.Name is the same for a start tag and
                ' its end tag. Because of that, each "Case X" that names the enclosing element
                ' fires on X's end tag and closes that level.
                Reader.MoveToContent()

                ' The other sections are only looked for inside this root element. Anything
                ' outside it is read past without being used.
                If Reader.Name.Equals("SolneTiaResponses") Then
                    ' Each pass tests the current node against every section name in turn. When a
                    ' section's own loop ends, the reader is left on that section's closing tag,
                    ' whose name matches none of the later tests. The next Read then moves on to
                    ' the following section.
                    Do While (Reader.Read())
                        Reader.MoveToContent()
                        ' Applicant data as it was sent in the request. Each value is copied with
                        ' ReadString, which leaves the reader on the end tag.
                        If Reader.Name.Equals("RequestData") Then
                            ' Only the listed children are copied. Any other element, and every
                            ' text or whitespace node with an empty Name, falls through the Select
                            ' with nothing stored. Names such as FirstName, LastName and DOB also
                            ' occur in other sections, but this loop only runs between the
                            ' RequestData tags, so those values never mix.
                            Do While (Reader.Read())
                                Reader.MoveToContent()

                                ' The targets are module-level fields, and nothing in this method
                                ' clears them first. A child missing from this answer therefore
                                ' leaves the value stored by an earlier call in place.
                                Select Case Reader.Name

                                    Case "AddHouseCity1"
                                        ' ReadString returns the element's text, and an element
                                        ' with no text gives an empty string rather than Nothing.
                                        houseCity = Reader.ReadString

                                    Case "HomePhone1"
                                        housePhone = Reader.ReadString

                                    Case "AddHouseState1"
                                        houseState = Reader.ReadString

                                    Case "AddHouseNumber1"
                                        houseNumber = Reader.ReadString

                                    Case "RequestID"
                                        ulRequestID = Reader.ReadString

                                    Case "DOB"
                                        ulDOB = Reader.ReadString

                                    Case "Employer1"
                                        ulEmployer = Reader.ReadString

                                    Case "LastName"
                                        ulLName = Reader.ReadString

                                    Case "AddHouseName1"
                                        houseName = Reader.ReadString

                                    Case "FirstName"
                                        ulFName = Reader.ReadString

                                    Case "AddHouseZip1"
                                        houseZip = Reader.ReadString

                                    Case "SSN"
                                        ulSSN = Reader.ReadString

                                    ' The start tag was consumed by the test above, so this name
                                    ' here is the closing tag of the section.
                                    Case "RequestData"
                                        ' The reader is already on the closing tag, so
                                        ' MoveToContent leaves it there. Exit Do then hands that
                                        ' same tag to the section tests that follow, none of which
                                        ' match it.
                                        Reader.MoveToContent()
                                        Exit Do

                                End Select

                            Loop
                        End If

                        ' Identity-search answer. Each nested loop below also stops on the closing
                        ' tag of this element, so a missing inner closing tag cannot carry reading
                        ' into the bank or settings sections.
                        If Reader.Name.Equals("SolneTiaIDResponse") Then
                            ' RefId has to come before AccessLevel, because the search for
                            ' AccessLevel only begins inside the RefId branch. An identity answer
                            ' without RefId is read to its closing tag with nothing stored, and
                            ' refID keeps whatever an earlier call left in it.
                            Do While (Reader.Read())
                                Reader.MoveToContent()

                                If Reader.Name.Equals("RefId") Then
                                    refID = Reader.ReadString()

                                    ' This loop runs until the identity answer closes, testing
                                    ' every node it reads for AccessLevel.
                                    Do While (Reader.Read())
                                        Reader.MoveToContent()

                                        ' AccessLevel must in turn come before its level element.
                                        ' Names are compared with accessLevel only after it has
                                        ' been set, so a level element that precedes it is read
                                        ' past unused.
                                        If Reader.Name.Equals("AccessLevel") Then
                                            Reader.MoveToContent()
                                            ' The level value selects which child element holds
                                            ' the data. For example, an AccessLevel of " 3 " makes
                                            ' the code look for an element named "Level3".
                                            accessLevel = "Level" & Trim(Reader.ReadString())

                                            ' Level elements whose names differ from accessLevel
                                            ' are passed over together with everything inside
                                            ' them. On this loop, only a name equal to accessLevel
                                            ' and the closing tag of the identity answer are
                                            ' tested.
                                            Do While (Reader.Read())
                                                Reader.MoveToContent()

                                                If Reader.Name.Equals(accessLevel) Then

                                                    'Initialize landlord variable
                                                    LLCity = ""
                                                    ' These are module-level fields. They are cleared at
                                                    ' each level element, so an answer without landlord
                                                    ' fields shows empty values rather than values from
                                                    ' an earlier call.
                                                    LLFirstName = ""
                                                    LLLastName = ""
                                                    LLPhone = ""
                                                    LLState = ""
                                                    LLZip = ""

                                                    ' Each Case below either copies one value with
                                                    ' ReadString or hands a whole subsection to a nested
                                                    ' loop that stops on that subsection's closing tag.
                                                    ' Either way, the next Read here steps past a
                                                    ' closing tag. The reference phone-lookup Case is
                                                    ' different: it leaves the reader on the lookup's
                                                    ' start tag, so the PhoneSearch Case can take over
                                                    ' on the next pass.
                                                    Do While (Reader.Read())
                                                        Reader.MoveToContent()

                                                        ' Select Case tries its Cases in written order and
                                                        ' stops at the first match. All the fixed names are
                                                        ' therefore tested before the last Case, which
                                                        ' compares with the run-time value held in
                                                        ' accessLevel.
                                                        Select Case Reader.Name

                                                            ' The SSNLookup start tag enters the nested loop,
                                                            ' and each SSNSearch inside it becomes one pair of
                                                            ' records. The loop ends on the SSNLookup closing
                                                            ' tag, after which this loop resumes.
                                                            Case "SSNLookup"

                                                                Do While (Reader.Read())
                                                                    Reader.MoveToContent()

                                                                    Select Case Reader.Name

                                                                        ' One SSNSearch element yields one SSN record and
                                                                        ' one PIV record. Both are created here and stored
                                                                        ' only when the SSNSearch closing tag is reached.
                                                                        Case "SSNSearch"

                                                                            ' Both records and the three date strings are
                                                                            ' declared inside this Case. Every SSNSearch
                                                                            ' therefore starts with new objects, and none of its
                                                                            ' fields come from the previous search.
                                                                            Dim ssnInfo As New SSNVerificationInfo
                                                                            Dim pivInquiry As New PIVVerification
                                                                            Dim strAddr1Date As String
                                                                            Dim strAddr2Date As String
                                                                            Dim strAddr3Date As String

                                                                            ' Elements not named below, and text and whitespace
                                                                            ' nodes, pass through unmatched. Only the SSNSearch
                                                                            ' closing tag ends the loop short of the end of the
                                                                            ' text.
                                                                            Do While (Reader.Read())
                                                                                Reader.MoveToContent()

                                                                                Select Case Reader.Name

                                                                                    ' The name, gender, phone, DOB and deceased values
                                                                                    ' are read once into the SSN record and then copied
                                                                                    ' across. The PIV record holds the same text without
                                                                                    ' a second read of the element.
                                                                                    Case "FirstName"
                                                                                        ssnInfo.FirstName = Reader.ReadString
                                                                                        ' The person fields are copied to both records
                                                                                        ' because the SSN and PIV sections of the report
                                                                                        ' each show them.
                                                                                        pivInquiry.FirstName = ssnInfo.FirstName

                                                                                    Case "MiddleName"
                                                                                        ssnInfo.MiddleName = Reader.ReadString
                                                                                        pivInquiry.MiddleName = ssnInfo.MiddleName

                                                                                    Case "LastName"
                                                                                        ssnInfo.LastName = Reader.ReadString
                                                                                        pivInquiry.LastName = ssnInfo.LastName

                                                                                    Case "Gender"
                                                                                        ssnInfo.Gender = Reader.ReadString
                                                                                        pivInquiry.Gender = ssnInfo.Gender

                                                                                    Case "Phone"
                                                                                        ssnInfo.Phone = Reader.ReadString
                                                                                        pivInquiry.Phone = ssnInfo.Phone

                                                                                    Case "DOB"
                                                                                        ssnInfo.DOB = Reader.ReadString
                                                                                        pivInquiry.DOB = ssnInfo.DOB

                                                                                    Case "DeceasedFlag"
                                                                                        ssnInfo.Dead = Reader.ReadString
                                                                                        pivInquiry.Dead = ssnInfo.Dead

                                                                                    Case "Addr1CreateDate"
                                                                                        strAddr1Date = Reader.ReadString
                                                                                        ' An empty date element stores the minimum date
                                                                                        ' (1/1/0001) instead of converting an empty string,
                                                                                        ' so later ordering by date has a value to compare.
                                                                                        If strAddr1Date = "" Then
                                                                                            ssnInfo.Addr1DC = #1/1/0001#
                                                                                        Else
                                                                                            ssnInfo.Addr1DC = strAddr1Date
                                                                                        End If

                                                                                    ' The three address slots are filled independently,
                                                                                    ' each with its own date. An address whose date
                                                                                    ' element is absent gets no date assigned here.
                                                                                    Case "Addr1"
                                                                                        ssnInfo.Addr1 = Reader.ReadString

                                                                                    Case "City1"
                                                                                        ssnInfo.City1 = Reader.ReadString

                                                                                    Case "State1"
                                                                                        ssnInfo.State1 = Reader.ReadString

                                                                                    Case "Zip1"
                                                                                        ssnInfo.Zip1 = Reader.ReadString

                                                                                    Case "Addr2CreateDate"
                                                                                        strAddr2Date = Reader.ReadString
                                                                                        If strAddr2Date = "" Then
                                                                                            ssnInfo.Addr2DC = #1/1/0001#
                                                                                        Else
                                                                                            ssnInfo.Addr2DC = strAddr2Date
                                                                                        End If

                                                                                    Case "Addr2"
                                                                                        ssnInfo.Addr2 = Reader.ReadString

                                                                                    Case "City2"
                                                                                        ssnInfo.City2 = Reader.ReadString

                                                                                    Case "State2"
                                                                                        ssnInfo.State2 = Reader.ReadString

                                                                                    Case "Zip2"
                                                                                        ssnInfo.Zip2 = Reader.ReadString

                                                                                    Case "Addr3CreateDate"
                                                                                        strAddr3Date = Reader.ReadString
                                                                                        If strAddr3Date = "" Then
                                                                                            ssnInfo.Addr3DC = #1/1/0001#
                                                                                        Else
                                                                                            ssnInfo.Addr3DC = strAddr3Date
                                                                                        End If

                                                                                    Case "Addr3"
                                                                                        ssnInfo.Addr3 = Reader.ReadString

                                                                                    Case "City3"
                                                                                        ssnInfo.City3 = Reader.ReadString

                                                                                    Case "State3"
                                                                                        ssnInfo.State3 = Reader.ReadString

                                                                                    Case "Zip3"
                                                                                        ssnInfo.Zip3 = Reader.ReadString

                                                                                        '
                                                                                        'INFORMATION TO COMPLETE PIV TABLE SECTION (S)
                                                                                        '

                                                                                    Case "MatchLastName"
                                                                                        ' The Match fields are set on the PIV record only;
                                                                                        ' the SSN record receives none of them.
                                                                                        pivInquiry.MatchLastName = Reader.ReadString

                                                                                    Case "MatchFirstName"
                                                                                        pivInquiry.MatchFirstName = Reader.ReadString

                                                                                    Case "MatchAddr1"
                                                                                        pivInquiry.MatchAddr1 = Reader.ReadString

                                                                                    Case "MatchCity1"
                                                                                        pivInquiry.MatchCity1 = Reader.ReadString

                                                                                    Case "MatchState1"
                                                                                        pivInquiry.MatchState1 = Reader.ReadString

                                                                                    Case "MatchZip1"
                                                                                        pivInquiry.MatchZip1 = Reader.ReadString

                                                                                    Case "MatchPhone"
                                                                                        pivInquiry.MatchPhone = Reader.ReadString

                                                                                    Case "SSNSearch"
                                                                                        ' OrderAddressDates runs before either record is
                                                                                        ' stored, so both lists receive the records as that
                                                                                        ' call leaves them. Setting the locals to Nothing
                                                                                        ' keeps a later SSNSearch from writing into a record
                                                                                        ' already in the list.
                                                                                        OrderAddressDates(pivInquiry, ssnInfo)
                                                                                        '
                                                                                        'INFORMATION TO COMPLETE PIV TABLE SECTION (F)
                                                                                        '
                                                                                        arrSSNVerification.Add(ssnInfo)
                                                                                        ssnInfo = Nothing
                                                                                        ' Each SSNSearch adds exactly one entry to each
                                                                                        ' list, in the same step. The two lists therefore
                                                                                        ' grow in step while this answer is parsed.
                                                                                        arrPIVVerification.Add(pivInquiry)
                                                                                        pivInquiry = Nothing

                                                                                        ' Leaving here returns to the SSNLookup loop, which
                                                                                        ' next meets either another SSNSearch start tag or
                                                                                        ' the SSNLookup closing tag.
                                                                                        Exit Do
                                                                                End Select
                                                                            Loop

                                                                        ' Closing tag of SSNLookup; control returns to the
                                                                        ' access-level loop.
                                                                        Case "SSNLookup"
                                                                            Exit Do

                                                                    End Select
                                                                Loop

                                                            ' Both the POE* and the Employer* element names fill
                                                            ' the same single employer record, newPOE. That
                                                            ' record is created once per call.
                                                            Case "POECompany", "POEAddress", "POECity", "POEState", "POEZip", "POEPhone", "POEPhoneLookup", "EmployerCompany", "EmployerAddress", "EmployerCity", "EmployerState", "EmployerZip", "EmployerPhone", "EmployerPhoneLookup"

                                                                ' The outer Case only lets these names in. This
                                                                ' inner Select pairs each POE name with its Employer
                                                                ' twin, so both spellings fill the same field. If
                                                                ' both appear, the later one in the answer
                                                                ' overwrites the earlier.
                                                                Select Case Reader.Name

                                                                    Case "POECompany", "EmployerCompany"
                                                                        newPOE.POECompany = Reader.ReadString

                                                                    Case "POEAddress", "EmployerAddress"
                                                                        newPOE.POEAddress = Reader.ReadString

                                                                    Case "POECity", "EmployerCity"
                                                                        newPOE.POECity = Reader.ReadString

                                                                    Case "POEState", "EmployerState"
                                                                        newPOE.POEState = Reader.ReadString

                                                                    Case "POEZip", "EmployerZip"
                                                                        newPOE.POEZip = Reader.ReadString

                                                                    Case "POEPhone", "EmployerPhone"
                                                                        newPOE.POEPhone = Reader.ReadString

                                                                    Case "POEPhoneLookup", "EmployerPhoneLookup"

                                                                        ' Here the loop starts after the lookup's start tag,
                                                                        ' so each PhoneSearch start tag arrives before its
                                                                        ' fields. The flag toggles on every PhoneSearch
                                                                        ' name: the start tag arms it, and the end tag
                                                                        ' stores the filled record. A new record is created
                                                                        ' at the top of the loop once the previous one has
                                                                        ' been stored.
                                                                        Dim poePhoneSearchItem As New POEPhoneSearch
                                                                        ' Because it has an initializer, the flag is set to
                                                                        ' False every time an employer lookup begins. Each
                                                                        ' lookup therefore starts with its first PhoneSearch
                                                                        ' tag arming it.
                                                                        Dim blnGrabOneRecord As Boolean = False
                                                                        ' For example, with two listings: the first start
                                                                        ' tag arms the flag, and the first end tag stores
                                                                        ' listing one and clears the local. The top of the
                                                                        ' loop then creates a new record and the second
                                                                        ' start tag arms again. The second end tag stores
                                                                        ' listing two, and the lookup's closing tag then
                                                                        ' stores the employer record.
                                                                        Do While Reader.Read
                                                                            If IsNothing(poePhoneSearchItem) Then
                                                                                poePhoneSearchItem = New POEPhoneSearch
                                                                            End If

                                                                            Reader.MoveToContent()

                                                                            ' Field names here are shared with the other listing
                                                                            ' loops. Each loop only runs inside its own lookup,
                                                                            ' so these values reach only the employer listing
                                                                            ' record.
                                                                            Select Case Reader.Name

                                                                                Case "LastName"
                                                                                    poePhoneSearchItem.LastName = Reader.ReadString

                                                                                Case "FirstName"
                                                                                    poePhoneSearchItem.FirstName = Reader.ReadString

                                                                                Case "ListingName"
                                                                                    poePhoneSearchItem.ListingName = Reader.ReadString

                                                                                Case "Address"
                                                                                    poePhoneSearchItem.Address = Reader.ReadString

                                                                                Case "City"
                                                                                    poePhoneSearchItem.City = Reader.ReadString

                                                                                Case "State"
                                                                                    poePhoneSearchItem.State = Reader.ReadString

                                                                                Case "Zip"
                                                                                    poePhoneSearchItem.Zip = Reader.ReadString

                                                                                Case "Phone"
                                                                                    poePhoneSearchItem.Phone = Reader.ReadString

                                                                                Case "MatchLastName"
                                                                                    poePhoneSearchItem.MatchLastName = Reader.ReadString

                                                                                Case "MatchFirstName"
                                                                                    poePhoneSearchItem.MatchFirstName = Reader.ReadString

                                                                                Case "MatchAddress"
                                                                                    poePhoneSearchItem.MatchAddress = Reader.ReadString

                                                                                Case "MatchCity"
                                                                                    poePhoneSearchItem.MatchCity = Reader.ReadString

                                                                                Case "MatchState"
                                                                                    poePhoneSearchItem.MatchState = Reader.ReadString

                                                                                Case "MatchZip"
                                                                                    poePhoneSearchItem.MatchZip = Reader.ReadString

                                                                                Case "MatchPhone"
                                                                                    poePhoneSearchItem.MatchPhone = Reader.ReadString

                                                                                Case "PhoneSearch"
                                                                                    If blnGrabOneRecord Then
                                                                                        arrPOEPhoneSearchList.Add(poePhoneSearchItem)
                                                                                        poePhoneSearchItem = Nothing
                                                                                        blnGrabOneRecord = False
                                                                                    Else
                                                                                        blnGrabOneRecord = True
                                                                                    End If

                                                                                ' Closing tag of the lookup. The employer record is
                                                                                ' stored here and set to Nothing, so the check after
                                                                                ' parsing does not add it a second time.
                                                                                Case "POEPhoneLookup", "EmployerPhoneLookup"
                                                                                    arrPOE.Add(newPOE)
                                                                                    newPOE = Nothing
                                                                                    ' Returns to the level loop, which steps past the
                                                                                    ' lookup's closing tag on its next Read.
                                                                                    Exit Do

                                                                            End Select
                                                                        Loop

                                                                End Select

                                                            ' blnGrabOneRecord has no initializer. Its value on
                                                            ' entry depends on the VB rule for block-level
                                                            ' locals, not on this line.
                                                            Case "PhoneLookup"
                                                                Dim blnGrabOneRecord As Boolean
                                                                Dim blnDoneReading As Boolean = False
                                                                Reader.MoveToContent()
                                                                ' This loop makes no MoveToContent call, so
                                                                ' whitespace and text nodes arrive with an empty
                                                                ' Name and match no Case. Element tags are handled
                                                                ' as they come.
                                                                Do While (Reader.Read())

                                                                    Select Case Reader.Name

                                                                        ' The enclosing loop has already consumed this
                                                                        ' PhoneSearch start tag, so the toggle runs one tag
                                                                        ' behind. The first end tag only arms it. Each
                                                                        ' following start tag stores the record read so far,
                                                                        ' and the closing PhoneLookup tag stores the last
                                                                        ' one. For example, with two listings they are
                                                                        ' stored at the second start tag and at the closing
                                                                        ' PhoneLookup tag.
                                                                        Case "PhoneSearch"
                                                                            '
                                                                            'Set up new Phone Lookup Search object
                                                                            '
                                                                            Dim phoneSearchItem As New PLPhoneSearch
                                                                            ' Unlike the loop around it, this one calls
                                                                            ' MoveToContent on each pass. It runs across listing
                                                                            ' boundaries and ends only at the closing
                                                                            ' PhoneLookup tag, so one entry into this Case reads
                                                                            ' every listing of the lookup.
                                                                            Do While (Reader.Read())
                                                                                ' After a listing has been stored the local is
                                                                                ' Nothing. The next pass then creates a fresh
                                                                                ' record, and the following listing's fields go into
                                                                                ' a new object.
                                                                                If IsNothing(phoneSearchItem) Then
                                                                                    phoneSearchItem = New PLPhoneSearch
                                                                                End If

                                                                                Reader.MoveToContent()

                                                                                Select Case Reader.Name

                                                                                    Case "LastName"
                                                                                        phoneSearchItem.plLastName = Reader.ReadString

                                                                                    Case "FirstName"
                                                                                        phoneSearchItem.plFirstName = Reader.ReadString

                                                                                    Case "ListingName"
                                                                                        phoneSearchItem.plListingName = Reader.ReadString

                                                                                    Case "Address"
                                                                                        phoneSearchItem.plAddress = Reader.ReadString

                                                                                    Case "City"
                                                                                        phoneSearchItem.plCity = Reader.ReadString

                                                                                    Case "State"
                                                                                        phoneSearchItem.plState = Reader.ReadString

                                                                                    Case "Zip"
                                                                                        phoneSearchItem.plZip = Reader.ReadString

                                                                                    Case "Phone"
                                                                                        phoneSearchItem.plPhone = Reader.ReadString

                                                                                    Case "MatchLastName"
                                                                                        phoneSearchItem.plMatchLastName = Reader.ReadString

                                                                                    Case "MatchFirstName"
                                                                                        phoneSearchItem.plMatchFirstName = Reader.ReadString

                                                                                    Case "MatchAddress"
                                                                                        phoneSearchItem.plMatchAddress = Reader.ReadString

                                                                                    Case "MatchCity"
                                                                                        phoneSearchItem.plMatchCity = Reader.ReadString

                                                                                    Case "MatchState"
                                                                                        phoneSearchItem.plMatchState = Reader.ReadString

                                                                                    Case "MatchZip"
                                                                                        phoneSearchItem.plMatchZip = Reader.ReadString

                                                                                    Case "MatchPhone"
                                                                                        phoneSearchItem.plMatchPhone = Reader.ReadString

                                                                                    ' In the first lookup of a call, a single listing
                                                                                    ' works like this: its end tag only arms the flag,
                                                                                    ' and the closing PhoneLookup tag below stores that
                                                                                    ' one listing.
                                                                                    Case "PhoneSearch"
                                                                                        If blnGrabOneRecord Then
                                                                                            arrPLPhoneSearch.Add(phoneSearchItem)
                                                                                            phoneSearchItem = Nothing
                                                                                            blnGrabOneRecord = False
                                                                                        Else
                                                                                            blnGrabOneRecord = True
                                                                                        End If

                                                                                    ' This stores the final record, which no further
                                                                                    ' PhoneSearch tag would store.
                                                                                    Case "PhoneLookup"
                                                                                        arrPLPhoneSearch.Add(phoneSearchItem)
                                                                                        phoneSearchItem = Nothing
                                                                                        blnDoneReading = True
                                                                                        Exit Do

                                                                                End Select
                                                                            Loop
                                                                            ' blnDoneReading carries the inner loop's end to
                                                                            ' this loop. Without it, reading would continue past
                                                                            ' the closing PhoneLookup tag.
                                                                            If blnDoneReading Then
                                                                                Exit Do
                                                                            End If

                                                                        ' Closing tag of a lookup with no listings.
                                                                        Case "PhoneLookup"
                                                                            Exit Do

                                                                    End Select
                                                                Loop

                                                                '
                                                                '
                                                                'INFORMATION TO COMPLETE NTR3 SECTION
                                                                '
                                                                '
                                                            Case "Ref1FirstName"
                                                                ' The RefN elements set the current reference slot,
                                                                ' 0 to 4. Later PhoneSearch data is filed under the
                                                                ' last slot set, so the RefN fields must come before
                                                                ' their RefNPhoneLookup.
                                                                iR = 0
                                                                RefFirstName(iR) = Reader.ReadString

                                                            Case "Ref1LastName"
                                                                iR = 0
                                                                RefLastName(iR) = Reader.ReadString

                                                            Case "Ref1Phone"
                                                                iR = 0
                                                                RefPhone(iR) = Reader.ReadString

                                                            Case "Ref2FirstName"
                                                                iR = 1
                                                                RefFirstName(iR) = Reader.ReadString

                                                            Case "Ref2LastName"
                                                                iR = 1
                                                                RefLastName(iR) = Reader.ReadString

                                                            Case "Ref2Phone"
                                                                iR = 1
                                                                RefPhone(iR) = Reader.ReadString

                                                            Case "Ref3FirstName"
                                                                iR = 2
                                                                RefFirstName(iR) = Reader.ReadString

                                                            Case "Ref3LastName"
                                                                iR = 2
                                                                RefLastName(iR) = Reader.ReadString

                                                            Case "Ref3Phone"
                                                                iR = 2
                                                                RefPhone(iR) = Reader.ReadString

                                                            Case "Ref4FirstName"
                                                                iR = 3
                                                                RefFirstName(iR) = Reader.ReadString

                                                            Case "Ref4LastName"
                                                                iR = 3
                                                                RefLastName(iR) = Reader.ReadString

                                                            Case "Ref4Phone"
                                                                iR = 3
                                                                RefPhone(iR) = Reader.ReadString

                                                            Case "Ref5FirstName"
                                                                iR = 4
                                                                RefFirstName(iR) = Reader.ReadString

                                                            Case "Ref5LastName"
                                                                iR = 4
                                                                RefLastName(iR) = Reader.ReadString

                                                            Case "Ref5Phone"
                                                                iR = 4
                                                                RefPhone(iR) = Reader.ReadString

                                                            Case "LandlordFirstName"
                                                                ' These overwrite the landlord fields cleared at the
                                                                ' level start tag. A landlord value that appears
                                                                ' twice in one level keeps the later one.
                                                                LLFirstName = Reader.ReadString

                                                            Case "LandlordLastName"
                                                                LLLastName = Reader.ReadString

                                                            Case "LandlordCity"
                                                                LLCity = Reader.ReadString

                                                            Case "LandlordState"
                                                                LLState = Reader.ReadString

                                                            Case "LandlordZip"
                                                                LLZip = Reader.ReadString

                                                            Case "LandlordPhone"
                                                                LLPhone = Reader.ReadString

                                                                '
                                                                'INFORMATION TO COMPLETE NTR3 SECTION (S)
                                                                '
                                                            Case "Ref1PhoneLookup", "Ref2PhoneLookup", "Ref3PhoneLookup", "Ref4PhoneLookup", "Ref5PhoneLookup"
                                                                ' The start tag of a reference phone lookup resets
                                                                ' the listing index. The first LastName then raises
                                                                ' it to 0.
                                                                iP = -1

                                                            ' Landlord listings go to their own list and do not
                                                            ' use the reference arrays.
                                                            Case "LandlordPhoneLookup"

                                                                '
                                                                ' LANDLORD
                                                                '
                                                                Do While (Reader.Read())
                                                                    ' Each landlord listing is read by the inner loop
                                                                    ' below. This loop itself sees only the PhoneSearch
                                                                    ' start tags, the nodes between listings, and the
                                                                    ' closing LandlordPhoneLookup tag that ends it.
                                                                    Reader.MoveToContent()

                                                                    Select Case Reader.Name

                                                                        Case "PhoneSearch"
                                                                            '
                                                                            'Set up new Phone Lookup Search object
                                                                            '
                                                                            Dim plRefPhoneSearch As New LLPhoneSearch
                                                                            ' Each landlord PhoneSearch start tag creates a
                                                                            ' fresh record. The record is stored at the matching
                                                                            ' end tag.
                                                                            Do While (Reader.Read())
                                                                                Reader.MoveToContent()

                                                                                Select Case Reader.Name

                                                                                    ' Landlord listing fields are stored by name on the
                                                                                    ' current record. No field starts a new record, so
                                                                                    ' within one PhoneSearch the fields may come in any
                                                                                    ' order.
                                                                                    Case "LastName"
                                                                                        plRefPhoneSearch.LastName = Reader.ReadString

                                                                                    Case "FirstName"
                                                                                        plRefPhoneSearch.FirstName = Reader.ReadString

                                                                                    Case "ListingName"
                                                                                        plRefPhoneSearch.ListingName = Reader.ReadString

                                                                                    Case "Address"
                                                                                        plRefPhoneSearch.Address = Reader.ReadString

                                                                                    Case "City"
                                                                                        plRefPhoneSearch.City = Reader.ReadString

                                                                                    Case "State"
                                                                                        plRefPhoneSearch.State = Reader.ReadString

                                                                                    Case "Zip"
                                                                                        plRefPhoneSearch.Zip = Reader.ReadString

                                                                                    Case "Phone"
                                                                                        plRefPhoneSearch.Phone = Reader.ReadString

                                                                                    Case "MatchLastName"
                                                                                        plRefPhoneSearch.MatchLastName = Reader.ReadString

                                                                                    Case "MatchFirstName"
                                                                                        plRefPhoneSearch.MatchFirstName = Reader.ReadString

                                                                                    Case "MatchAddress"
                                                                                        plRefPhoneSearch.MatchAddress = Reader.ReadString

                                                                                    Case "MatchCity"
                                                                                        plRefPhoneSearch.MatchCity = Reader.ReadString

                                                                                    Case "MatchState"
                                                                                        plRefPhoneSearch.MatchState = Reader.ReadString

                                                                                    Case "MatchZip"
                                                                                        plRefPhoneSearch.MatchZip = Reader.ReadString

                                                                                    Case "MatchPhone"
                                                                                        plRefPhoneSearch.MatchPhone = Reader.ReadString

                                                                                    Case "PhoneSearch"
                                                                                        ' The record is added and the local cleared. Exit Do
                                                                                        ' then returns to the landlord loop, which next
                                                                                        ' meets another PhoneSearch start tag or the
                                                                                        ' lookup's closing tag.
                                                                                        arrLLPhoneSearchList.Add(plRefPhoneSearch)
                                                                                        plRefPhoneSearch = Nothing
                                                                                        Exit Do

                                                                                End Select
                                                                            Loop

                                                                        ' Closing tag of the landlord lookup.
                                                                        Case "LandlordPhoneLookup"
                                                                            '
                                                                            'We are done now!!!!
                                                                            '
                                                                            Exit Do

                                                                    End Select
                                                                Loop

                                                            ' Reference listings go into arrays indexed by
                                                            ' reference slot and listing number. All PhoneSearch
                                                            ' elements of one lookup are read in this single
                                                            ' loop.
                                                            Case "PhoneSearch"
                                                                '
                                                                ' REFERENCES			Phone Numbers
                                                                '
                                                                Do While (Reader.Read())
                                                                    ' Here listings are separated only by LastName. Each
                                                                    ' listing's values land under the listing index that
                                                                    ' LastName last raised.
                                                                    Reader.MoveToContent()

                                                                    Select Case Reader.Name

                                                                        Case "LastName"
                                                                            ' LastName starts a new listing, so it must be the
                                                                            ' first field of each PhoneSearch. For example, the
                                                                            ' third listing for Ref2 lands at (1, 2). Fields
                                                                            ' that come before LastName go to the previous
                                                                            ' listing, or to index -1 for the first one.
                                                                            iP = iP + 1
                                                                            psLastName(iR, iP) = Reader.ReadString

                                                                        Case "FirstName"
                                                                            psFirstName(iR, iP) = Reader.ReadString

                                                                        Case "ListingName"
                                                                            psListingName(iR, iP) = Reader.ReadString

                                                                        Case "Address"
                                                                            psAddress(iR, iP) = Reader.ReadString

                                                                        Case "City"
                                                                            psCity(iR, iP) = Reader.ReadString

                                                                        Case "State"
                                                                            psState(iR, iP) = Reader.ReadString

                                                                        Case "Zip"
                                                                            psZip(iR, iP) = Reader.ReadString

                                                                        Case "Phone"
                                                                            psPhone(iR, iP) = Reader.ReadString

                                                                        Case "MatchLastName"
                                                                            psMatchLastName(iR, iP) = Reader.ReadString

                                                                        Case "MatchFirstName"
                                                                            psMatchFirstName(iR, iP) = Reader.ReadString

                                                                        Case "MatchAddress"
                                                                            psMatchAddress(iR, iP) = Reader.ReadString

                                                                        Case "MatchCity"
                                                                            psMatchCity(iR, iP) = Reader.ReadString

                                                                        Case "MatchState"
                                                                            psMatchState(iR, iP) = Reader.ReadString

                                                                        Case "MatchZip"
                                                                            psMatchZip(iR, iP) = Reader.ReadString

                                                                        Case "MatchPhone"
                                                                            psMatchPhone(iR, iP) = Reader.ReadString

                                                                        ' Both the start and the end tag of every listing
                                                                        ' arrive here and are ignored. That is what lets one
                                                                        ' pass of this loop cover all listings of the
                                                                        ' lookup.
                                                                        Case "PhoneSearch"
                                                                            'DO NOTHING

                                                                        Case "Ref1PhoneLookup", "Ref2PhoneLookup", "Ref3PhoneLookup", "Ref4PhoneLookup", "Ref5PhoneLookup"
                                                                            ' Closing tag of the reference lookup. The listing
                                                                            ' index is reset for the next reference, and zcount
                                                                            ' counts the lookups completed. The enclosing loop's
                                                                            ' Read steps past the tag.
                                                                            iP = -1
                                                                            zcount = zcount + 1
                                                                            Exit Do

                                                                    End Select
                                                                Loop
                                                                '
                                                                '
                                                                'END OF INFORMATION TO COMPLETE NTR3 SECTION

                                                            Case accessLevel
                                                                ' A name equal to accessLevel at this point is the
                                                                ' closing tag of the level element.
                                                                Exit Do

                                                        End Select

                                                    Loop
                                                End If

                                                ' Stops at the closing tag of the identity answer,
                                                ' whichever loop level reached it.
                                                If (Reader.Name.Equals("SolneTiaIDResponse")) Then
                                                    Exit Do
                                                End If
                                            Loop

                                        End If

                                        If (Reader.Name.Equals("SolneTiaIDResponse")) Then
                                            Exit Do
                                        End If

                                    Loop

                                End If

                                If (Reader.Name.Equals("SolneTiaIDResponse")) Then
                                    Exit Do
                                End If

                            Loop
                        End If
                        ' Bank/check answer. It is read until its own closing tag.
                        If Reader.Name.Equals("SolneTiaBankResponse") Then
                            ' No Case inside the Select ends this loop. Only the test after the
                            ' Select, on the section's closing tag, stops it, or the end of the
                            ' text.
                            Do While (Reader.Read())
                                Reader.MoveToContent()
                                Select Case Reader.Name
                                    Case "BankRequest"
                                        ' This stores the element name itself, "BankRequest",
                                        ' which marks that a bank section was present.
                                        BankResponse = RTrim(Reader.Name)
                                    ' Every bank value is passed through RTrim, which drops
                                    ' trailing spaces only, so spaces inside or before a value
                                    ' stay.
                                    Case "BankName"
                                        BankName = RTrim(Reader.ReadString())
                                    Case "BankAddress"
                                        BankAddress = RTrim(Reader.ReadString())
                                    Case "BankPhone"
                                        BankPhone = RTrim(Reader.ReadString())
                                    Case "CheckAmount"
                                        CheckAmount = RTrim(Reader.ReadString())
                                    Case "CheckNumber"
                                        CheckNumber = RTrim(Reader.ReadString())
                                    Case "BankRoute"
                                        BankRoute = RTrim(Reader.ReadString())
                                        ' Only the last four characters are masked. For example,
                                        ' "123456789" becomes "12345****". A value shorter than
                                        ' four characters makes the length negative, Left then
                                        ' throws, and the general handler writes the error report.
                                        BankRoute = Left(BankRoute, BankRoute.Length - 4) & "****"
                                    Case "AccountNumber"
                                        AccountNumber = RTrim(Reader.ReadString())
                                        ' The account number is masked like the routing number.
                                        ' For example, "0001234567" has length 10, Left keeps 6
                                        ' characters, and the result is "000123****". A value of
                                        ' exactly four characters becomes just "****".
                                        AccountNumber = Left(AccountNumber, AccountNumber.Length - 4) & "****"
                                    Case "BankRequest"
                                    Case "Packet"
                                        ' The first attribute is taken as the packet type. Only
                                        ' for "MESSAGE" is the second attribute read as the
                                        ' message text.
                                        Reader.MoveToFirstAttribute()
                                        ' A Packet with no attributes makes MoveToFirstAttribute
                                        ' return False and leaves the reader on the element, whose
                                        ' Value is empty. In that case no packet message or code
                                        ' is set.
                                        If Reader.Value = "MESSAGE" Then
                                            ' If there is no second attribute, MoveToNextAttribute
                                            ' returns False and the reader stays on the first one.
                                            ' packetMessage then becomes "MESSAGE" itself, and the
                                            ' code falls to 5.
                                            Reader.MoveToNextAttribute()
                                            packetMessage = Reader.Value
                                            ' InStrRev returns 0 when the phrase is absent. The
                                            ' codes are 1 verified, 2 declined, 3 bad routing
                                            ' number, 4 bad account number, and 5 any other
                                            ' message. The first phrase found in this order wins.
                                            If InStrRev(packetMessage, "Transaction Verified") <> 0 Then
                                                ' For example, "Transaction Declined: Invalid
                                                ' Account Number" holds two phrases. Declined is
                                                ' tested before the account phrase, so the code is
                                                ' 2. Only whether a phrase occurs matters, not where
                                                ' it occurs.
                                                iTranResp = 1
                                            ElseIf InStrRev(packetMessage, "Transaction Declined") <> 0 Then
                                                iTranResp = 2
                                            ElseIf InStrRev(packetMessage, "Invalid Routing Number") <> 0 Then
                                                iTranResp = 3
                                            ElseIf InStrRev(packetMessage, "Invalid Account Number") <> 0 Then
                                                iTranResp = 4
                                            Else
                                                iTranResp = 5
                                            End If
                                        End If
                                    Case Else
                                End Select
                                ' After the Packet Case the reader sits on an attribute, whose
                                ' Name is the attribute's own name, so this test fails there. The
                                ' next Read leaves the attributes and carries on with the node
                                ' after the Packet start tag.
                                If Reader.Name.Equals("SolneTiaBankResponse") Then
                                    Exit Do
                                End If
                            Loop
                        End If

                        ' Options that were requested, one flag per service.
                        If Reader.Name.Equals("RequestSettings") Then
                            ' Settings are read until the RequestSettings closing tag. A setting
                            ' not listed below, and any text node between settings, passes through
                            ' unmatched.
                            Do While Reader.Read
                                Reader.MoveToContent()

                                Select Case Reader.Name
                                    Case "TransactionNumber"
                                        transactionNumber = Reader.ReadString

                                    ' CInt rounds halves to the even number, so "2.5" gives 2 and
                                    ' "3.5" gives 4. Val stops at the first character that cannot
                                    ' continue a number, so "7b" gives 7.
                                    Case "Version"
                                        ' Val returns 0 for text without a leading number, so a
                                        ' missing or non-numeric version gives 0 instead of an
                                        ' exception.
                                        rptVersion = CInt(Val(Reader.ReadString))

                                    ' Both spellings of the landlord element are accepted.
                                    Case "LandlordVerification", "LandlorVerification"
                                        ' The value is compared without regard to case. Only "ON"
                                        ' sets a flag, and nothing here clears a flag, so a flag
                                        ' already True stays True.
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            ' For example, "on" and "On" both become "ON" and set
                                            ' the flag. " on" with a leading space does not match,
                                            ' since the value is not trimmed. "OFF" or an empty
                                            ' element leaves the flag as it was.
                                            landlordVerification = True
                                        End If

                                    Case "EmploymentVerification"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            employerVerification = True
                                        End If

                                    Case "PersonalVerification"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            personalVerification = True
                                        End If

                                    Case "ReferenceVerification"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            referenceVerification = True
                                        End If

                                    Case "SSNVerification"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            SSNVerification = True
                                        End If

                                    Case "ChkVerification"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            chkVerification = True
                                        End If

                                    Case "ChkVisaPOS"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            chkVisaPOS = True
                                        End If

                                    Case "ChkACH"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            chkACH = True
                                        End If

                                    Case "ChkRCK"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            chkRCK = True
                                        End If

                                    Case "ProcessCheck"
                                        If UCase(Reader.ReadString()) = "ON" Then
                                            processCheck = True
                                        End If

                                    ' The closing tag ends the loop. The root loop then checks
                                    ' this same node against the remaining section names, none of
                                    ' which match it.
                                    Case "RequestSettings"
                                        Exit Do

                                End Select

                            Loop

                        End If

                        ' One SkipResponse element gives one record. It is stored at its own
                        ' closing tag.
                        If Reader.Name.Equals("SkipResponse") Then

                            ' Declared inside the If block, so each SkipResponse start tag met by
                            ' the root loop creates a fresh record, and nothing from an earlier
                            ' entry carries over.
                            Dim skipItem As New SkipResponse

                            ' Runs until the SkipResponse closing tag. Fields not listed below
                            ' pass through without being stored.
                            Do While Reader.Read
                                Reader.MoveToContent()
                                Select Case Reader.Name

                                    Case "AccountNumber"
                                        skipItem.AccountNumber = Reader.ReadString

                                    Case "ContactName"
                                        skipItem.ContactName = Reader.ReadString

                                    Case "ContactPhone"
                                        skipItem.ContactPhone = Reader.ReadString

                                    Case "LastName"
                                        skipItem.LastName = Reader.ReadString

                                    Case "FirstName"
                                        skipItem.FirstName = Reader.ReadString

                                    Case "MiddleName"
                                        skipItem.MiddleName = Reader.ReadString

                                    Case "Phone"
                                        skipItem.Phone = Reader.ReadString

                                    Case "AddressOne"
                                        skipItem.AddressOne = Reader.ReadString

                                    ' The element name is matched exactly as spelled, with three
                                    ' s's, and fills the field of the same spelling.
                                    Case "AddresssTwo"
                                        skipItem.AddresssTwo = Reader.ReadString

                                    Case "City"
                                        skipItem.City = Reader.ReadString

                                    Case "State"
                                        skipItem.State = Reader.ReadString

                                    Case "Zip"
                                        skipItem.Zip = Reader.ReadString

                                    ' Select Case compares strings with case, so both spellings
                                    ' are listed.
                                    Case "Opendate", "OpenDate"
                                        skipItem.OpenDate = Reader.ReadString

                                    Case "LastPayment"
                                        skipItem.LastPayment = Reader.ReadString

                                    Case "HighCredit"
                                        skipItem.HighCredit = Reader.ReadString

                                    Case "CurrentBalance"
                                        skipItem.CurrentBalance = Reader.ReadString

                                    Case "PastDueBalance"
                                        skipItem.PastDueBalance = Reader.ReadString

                                    Case "Rating"
                                        skipItem.Rating = Reader.ReadString

                                    Case "FirstNotices"
                                        skipItem.FirstNotices = Reader.ReadString

                                    Case "BadChecks"
                                        skipItem.BadChecks = Reader.ReadString

                                    Case "LoanLength"
                                        skipItem.LoanLength = Reader.ReadString

                                    Case "MonthlyAmount"
                                        skipItem.MonthlyAmount = Reader.ReadString

                                    Case "Notes"
                                        skipItem.Notes = Reader.ReadString

                                    Case "SkipResponse"
                                        'save skip info
                                        arrSkipResponseList.Add(skipItem)
                                        skipItem = Nothing
                                        ' After Exit Do the root loop moves on. A second
                                        ' SkipResponse element later in the answer enters this If
                                        ' again and gets its own record.
                                        Exit Do

                                End Select
                            Loop
                        End If

                        ' Each InqUser element becomes one Inquiry record. The record is stored at
                        ' the InqUser closing tag.
                        If Reader.Name.Equals("Inquiries") Then
                            ' Runs until the Inquiries closing tag. Nodes between InqUser
                            ' elements, including whitespace, are passed over.
                            Do While Reader.Read
                                Reader.MoveToContent()
                                Select Case Reader.Name
                                    ' The InqUser start tag enters the nested loop. Its record is
                                    ' declared inside this Case, so each InqUser gets a new
                                    ' object.
                                    Case "InqUser"
                                        ' Set up new Inquiry object
                                        Dim inquiryItem As New Inquiry
                                        ' Fields inside one InqUser are read until its closing
                                        ' tag. Elements not named below are ignored.
                                        Do While Reader.Read
                                            Reader.MoveToContent()
                                            Select Case Reader.Name

                                                Case "InqDate"
                                                    inquiryItem.CompanyDate = Reader.ReadString

                                                Case "InqName"
                                                    inquiryItem.CompanyName = Reader.ReadString

                                                Case "InqPhone"
                                                    inquiryItem.CompanyPhone = Reader.ReadString

                                                ' InqAddress3 is the only address element read here,
                                                ' and it is stored in CompanyAddress1A.
                                                Case "InqAddress3"
                                                    inquiryItem.CompanyAddress1A = Reader.ReadString

                                                Case "InqCity"
                                                    inquiryItem.CompanyCity = Reader.ReadString

                                                Case "InqState"
                                                    inquiryItem.CompanyState = Reader.ReadString

                                                Case "InqZip"
                                                    inquiryItem.CompanyZip = Reader.ReadString

                                                ' Closing tag of InqUser. The record is stored and
                                                ' the local is set to Nothing before the next
                                                ' InqUser creates a new one.
                                                Case "InqUser"
                                                    arrInquiryList.Add(inquiryItem)
                                                    inquiryItem = Nothing
                                                    Exit Do
                                            End Select

                                        Loop

                                    ' Closing tag of the inquiries section.
                                    Case "Inquiries"
                                        ' After this exit, the root loop tests the Inquiries
                                        ' closing tag against the later section names and then
                                        ' reads on.
                                        Exit Do

                                End Select
                            Loop
                        End If
                    Loop

                End If

            Loop

            ' An employer record with no phone lookup was never stored in the loop, so it is
            ' stored here.
            If Not newPOE Is Nothing Then
                arrPOE.Add(newPOE)
                newPOE = Nothing
            End If

            ' Each build step adds its section to htmlText in the order the report shows them, so
            ' moving a call moves that section in the page.
            startHTML()
            openContainment()
            buildHeading()
            buildSubHeading()
            buildMemo()
            buildDate()
            buildProvidedInfo()
            ' No arguments are passed to these calls; the parse above hands its results over only
            ' through the module-level fields and lists it filled. Every call runs whichever
            ' sections the answer actually held.
            buildSSNr()
            buildPIVr()
            buildPLr()
            buildBAIr()
            buildEPNVr()
            buildLPNVr()
            buildPPRr()
            buildDRIr()
            buildDA1Or()
            buildFootNVersion()
            ' closeContainment comes after the footer and before endHTML, pairing with
            ' openContainment near the start. The same pairing is kept in each error handler.
            closeContainment()
            ' endHTML receives the writer opened before parsing, along with the show flag and the
            ' path.
            endHTML(swHTMLReports, showRpt, htmlFilePath)

        Catch IOex As IOException
            ' The report file opened before parsing is closed first; it stays empty.
            If swHTMLReports IsNot Nothing Then swHTMLReports.Close()
            ' Recreate the report file with an error message
            If pathReport <> "" Then
                ' The error report gets an "error_" prefix so it can be told apart from a normal
                ' report. Because reqFile is ByRef, the caller's file name changes too.
                reqFile = "error_" & reqFile
                ' For example, "req123.xml" becomes "error_req123.xml", InStr now finds the dot at
                ' 13, and the report is "error_req123.html". If the first open failed because the
                ' folder could not be used, this reopen targets the same folder.
                pos = InStr(reqFile, ".")
                htmlFilePath = pathReport & Left(reqFile, pos) & "html"
                ' This writer is opened inside the Catch block. An exception raised here is not
                ' handled by the other Catch clauses of this Try and leaves the method.
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            Else
                reqFile = "error_" & reqFile
                pos = InStr(reqFile, ".")
                htmlFilePath = sendPath & Left(reqFile, pos) & "html"
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            End If

            ' From here on htmlText is only appended to, so whatever these four calls put there
            ' stays ahead of the error message.
            startHTML()
            openContainment()
            buildHeading()
            buildSubHeading()
            ' Only the first four sections are built. The exception message then goes into the
            ' errmsg block, followed by a footer written directly instead of the full report
            ' sections.
            htmlText = RTrim(htmlText) + "<div id=""errmsg"">" + vbCrLf + IOex.Message + vbCrLf + "</div>" + vbCrLf
            ' RTrim removes trailing spaces only. The vbCrLf ending each appended piece is kept,
            ' so each piece starts on a new line of the HTML.
            htmlText = RTrim(htmlText) + "<div id=""footer"">" + vbCrLf
            ' The year comes from the system date when the report is written, not from the answer.
            htmlText = RTrim(htmlText) + "&copy;" + CStr(Year(Today)) + ", <b>Brightline Verify, LLC</b> &mdash; All rights reserved worldwide <br/>" + vbCrLf
            ' The footer shows the running assembly's version and the port in gPort.
            htmlText = RTrim(htmlText) + "XMLPost Version: " + Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString + " <br/>" + vbCrLf
            htmlText = RTrim(htmlText) + "Port: " + CStr(gPort) + vbCrLf
            htmlText = RTrim(htmlText) + "</div>" + vbCrLf
            closeContainment()
            ' endHTML gets the same showRpt value as in the normal path, but with the reopened
            ' writer and the "error_" path.
            endHTML(swHTMLReports, showRpt, htmlFilePath)

        Catch XMLex As XmlException
            ' The report file opened before parsing is closed first; it stays empty.
            If swHTMLReports IsNot Nothing Then swHTMLReports.Close()
            ' Recreate the report file with an error message
            If pathReport <> "" Then
                ' The handlers are checked in order, so this one only receives XML parse errors
                ' and the empty-answer case raised above.
                reqFile = "error_" & reqFile
                ' A name with no dot shows the edge case: "req" becomes "error_req", InStr gives
                ' 0, Left keeps nothing, and the report is named just "html" in the report folder.
                pos = InStr(reqFile, ".")
                htmlFilePath = pathReport & Left(reqFile, pos) & "html"
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            Else
                reqFile = "error_" & reqFile
                pos = InStr(reqFile, ".")
                htmlFilePath = sendPath & Left(reqFile, pos) & "html"
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            End If

            startHTML()
            openContainment()
            buildHeading()
            buildSubHeading()
            htmlText = RTrim(htmlText) + "<div id=""errmsg"">" + vbCrLf + XMLex.Message + vbCrLf + "</div>" + vbCrLf
            htmlText = RTrim(htmlText) + "<div id=""footer"">" + vbCrLf
            htmlText = RTrim(htmlText) + "&copy;" + CStr(Year(Today)) + ", <b>Brightline Verify, LLC</b> &mdash; All rights reserved worldwide <br/>" + vbCrLf
            htmlText = RTrim(htmlText) + "XMLPost Version: " + Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString + " <br/>" + vbCrLf
            htmlText = RTrim(htmlText) + "Port: " + CStr(gPort) + vbCrLf
            htmlText = RTrim(htmlText) + "</div>" + vbCrLf
            closeContainment()
            endHTML(swHTMLReports, showRpt, htmlFilePath)


        Catch Ex2 As Exception
            ' The report file opened before parsing is closed first; it stays empty.
            If swHTMLReports IsNot Nothing Then swHTMLReports.Close()
            ' Recreate the report file with an error message
            If pathReport <> "" Then
                ' Every other exception ends here, for example a negative length in the masking
                ' step or a failed value conversion while reading.
                reqFile = "error_" & reqFile
                ' Besides the cases named above, this handler also receives exceptions thrown by
                ' the build steps or by endHTML in the normal path, because they run inside the
                ' same Try.
                pos = InStr(reqFile, ".")
                htmlFilePath = pathReport & Left(reqFile, pos) & "html"
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            Else
                reqFile = "error_" & reqFile
                pos = InStr(reqFile, ".")
                htmlFilePath = sendPath & Left(reqFile, pos) & "html"
                swHTMLReports = New StreamWriter(RTrim(htmlFilePath))
            End If
            startHTML()
            openContainment()
            buildHeading()
            buildSubHeading()

            ' All three handlers write the same error layout. Only the exception whose Message is
            ' placed in the errmsg block differs.
            htmlText = RTrim(htmlText) + "<div id=""errmsg"">" + vbCrLf + Ex2.Message + vbCrLf + "</div>" + vbCrLf
            htmlText = RTrim(htmlText) + "<div id=""footer"">" + vbCrLf
            htmlText = RTrim(htmlText) + "&copy;" + CStr(Year(Today)) + ", <b>Brightline Verify, LLC</b> &mdash; All rights reserved worldwide <br/>" + vbCrLf
            htmlText = RTrim(htmlText) + "XMLPost Version: " + Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString + " <br/>" + vbCrLf
            htmlText = RTrim(htmlText) + "Port: " + CStr(gPort) + vbCrLf
            htmlText = RTrim(htmlText) + "</div>" + vbCrLf
            closeContainment()
            endHTML(swHTMLReports, showRpt, htmlFilePath)

        End Try
    End Sub

End Module
