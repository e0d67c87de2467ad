Imports System
Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Net.Sockets
Imports System.Collections.CollectionBase
Partial Module post
    Dim TryCount As Integer
    Dim PortCount As Integer
    Public Sub HandleRequest(ByRef destURL As String, ByRef port As Integer, ByRef sendPath As String, ByRef sendFile As String, ByRef showRpt As String, ByRef pathReport As String)
        Dim tc As New TcpClient
        Dim readEx As New StreamReader(RTrim(sendPath & sendFile))
        Dim sendData As String
        sendData = readEx.ReadToEnd
        Dim output As Byte() = Encoding.UTF8.GetBytes(sendData)
        Dim Response As String
        Dim str As NetworkStream
        Dim sw As Object
        'Output for the response
        If pathReport <> "" Then
            ' Paths are joined directly, so pathReport and sendPath must end with a separator.
            sw = New StreamWriter(RTrim(pathReport & "resp_" & sendFile))
        Else
            sw = New StreamWriter(RTrim(sendPath & "resp_" & sendFile))
        End If
        Try
            'Handle general server request.
            Dim Totalbytes As Integer, RecBuff As Byte()
            gPort = port
            tc.Connect(destURL, port)
            tc.ReceiveTimeout = 30000 '30 Seconds
            tc.SendTimeout = 1
            tc.NoDelay = True
            tc.SendBufferSize = output.Length 'Determines how much data to send out for every socket write call.
            ' VB array bounds are upper indexes, so this holds ReceiveBufferSize + 1 bytes.
            RecBuff = New [Byte](tc.ReceiveBufferSize) {}
            str = tc.GetStream()
            str.Write(output, 0, output.Length)
            str.Read(RecBuff, 0, 0)
            str.Write(System.Text.Encoding.ASCII.GetBytes(vbCrLf), 0, 2)
            str.ReadTimeout = 45000 '45 Seconds
            ' The first chunk read here is kept in front of the rest of the reply, so the reader
            ' decodes the whole reply, even a character split between the two reads.
            Totalbytes = str.Read(RecBuff, 0, RecBuff.Length)
            Dim StrmData As New MemoryStream
            StrmData.Write(RecBuff, 0, Totalbytes)
            str.CopyTo(StrmData)
            StrmData.Position = 0
            Dim reader As New StreamReader(StrmData)
            Response = reader.ReadToEnd()
            ' An empty reply counts as a socket failure so the next port is tried; TryCount is
            ' module-level, so after six empty replies across calls an empty reply is written
            ' as-is.
            If (Len(Response) = 0 Or Response = "") And TryCount <= 5 Then
                TryCount += 1
                Throw New SocketException
            End If
            Dim n As Integer = InStrRev(Response, ">", , CompareMethod.Text)
            ' Cuts everything after the last ">", e.g. "<a/>" plus CRLF keeps 4 of 6 characters; a
            ' reply with no ">" becomes empty.
            Response = Left(Response, n)
            sw.Write(Response)
            str.Close()
            str.Dispose()
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
            ConvertToHTML(sendPath, sendFile, Response, showRpt, pathReport)
        Catch exA As AccessViolationException
            WriteErrorLog(exA.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
        Catch exB As InvalidOperationException
            WriteErrorLog(exB.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
        Catch exC As UriFormatException
            WriteErrorLog(exC.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
        Catch exD As TimeoutException
            WriteErrorLog(exD.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
            Response = ""
            ConvertToHTML(sendPath, sendFile, Response, showRpt, pathReport)
        Catch exE As SocketException
            WriteErrorLog(exE.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
            Response = ""
            ' Socket and IO failures retry recursively on the next port, up to the limit in
            ' portHandle; other failures go to the report with an empty reply or are only logged.
            portHandle(destURL, port, sendPath, sendFile, showRpt, pathReport)
        Catch exF As IO.IOException
            WriteErrorLog(exF.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
            Response = ""
            portHandle(destURL, port, sendPath, sendFile, showRpt, pathReport)
        Catch ex As Exception
            WriteErrorLog(ex.Message, destURL, sendPath, sendFile, port, pathReport)
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
            Response = ""
            ConvertToHTML(sendPath, sendFile, Response, showRpt, pathReport)
        Finally
            tc.Close()
            readEx.Dispose()
            readEx.Close()
            sw.Dispose()
            sw.Close()
        End Try
    End Sub

    Private Sub portHandle(ByRef destURL As String, ByRef port As Integer, ByRef sendPath As String, ByRef sendFile As String, ByRef showRpt As String, ByRef pathReport As String)
        ' The post is tried again at most 24 times, once for each port of 7015..7038; after that
        ' the error log of the last port tried is the outcome.
        PortCount += 1
        If PortCount > 24 Then Exit Sub
        ' port is ByRef, so the caller's value moves to the port actually tried.
        port += 1
        ' Keeps retries within 7015..7038: 7038 steps to 7039 and wraps to 7015, and any port at
        ' or below 7014 also becomes 7015.
        If port >= 7039 Or port <= 7014 Then
            port = 7015
        End If
        HandleRequest(destURL, port, sendPath, sendFile, showRpt, pathReport)
    End Sub
End Module
