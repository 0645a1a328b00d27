Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the main form in the test's thread, where the program keeps its files: beside the
''' executable, which is the test host here.
''' </summary>
Friend Module TestSupport

    Public ReadOnly AppDir As String = New FileInfo(Application.ExecutablePath).DirectoryName
    Public ReadOnly IniFile As String = Path.Combine(AppDir, "N1MM_ClubLog_Gateway.ini")

    Public ReadOnly SamplesDir As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(TestSupport).Assembly.CodeBase).LocalPath), "samples")

    Public Function AppFile(ByVal Name As String) As String
        Return Path.Combine(AppDir, Name)
    End Function

    ''' <summary>
    ''' Deletes the program's files; with IniLines, writes an ini holding just those settings.
    ''' </summary>
    Public Sub ResetFiles(ParamArray IniLines() As String)
        For Each FileName In Directory.GetFiles(AppDir, "Bundle*.ADI")
            File.Delete(FileName)
        Next
        For Each Name In {"N1MM_ClubLog_Gateway.ini", "ErrorLog.txt", "DebugLog.txt", "NotUploadedQsosLog.adi"}
            File.Delete(AppFile(Name))
        Next
        If IniLines.Length > 0 Then File.WriteAllText(IniFile, "[Settings]" & vbCrLf & String.Join(vbCrLf, IniLines) & vbCrLf)
    End Sub

    Public Function IniText() As String
        Return File.ReadAllText(IniFile)
    End Function

    ''' <summary>
    ''' The settings that point the program at Peer and log in as the test account; each of Replacements
    ''' replaces the setting of the same name.
    ''' </summary>
    Public Function ClubLogSettings(ByVal Peer As HttpPeer, ParamArray Replacements() As String) As String()
        Dim Lines As New List(Of String) From {"UpdateURL=" & Peer.Url & "/files", "ClubLogURL=" & Peer.Url, "ClubLogEmailAddress=me@example.org", "ClubLogCallsign=W1AW", "ClubLogPassword=secret", "ShowResults=False"}
        For Each Line In Replacements
            Lines.RemoveAll(Function(l) l.Split("="c)(0) = Line.Split("="c)(0))
            Lines.Add(Line)
        Next
        Return Lines.ToArray
    End Function

    ''' <summary>Answers the update check with version 1.0.0 and ClubLog with Status and Text.</summary>
    Public Function ClubLogReply(ByVal Status As Integer, ByVal Text As String) As Func(Of String, String, Tuple(Of Integer, String))
        Return Function(RequestPath, Body) If(RequestPath.EndsWith(".txt"), Tuple.Create(200, "1.0.0"), Tuple.Create(Status, Text))
    End Function

    Public Function Sample(ByVal Name As String) As String
        Return File.ReadAllText(Path.Combine(SamplesDir, Name & ".xml"))
    End Function

    ''' <summary>Sends Text as one UDP datagram, as N1MM Logger broadcasts a contact.</summary>
    Public Sub Broadcast(ByVal Text As String, Optional ByVal Port As Integer = 12060)
        Using Client As New UdpClient
            Dim Bytes = Encoding.ASCII.GetBytes(Text)
            Client.Send(Bytes, Bytes.Length, "127.0.0.1", Port)
        End Using
    End Sub

    Public Function ShowForm() As N1MMClubLogGateway.frmMain
        Dim Form As New N1MMClubLogGateway.frmMain
        Form.Show()
        Pump(300)
        Return Form
    End Function

    ''' <summary>Shows the main form, runs Body with it and closes it.</summary>
    Public Sub WithForm(ByVal Body As Action(Of N1MMClubLogGateway.frmMain))
        Dim Form = ShowForm()
        Try
            Body(Form)
        Finally
            Form.Close()
        End Try
    End Sub

    Public Sub Pump(ByVal Milliseconds As Integer)
        PumpUntil(Function() False, Milliseconds)
    End Sub

    Public Function PumpUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Milliseconds As Integer = 5000) As Boolean
        Dim Watch = Stopwatch.StartNew
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Thread.Sleep(10)
        Loop While Watch.ElapsedMilliseconds < Milliseconds
        Return False
    End Function

    ''' <summary>Calls a protected On... event raiser, as the window does on a click or a key.</summary>
    Public Sub Raise(ByVal Target As Object, ByVal MethodName As String, ByVal Args As EventArgs)
        Dim Method = Target.GetType().GetMethod(MethodName, BindingFlags.NonPublic Or BindingFlags.Instance)
        Method.Invoke(Target, {Args})
    End Sub

    Public Function FreePort() As Integer
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function

End Module

''' <summary>
''' Answers each modal dialog (message box or form) that opens while it lives, from a Windows Forms
''' timer that ticks inside the dialog's own loop, and keeps the text each one showed.
''' </summary>
Friend Class DialogCloser
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult
    Private WithEvents Ticker As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New(Optional ByVal Answer As DialogResult = DialogResult.OK)
        Me.Answer = Answer
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not Dialog.Modal Then Continue For
            Dim Field = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim Text As String = If(Field Is Nothing, "", CStr(Field.GetValue(Dialog)))
            For Each Child As Control In Dialog.Controls
                Text &= " " & Child.Text
            Next
            Texts.Add(Text)
            Dialog.DialogResult = Answer
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub

End Class

''' <summary>
''' A local web server on 127.0.0.1 that records each request and answers it with Reply(path, body),
''' which returns the status code and the reply text.
''' </summary>
Friend Class HttpPeer
    Implements IDisposable

    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly Requests As New List(Of String)
    ''' <summary>The requests other than the update check.</summary>
    Public ReadOnly Property Posts As List(Of String)
        Get
            SyncLock Requests
                Return Requests.Where(Function(r) Not r.StartsWith("/files/")).ToList
            End SyncLock
        End Get
    End Property
    Public Reply As Func(Of String, String, Tuple(Of Integer, String))
    Private ReadOnly Listener As New HttpListener

    Public Sub New(ByVal Reply As Func(Of String, String, Tuple(Of Integer, String)))
        Me.Reply = Reply
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Dim Worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        Worker.Start()
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & Port
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                Dim Context = Listener.GetContext()
                Dim Body As String = New StreamReader(Context.Request.InputStream, Encoding.UTF8).ReadToEnd()
                SyncLock Requests
                    Requests.Add(Context.Request.Url.AbsolutePath & " " & Body)
                End SyncLock
                Dim Answer = Reply(Context.Request.Url.AbsolutePath, Body)
                Dim Bytes = Encoding.UTF8.GetBytes(Answer.Item2)
                Context.Response.StatusCode = Answer.Item1
                Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
                Context.Response.Close()
            Loop
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

End Class
