' Stand-in for the web sites the gateway talks to, for use on this machine only:
' - the update site: GET /files/N1MM_ClubLogGatewayVer.txt answers the version given on the
'   command line;
' - ClubLog: POST /realtime.php takes one ADIF record, POST /putlogs.php takes an ADIF file, for
'   the one account given on the command line. What it stores is kept in memory for its run.
'
' Usage: mono StandInServer.exe PORT VERSION EMAIL PASSWORD CALLSIGN

Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Requests are routed by URL path alone, whatever the HTTP method, and any exception becomes a 500
''' reply carrying its message. Both upload paths first check the login fields against the single
''' account from the command line. QSOs are stored under call, date, time and band. A real-time
''' record sent again with the same text answers Duplicate, and one with changed text answers
''' Modified. A file upload whose MD5 matches an earlier file is refused.
''' </summary>
Module Program

    Private Version, Email, Password, Callsign As String
    Private ReadOnly Qsos As New Dictionary(Of String, String)
    Private ReadOnly FileChecksums As New HashSet(Of String)
    Private ReadOnly KeyFields() As String = {"CALL", "QSO_DATE", "TIME_ON", "BAND"}

    Sub Main(ByVal args() As String)
        Version = args(1)
        Email = args(2)
        Password = args(3)
        Callsign = args(4)
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        Listener.Start()
        Console.WriteLine("Stand-in server listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Reply As Tuple(Of Integer, String)
            Try
                Select Case Context.Request.Url.AbsolutePath
                    Case "/files/N1MM_ClubLogGatewayVer.txt"
                        Reply = Tuple.Create(200, Version)
                    Case "/realtime.php"
                        Reply = RealTime(FormFields(Context.Request))
                    Case "/putlogs.php"
                        Reply = PutLogs(MultipartFields(Context.Request))
                    Case Else
                        Reply = Tuple.Create(404, "Not found")
                End Select
            Catch ex As Exception
                Reply = Tuple.Create(500, ex.Message)
            End Try
            Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.Url.AbsolutePath & " -> " & Reply.Item1 & " " & Reply.Item2)
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Reply.Item2)
            Context.Response.StatusCode = Reply.Item1
            Context.Response.ContentLength64 = Bytes.Length
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>Returns Nothing when the login fields match the account, else the reason.</summary>
    Private Function LoginError(ByVal Fields As Dictionary(Of String, String)) As String
        If Not Fields.ContainsKey("email") OrElse Fields("email") <> Email OrElse Not Fields.ContainsKey("password") OrElse Fields("password") <> Password Then Return "Login rejected: wrong email or password"
        If Not Fields.ContainsKey("callsign") OrElse Fields("callsign") <> Callsign Then Return "Login rejected: callsign does not match the account"
        If Not Fields.ContainsKey("api") OrElse Fields("api") = "" Then Return "Login rejected: no API key"
        Return Nothing
    End Function

    Private Function RealTime(ByVal Fields As Dictionary(Of String, String)) As Tuple(Of Integer, String)
        Dim Reason As String = LoginError(Fields)
        If Reason IsNot Nothing Then Return Tuple.Create(403, Reason)
        Dim Records = AdifRecords(If(Fields.ContainsKey("adif"), Fields("adif"), ""))
        If Records.Count <> 1 Then Return Tuple.Create(400, "Expected one ADIF record, got " & Records.Count)
        Dim Record = Records(0)
        For Each Name In KeyFields
            If Not Record.ContainsKey(Name) Then Return Tuple.Create(400, "Record has no " & Name)
        Next
        Dim Key As String = QsoKey(Record)
        Dim Text As String = AdifText(Record)
        If Qsos.ContainsKey(Key) AndAlso Qsos(Key) = Text Then Return Tuple.Create(200, "Duplicate")
        Dim Answer As String = If(Qsos.ContainsKey(Key), "Modified", "OK")
        Qsos(Key) = Text
        Console.WriteLine("Stored QSO: " & Text)
        Return Tuple.Create(200, Answer)
    End Function

    Private Function PutLogs(ByVal Fields As Dictionary(Of String, String)) As Tuple(Of Integer, String)
        Dim Reason As String = LoginError(Fields)
        If Reason IsNot Nothing Then Return Tuple.Create(403, Reason)
        If Not Fields.ContainsKey("file") Then Return Tuple.Create(400, "No file uploaded")
        Dim Checksum As String
        Using Md5 As MD5 = MD5.Create()
            Checksum = BitConverter.ToString(Md5.ComputeHash(Encoding.UTF8.GetBytes(Fields("file"))))
        End Using
        If Not FileChecksums.Add(Checksum) Then Return Tuple.Create(403, "Upload rejected: checksum duplicate, this file has been uploaded before")
        Dim Records = AdifRecords(Fields("file"))
        For Each Record In Records
            Dim Text As String = AdifText(Record)
            Qsos(QsoKey(Record)) = Text
            Console.WriteLine("Stored QSO: " & Text)
        Next
        Return Tuple.Create(200, "Upload accepted: " & Records.Count & " QSO records processed")
    End Function

    ''' <summary>Reads "&lt;NAME:length&gt;value" fields; each record ends at &lt;EOR&gt;.</summary>
    Private Function AdifRecords(ByVal Adif As String) As List(Of Dictionary(Of String, String))
        Dim Records As New List(Of Dictionary(Of String, String))
        Dim Record As New Dictionary(Of String, String)
        Dim TagPattern As New Regex("<(\w+)(?::(\d+))?(?::\w+)?>")
        Dim Tag As Match = TagPattern.Match(Adif)
        Do While Tag.Success
            Dim Name As String = Tag.Groups(1).Value.ToUpperInvariant
            Dim ValueStart As Integer = Tag.Index + Tag.Length
            Dim Length As Integer = If(Tag.Groups(2).Success, Math.Min(CInt(Tag.Groups(2).Value), Adif.Length - ValueStart), 0)
            If Name = "EOR" Then
                Records.Add(Record)
                Record = New Dictionary(Of String, String)
            ElseIf Name <> "EOH" Then
                Record(Name) = Adif.Substring(ValueStart, Length)
            End If
            Tag = TagPattern.Match(Adif, ValueStart + Length)
        Loop
        Return Records
    End Function

    Private Function QsoKey(ByVal Record As Dictionary(Of String, String)) As String
        Return String.Join("|", KeyFields.Select(Function(n) If(Record.ContainsKey(n), Record(n), "")))
    End Function

    Private Function AdifText(ByVal Record As Dictionary(Of String, String)) As String
        Return String.Join(" ", Record.Select(Function(f) "<" & f.Key & ":" & f.Value.Length & ">" & f.Value)) & " <EOR>"
    End Function

    Private Function FormFields(ByVal Request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim Fields As New Dictionary(Of String, String)
        For Each Pair In New StreamReader(Request.InputStream, Encoding.UTF8).ReadToEnd().Split("&"c)
            Dim Parts = Pair.Split({"="c}, 2)
            Fields(WebUtility.UrlDecode(Parts(0))) = If(Parts.Length > 1, WebUtility.UrlDecode(Parts(1)), "")
        Next
        Return Fields
    End Function

    Private Function MultipartFields(ByVal Request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim Fields As New Dictionary(Of String, String)
        Dim Boundary As String = "--" & Request.ContentType.Substring(Request.ContentType.IndexOf("boundary=") + 9)
        Dim Body As String = New StreamReader(Request.InputStream, Encoding.UTF8).ReadToEnd()
        For Each Part In Body.Split({Boundary}, StringSplitOptions.None)
            Dim HeaderEnd As Integer = Part.IndexOf(vbCrLf & vbCrLf)
            Dim Name As Match = Regex.Match(Part, "name=""([^""]*)""")
            If HeaderEnd < 0 OrElse Not Name.Success Then Continue For
            Dim Value As String = Part.Substring(HeaderEnd + 4)
            If Value.EndsWith(vbCrLf) Then Value = Value.Substring(0, Value.Length - 2)
            Fields(Name.Groups(1).Value) = Value
        Next
        Return Fields
    End Function

End Module
