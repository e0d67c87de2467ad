' Stand-in for the verification service that XMLPost posts its requests to; it is not that service.
' It listens on 127.0.0.1 at the port given on its command line and answers each request with a
' SolneTiaResponses document composed from the request and from records.xml beside it.
Module VerificationService
    Private records As XElement
    Private transactionNumber As Integer

    Sub Main(ByVal args As String())
        records = XElement.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "records.xml"))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Verification stand-in listening on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ' Reads until the request parses, then sends the answer without whitespace between elements,
    ' which the client reads until the connection closes; the client's trailing CRLF is read before
    ' closing.
    Private Sub Serve(ByVal client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Dim received As New IO.MemoryStream, buffer(8191) As Byte, request As XElement = Nothing
        Do While request Is Nothing
            Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
            If count = 0 Then Return
            received.Write(buffer, 0, count)
            Try
                request = XElement.Parse(Text.Encoding.UTF8.GetString(received.ToArray()))
            Catch ex As Xml.XmlException
            End Try
        Loop
        Send(stream, Answer(request).ToString(SaveOptions.DisableFormatting))
        client.Client.Shutdown(SocketShutdown.Send)
        Do While stream.Read(buffer, 0, buffer.Length) > 0
        Loop
    End Sub

    Private Sub Send(ByVal stream As NetworkStream, ByVal message As String)
        Dim data As Byte() = Text.Encoding.UTF8.GetBytes(message)
        stream.Write(data, 0, data.Length)
    End Sub

    Private Function Digits(ByVal value As String) As String
        Return New String(value.Where(AddressOf Char.IsDigit).ToArray())
    End Function

    Private Function YesNo(ByVal a As String, ByVal b As String) As String
        Return If(String.Equals(Trim(a), Trim(b), StringComparison.OrdinalIgnoreCase), "YES", "NO")
    End Function

    Private Function Answer(ByVal rq As XElement) As XElement
        Dim f = Function(name As String) If(CStr(rq.Element(name)), "")
        Dim asked = Function(name As String) f(name).ToLower() = "y"
        transactionNumber += 1
        Dim ssn As String = f("SSN")
        Dim maskedSSN As String = If(ssn.Length > 4, ssn.Substring(0, ssn.Length - 4) & "****", ssn)
        Dim services = {"LandlordVerification", "PersonalVerification", "ReferenceVerification", "SSNVerification", "ChkVerification", "ProcessCheck"}
        Return _
        <SolneTiaResponses>
            <RequestData>
                <FirstName><%= f("FirstName") %></FirstName>
                <LastName><%= f("LastName") %></LastName>
                <SSN><%= maskedSSN %></SSN>
                <DOB><%= f("DOB") %></DOB>
                <RequestID><%= f("RequestID") %></RequestID>
                <Employer1><%= f("Employer") %></Employer1>
                <HomePhone1><%= f("HomePhone") %></HomePhone1>
                <AddHouseNumber1><%= f("HouseNumber") %></AddHouseNumber1>
                <AddHouseName1><%= f("Street") %></AddHouseName1>
                <AddHouseCity1><%= f("City") %></AddHouseCity1>
                <AddHouseState1><%= f("State") %></AddHouseState1>
                <AddHouseZip1><%= f("Zip") %></AddHouseZip1>
            </RequestData>
            <RequestSettings>
                <TransactionNumber><%= transactionNumber %></TransactionNumber>
                <Version>1</Version>
                <%= From s In services Where asked(s) Select <<%= s %>>ON</> %>
                <%= If(asked("EmployerVerification"), <EmploymentVerification>ON</EmploymentVerification>, Nothing) %>
            </RequestSettings>
            <SolneTiaIDResponse>
                <RefId>REF<%= transactionNumber %></RefId>
                <AccessLevel>1</AccessLevel>
                <Level1>
                    <%= If(asked("SSNVerification") Or asked("PersonalVerification"), SSNLookup(rq, f), Nothing) %>
                    <%= Lookup("PhoneLookup", f("HomePhone")) %>
                    <%= If(asked("EmployerVerification"), Employer(f), Nothing) %>
                    <%= If(asked("ReferenceVerification"), References(f), Nothing) %>
                    <%= If(asked("LandlordVerification"), Landlord(f), Nothing) %>
                </Level1>
            </SolneTiaIDResponse>
            <%= If(asked("ChkVerification") Or asked("ProcessCheck"), Bank(f), Nothing) %>
            <%= From s In records.<Skip> Where s.@SSN = Digits(ssn) Select
                <SkipResponse><%= From a In s.Attributes() Where a.Name <> "SSN" Select <<%= a.Name %>><%= a.Value %></> %></SkipResponse> %>
            <Inquiries>
                <%= From i In records.<Inquiry> Where i.@SSN = Digits(ssn) Select
                    <InqUser>
                        <InqDate><%= i.@Date %></InqDate>
                        <InqName><%= i.@Name %></InqName>
                        <InqPhone><%= i.@Phone %></InqPhone>
                        <InqAddress3><%= i.@Address %></InqAddress3>
                        <InqCity><%= i.@City %></InqCity>
                        <InqState><%= i.@State %></InqState>
                        <InqZip><%= i.@Zip %></InqZip>
                    </InqUser> %>
            </Inquiries>
        </SolneTiaResponses>
    End Function

    ' One SSNSearch for each person on record under the SSN; the Match flags compare the request
    ' with the person and the newest of the person's addresses.
    Private Function SSNLookup(ByVal rq As XElement, ByVal f As Func(Of String, String)) As XElement
        Dim people = records.<Person>.Where(Function(p) p.@SSN = Digits(f("SSN"))).ToList()
        If people.Count = 0 Then Return Nothing
        Return <SSNLookup>
                   <%= From p In people Let adds = p.<Address>.Take(3).ToList(),
                           newest = adds.OrderByDescending(Function(a) CDate(a.@Date)).FirstOrDefault() Select
                       <SSNSearch>
                           <FirstName><%= p.@FirstName %></FirstName>
                           <MiddleName><%= p.@MiddleName %></MiddleName>
                           <LastName><%= p.@LastName %></LastName>
                           <Gender><%= p.@Gender %></Gender>
                           <Phone><%= p.@Phone %></Phone>
                           <DOB><%= p.@DOB %></DOB>
                           <DeceasedFlag><%= p.@Deceased %></DeceasedFlag>
                           <%= adds.SelectMany(Function(a, n) {
                               <<%= "Addr" & (n + 1) & "CreateDate" %>><%= a.@Date %></>,
                               <<%= "Addr" & (n + 1) %>><%= a.@Street %></>,
                               <<%= "City" & (n + 1) %>><%= a.@City %></>,
                               <<%= "State" & (n + 1) %>><%= a.@State %></>,
                               <<%= "Zip" & (n + 1) %>><%= a.@Zip %></>}) %>
                           <MatchLastName><%= YesNo(p.@LastName, f("LastName")) %></MatchLastName>
                           <MatchFirstName><%= YesNo(p.@FirstName, f("FirstName")) %></MatchFirstName>
                           <MatchAddr1><%= YesNo(newest?.@Street, f("HouseNumber") & " " & f("Street")) %></MatchAddr1>
                           <MatchCity1><%= YesNo(newest?.@City, f("City")) %></MatchCity1>
                           <MatchState1><%= YesNo(newest?.@State, f("State")) %></MatchState1>
                           <MatchZip1><%= YesNo(newest?.@Zip, f("Zip")) %></MatchZip1>
                           <MatchPhone><%= YesNo(p.@Phone, Digits(f("HomePhone"))) %></MatchPhone>
                       </SSNSearch> %>
               </SSNLookup>
    End Function

    ' The listings on record under a phone number; an empty element, start and end tag, when there
    ' are none.
    Private Function Lookup(ByVal name As String, ByVal phone As String) As XElement
        Dim listings = records.<Listing>.Where(Function(l) phone <> "" AndAlso l.@Phone = Digits(phone)).ToList()
        If listings.Count = 0 Then Return New XElement(name, "")
        Return <<%= name %>>
                   <%= From l In listings Select
                       <PhoneSearch>
                           <LastName><%= l.@LastName %></LastName>
                           <FirstName><%= l.@FirstName %></FirstName>
                           <ListingName><%= l.@ListingName %></ListingName>
                           <Address><%= l.@Address %></Address>
                           <City><%= l.@City %></City>
                           <State><%= l.@State %></State>
                           <Zip><%= l.@Zip %></Zip>
                           <Phone><%= l.@Phone %></Phone>
                       </PhoneSearch> %>
               </>
    End Function

    Private Function Employer(ByVal f As Func(Of String, String)) As Object
        Return {<EmployerCompany><%= f("Employer") %></EmployerCompany>,
                <EmployerAddress><%= f("EmployerAddress") %></EmployerAddress>,
                <EmployerCity><%= f("EmployerCity") %></EmployerCity>,
                <EmployerState><%= f("EmployerState") %></EmployerState>,
                <EmployerZip><%= f("EmployerZip") %></EmployerZip>,
                <EmployerPhone><%= f("EmployerPhone") %></EmployerPhone>,
                Lookup("EmployerPhoneLookup", f("EmployerPhone"))}
    End Function

    Private Function References(ByVal f As Func(Of String, String)) As Object
        Return From n In Enumerable.Range(1, 5) Where f("Ref" & n & "Phone") <> "" Select
               {<<%= "Ref" & n & "FirstName" %>><%= f("Ref" & n & "FirstName") %></>,
                <<%= "Ref" & n & "LastName" %>><%= f("Ref" & n & "LastName") %></>,
                <<%= "Ref" & n & "Phone" %>><%= f("Ref" & n & "Phone") %></>,
                Lookup("Ref" & n & "PhoneLookup", f("Ref" & n & "Phone"))}
    End Function

    Private Function Landlord(ByVal f As Func(Of String, String)) As Object
        Return {<LandlordFirstName><%= f("LandlordFirstName") %></LandlordFirstName>,
                <LandlordLastName><%= f("LandlordLastName") %></LandlordLastName>,
                <LandlordCity><%= f("LandlordCity") %></LandlordCity>,
                <LandlordState><%= f("LandlordState") %></LandlordState>,
                <LandlordZip><%= f("LandlordZip") %></LandlordZip>,
                <LandlordPhone><%= f("LandlordPhone") %></LandlordPhone>,
                Lookup("LandlordPhoneLookup", f("LandlordPhone"))}
    End Function

    ' The bank on record for the route decides the outcome: unknown route, a bank that does not
    ' take part, an account it does not hold, an amount over the balance, or verified.
    Private Function Bank(ByVal f As Func(Of String, String)) As XElement
        Dim b As XElement = records.<Bank>.FirstOrDefault(Function(x) x.@Route = f("BankRoute"))
        Dim account As XElement = b?.<Account>.FirstOrDefault(Function(a) a.@Number = f("BankAccountNumber"))
        Dim outcome As String
        If b Is Nothing Then
            outcome = "Invalid Routing Number"
        ElseIf b.@Participating = "no" Then
            outcome = "Institution Not Participating"
        ElseIf account Is Nothing Then
            outcome = "Invalid Account Number"
        ElseIf Val(f("BankCheckAmount")) > Val(account.@Balance) Then
            outcome = "Transaction Declined"
        Else
            outcome = "Transaction Verified"
        End If
        Return <SolneTiaBankResponse>
                   <BankRequest>
                       <BankName><%= b?.@Name %></BankName>
                       <BankAddress><%= b?.@Address %></BankAddress>
                       <BankPhone><%= b?.@Phone %></BankPhone>
                       <CheckAmount><%= f("BankCheckAmount") %></CheckAmount>
                       <CheckNumber><%= f("BankCheckNumber") %></CheckNumber>
                       <BankRoute><%= f("BankRoute") %></BankRoute>
                       <AccountNumber><%= f("BankAccountNumber") %></AccountNumber>
                   </BankRequest>
                   <Packet Type="MESSAGE" Message=<%= outcome %>/>
               </SolneTiaBankResponse>
    End Function
End Module
