' Entry point that passes hard-coded server, port and report defaults to
' post.ParseCommandLineArgs, rejects a missing or non-.xml input file with a message box, and
' posts the file only when post.precheck returns True.
Namespace XMLPost

Public Class XMLPost

    Public Sub New()
        InitializeComponent()

    End Sub


    <STAThread()> _
    Public Shared Sub Main()
        Dim default_server As String = "postserver.example"
        Dim default_port As Integer = 7001
        Dim show_report As String = "NOSHOW"
        Dim report_path As String = ""
        Dim InputFile As String = ""
        Dim InputPath As String = ""
        post.ParseCommandLineArgs(default_server, default_port, InputPath, InputFile, show_report, report_path)

        ' VB Or does not short-circuit, so all three checks run even when InputFile is empty; the
        ' extension test is case-sensitive, so "data.XML" is rejected.
        If InputFile = "" Or Not My.Computer.FileSystem.FileExists(InputPath & InputFile) Or Not System.IO.Path.GetExtension(InputPath & InputFile) = ".xml" Then
            If InputFile = "" Then InputFile = "Not Provided"
            MessageBox.Show("Input file not defined or incorrect file type, program will exit." & vbCrLf & "File: " & InputPath & InputFile, "Attention!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        Dim ip_addr As String = ""
        Dim error_code As Integer = 0
        ' When precheck returns False, Main ends without showing anything here.
        If post.precheck(InputPath, InputFile, default_port, report_path, ip_addr, error_code) Then
            ' if things pass pre_check, posts the file to the server
            post.HandleRequest(default_server, default_port, InputPath, InputFile, show_report, report_path)
        End If

    End Sub


End Class

End Namespace
