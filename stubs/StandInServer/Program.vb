' Stand-in for the web sites the gateway talks to, for use on this machine only: the update site
' (GET /files/N1MM_ClubLogGatewayVer.txt answers the version given on the command line).
'
' Usage: mono StandInServer.exe PORT VERSION

Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Private Version As String

    Sub Main(ByVal args() As String)
        Version = args(1)
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        Listener.Start()
        Console.WriteLine("Stand-in server listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Status As Integer = 404
            Dim Reply As String = "Not found"
            Try
                Select Case Context.Request.Url.AbsolutePath
                    Case "/files/N1MM_ClubLogGatewayVer.txt"
                        Status = 200
                        Reply = Version
                End Select
            Catch ex As Exception
                Status = 500
                Reply = ex.Message
            End Try
            Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.Url.AbsolutePath & " -> " & Status & " " & Reply)
            Dim Bytes() As Byte = Encoding.UTF8.GetBytes(Reply)
            Context.Response.StatusCode = Status
            Context.Response.ContentLength64 = Bytes.Length
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Sub

End Module
