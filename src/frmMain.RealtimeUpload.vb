' Builds ADIF records field by field and posts them to Club Log's realtime endpoint, keeping a
' running count of accepted records and logging errors to a file. AppendField adds to the shared
' LogRecord string, and CLR sends it as a URL-encoded form POST, then reads the reply and clears
' LogRecord once the reply has been checked. A failed upload shows an error status, reveals
' mnuError, calls NonUploadedQsosLog and writes an entry through ErrorLog. ErrorLog enables Timer1
' after each write, and clicking the form disables it again and calls ProgramErrorFlash(False).
' The checkbox handlers and the reset button store their values through SaveSettings and keep the
' matching fields in step.
Imports System.IO
Imports System.Runtime
Imports System.Threading
Imports System.Text
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Net.Mail


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path that CheckforInIfile writes the default settings to, so it must be set before that
    ''' method is called.
    ''' </summary>
    Private IniFilename As String
    Private ErrorLogFilename As String
    ''' <summary>
    ''' ADIF text built by AppendField and sent by CLR; CLR empties it only after a reply has been
    ''' read and checked, not when an exception is thrown.
    ''' </summary>
    Private LogRecord As String
    Private UploadMethod As String
    ''' <summary>
    ''' Follows the Club Log checkbox state and is set only by chkEnableClublogAuto_Click here.
    ''' </summary>
    Private AutoUploadClublogEnabled As Boolean
    ''' <summary>
    ''' Follows the website checkbox state and is set only by chkEnableWebsiteAuto_Click here.
    ''' </summary>
    Private AutoUploadWebsiteEnabled As Boolean
    Private ShowResults As Boolean
    ''' <summary>
    ''' Count of records the server accepted, shown in txtTotalQSOUploaded and saved as
    ''' TotalRecordsUploaded after every change.
    ''' </summary>
    Private TotalQsos As Integer
    ''' <summary>
    ''' Closed in FormClosing when it has been set.
    ''' </summary>
    Public receivingUdpClient As UdpClient
    Private Uploading As Boolean

    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkEnableWebsiteAuto As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdUploadtoWebsite As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseforUploadADIF2 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label


    Public Sub AppendField(ByVal FieldName As String, ByVal theData As String)

        ' Writes one ADIF field as <NAME:length>data followed by a space, where the length is the
        ' character count of the data; AppendField("CALL", "AB1") adds "<CALL:3>AB1 ".
        LogRecord &= "<" & FieldName & ":" & Format(Len(theData), "") & ">" & theData & " "

        ' With debugging on, the whole record so far is logged after each field, not only the new
        ' one.
        If SafeNativeMethods.DebugEnabled Then SaveSettings("AppendField Log Record  -> ", LogRecord, True)

    End Sub

    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click

        Try

            ' Resets the counter on screen and in the stored settings so the two stay equal.
            TotalQsos = 0
            txtTotalQSOUploaded.Text = TotalQsos
            SaveSettings("TotalRecordsUploaded", TotalQsos, False)

        Catch ex As Exception
            ErrorLog("Error - cmdReset_Click", Err.Description)
        End Try
    End Sub

    Private Sub chkEnableClublogAuto_Click(sender As Object, e As EventArgs) Handles chkEnableClublogAuto.Click

        Try

            ' Only Unchecked turns the setting off; Checked and Indeterminate both store True.
            If chkEnableClublogAuto.CheckState = CheckState.Unchecked Then
                SaveSettings("AutoUploadClublogEnabled", "False", False)
                AutoUploadClublogEnabled = False
            Else
                SaveSettings("AutoUploadClublogEnabled", "True", False)
                AutoUploadClublogEnabled = True
            End If
        Catch ex As Exception
            ErrorLog("Error - chkEnableClublogAuto_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Private Sub chkEnableWebsiteAuto_Click(sender As Object, e As EventArgs) Handles chkEnableWebsiteAuto.Click
        Try
            ' Same rule as the Club Log checkbox: any state other than Unchecked is stored as
            ' True.
            If chkEnableWebsiteAuto.CheckState = CheckState.Unchecked Then
                SaveSettings("AutoUploadWebsiteEnabled", "False", False)
                AutoUploadWebsiteEnabled = False
            Else
                SaveSettings("AutoUploadWebsiteEnabled", "True", False)
                AutoUploadWebsiteEnabled = True
            End If
        Catch ex As Exception
            ErrorLog("Error - chkEnableWebsiteAuto_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Public Sub CheckforInIfile()

        Dim mydata As String

        Try

            ' Default settings, one key per line; the last line, UDPPort, has no trailing line
            ' break.
            mydata = "[Settings]" & vbCrLf
            mydata &= "ClubLogEmailAddress=Not Set" & vbCrLf
            mydata &= "ClubLogCallsign=Not Set" & vbCrLf
            mydata &= "ClubLogPassword=Not Set" & vbCrLf
            mydata &= "TotalRecordsUploaded=0" & vbCrLf
            mydata &= "AutoUploadClublogEnabled=True" & vbCrLf
            mydata &= "AutoUploadWebsiteEnabled=True" & vbCrLf
            mydata &= "WebsiteUploadScriptPath=" & vbCrLf
            mydata &= "WebsiteUploadScriptFieldName=" & vbCrLf
            mydata &= "WebsitePortNumber=80" & vbCrLf
            mydata &= "WebsiteUploadPasswordProtected=False" & vbCrLf
            mydata &= "WebsiteUploadPassword=" & vbCrLf
            mydata &= "UploadMethod=Single" & vbCrLf
            mydata &= "CurrentBundledQsos=0" & vbCrLf
            mydata &= "BundledQsosUploaded=0" & vbCrLf
            mydata &= "IPAddress=127.0.0.1" & vbCrLf
            mydata &= "CurrentBundledQsosFilename=" & vbCrLf
            mydata &= "ShowResults=True" & vbCrLf
            mydata &= "UDPPort=12060"


            ' Dir$ returns an empty string when nothing matches, so the defaults are written only
            ' when the file is missing and never replace existing settings.
            If Dir$(IniFilename) = "" Then   ' if file doesn't exist
                Using outfile As New StreamWriter(IniFilename)
                    outfile.Write(mydata)
                End Using
            End If


        Catch ex As Exception
            ErrorLog("Error - CheckforINIfile", Err.Description & "   " & Err.Erl)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Masks the password in text meant for logs by matching the URL-encoded password between
    ''' "&amp;password=" and the next "&amp;". In PostString the callsign field always follows it,
    ''' so that "&amp;" is there; with an empty password the text is returned unchanged.
    ''' </summary>
    Private Function HidePassword(ByVal Text As String) As String
        Dim EncodedPassword As String = System.Net.WebUtility.UrlEncode(txtClubLogPassword.Text)
        If Len(EncodedPassword) = 0 Then Return Text
        Return Replace(Text, "&password=" & EncodedPassword & "&", "&password=*****&")
    End Function

    Public Sub CLR()
        Dim XMLresponse As String = ""
        Dim PostString As String = ""
        Dim ErrorMessage As String = ""
        Try

            ' Sends the POST body at once instead of waiting for a 100-Continue reply, and forces
            ' TLS 1.2 for the HTTPS connection.
            System.Net.ServicePointManager.Expect100Continue = False
            System.Net.ServicePointManager.SecurityProtocol =
                System.Net.SecurityProtocolType.Tls12

            Panel1.Text = "Uploading Data to ClubLog"

            If SafeNativeMethods.DebugEnabled Then SaveSettings("LogRecord ADIF Sent to ClubLog  -> ", LogRecord, True)

            ' The base address comes from the ClubLogURL setting and falls back to the public Club
            ' Log site.
            Dim URL As String = GetSettings("ClubLogURL", "https://clublog.org") & "/realtime.php"

            Dim d = CType(WebRequest.Create(URL), HttpWebRequest)

            d.Method = "POST"
            d.ContentType = "application/x-www-form-urlencoded"
            ' Each field is URL-encoded, so "+", "&" and "%" in a value reach the server as typed.
            PostString = "email=" & System.Net.WebUtility.UrlEncode(txtClubLogEmailAddress.Text) & "&password=" & System.Net.WebUtility.UrlEncode(txtClubLogPassword.Text) & "&callsign=" & System.Net.WebUtility.UrlEncode(txtClubLogCallsign.Text) & "&api=" & ClubLogAPIKey & "&adif=" & System.Net.WebUtility.UrlEncode(LogRecord)

            If SafeNativeMethods.DebugEnabled Then SaveSettings("Post String Sent to ClubLog  -> ", HidePassword(PostString), True)

            ' ContentLength is a character count, which equals the byte count because the
            ' URL-encoded text is ASCII and the writer uses ASCII encoding.
            d.ContentLength = PostString.Length
            Dim requestWriter2 As New StreamWriter(d.GetRequestStream, System.Text.Encoding.ASCII)

            requestWriter2.Write(PostString)

            If SafeNativeMethods.DebugEnabled Then SaveSettings("Streamwrite wrote  -> ", HidePassword(PostString), True)

            ' Closing the writer finishes the request body and must come before GetResponse.
            requestWriter2.Close()

            If SafeNativeMethods.DebugEnabled Then SaveSettings("Streamwrite Closed  -> ", "", True)

            Dim respose2 As HttpWebResponse
            respose2 = CType(d.GetResponse(), HttpWebResponse)

            If SafeNativeMethods.DebugEnabled Then SaveSettings("response set  -> ", "", True)

            Dim receiveStream2 As Stream = respose2.GetResponseStream()

            If SafeNativeMethods.DebugEnabled Then SaveSettings("recievestream set  -> ", "", True)

            Dim readStream2 As New StreamReader(receiveStream2, System.Text.Encoding.UTF8)

            If SafeNativeMethods.DebugEnabled Then SaveSettings("ReadStream set  -> ", "", True)

            ' The Finally closes the response and reader even when reading the body throws.
            Try
                XMLresponse = readStream2.ReadToEnd()
            Finally
                respose2.Close()
                readStream2.Close()
            End Try

            If SafeNativeMethods.DebugEnabled Then SaveSettings("ClubLog RT Upload Returned  -> ", XMLresponse, True)

            ' Here for return quick check
            If InStr(XMLresponse, "OK") > 0 Then
                ' The reply is checked for substrings, so any reply containing "OK", "Modified" or
                ' "Duplicate" counts as one uploaded record and adds one to TotalQsos.
                Panel1.Text = "Uploading Data Complete."
                TotalQsos = TotalQsos + 1
                txtTotalQSOUploaded.Text = TotalQsos
                SaveSettings("TotalRecordsUploaded", TotalQsos, False)
            ElseIf InStr(XMLresponse, "Modified") > 0 Then
                Panel1.Text = "Uploading Data Complete."
                TotalQsos = TotalQsos + 1
                txtTotalQSOUploaded.Text = TotalQsos
                SaveSettings("TotalRecordsUploaded", TotalQsos, False)
            ElseIf InStr(XMLresponse, "Duplicate") > 0 Then
                ' A duplicate is counted the same as a fresh upload, so the total counts records
                ' the server already holds as well as new ones.
                Panel1.Text = "Uploading Data Complete."
                TotalQsos = TotalQsos + 1
                txtTotalQSOUploaded.Text = TotalQsos
                SaveSettings("TotalRecordsUploaded", TotalQsos, False)
            Else
                ' Any other reply is treated as a rejection: the record is passed to
                ' NonUploadedQsosLog and logged with the masked post string.
                Panel1.Text = "Uploading Data Returned Error's"
                mnuError.Visible = True
                NonUploadedQsosLog()
                ErrorLog("Club Log Error Message Returned", XMLresponse & vbCrLf & "Sent Data= " & HidePassword(PostString) & vbCrLf & LogRecord)
            End If

            ' Clears the record after a checked reply so that the next AppendField starts a new
            ' record.
            LogRecord = ""

        Catch ex As Exception
            ' On an exception the status, menu and logging follow the rejection path, but
            ' LogRecord is kept.
            ErrorMessage = Err.Description & "   " & Err.Erl
            SaveSettings("CLR Error -> ", ErrorMessage, True)
            Panel1.Text = "Uploading Data Returned Error's"

            mnuError.Visible = True
            NonUploadedQsosLog()
            ErrorLog("Club Log Error Message Returned", XMLresponse & vbCrLf & ErrorMessage & vbCrLf & "Sent Data= " & HidePassword(PostString) & vbCrLf & LogRecord)
            Exit Sub
        End Try

    End Sub

    Private Sub cmdBrowseforUploadADIF_Click(sender As Object, e As EventArgs) Handles cmdBrowseforUploadADIF.Click

        Try


            With OpenFileDialog1
                .Title = "Select ADIF file to Process Path"
                ' The dialog starts in the application folder.
                .InitialDirectory = AppPath
                .Filter = "ADIF (*.adi) | *.adi|All files (*.*)|*.*"
                .FileName = ""
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' An OK result with an empty file name leaves the path box as it is.
                    If Len(.FileName) = 0 Then Exit Sub

                    txtUploadADIFPathClubLog.Text = .FileName

                End If
            End With


        Catch ex As Exception
            ErrorLog("Error - cmbBrowseforUploadADIF_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Private Sub cmdProcessandUpload_Click(sender As Object, e As EventArgs) Handles cmdProcessandUpload.Click
        Try

            ' The upload runs only when a file path has been entered.
            If (Len(txtUploadADIFPathClubLog.Text) > 0) Then UploadToClubLog()

        Catch ex As Exception
            ErrorLog("Error - cmbProcessandUpload_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Public Sub ErrorLog(ByVal Title As String, ByVal Setting As String)

        Dim fs As System.IO.FileStream = Nothing
        Dim LogEntry As String

        Try

            ' Each entry is a dashed separator, the time and title, then the text between Error
            ' Report markers.
            LogEntry = "----------" & vbCrLf & Now() & " - " & Title & vbCrLf & " =Error Report= " & vbCrLf & Setting & vbCrLf & " =Error Report End= " & vbCrLf

            ' When the file is missing it is created and closed first, then opened again to append
            ' the entry.
            If Not System.IO.File.Exists(ErrorLogFilename) Then
                Try
                    fs = System.IO.File.Create(ErrorLogFilename)
                    fs.Close()

                    Dim sw As StreamWriter = File.AppendText(ErrorLogFilename)

                    sw.WriteLine(LogEntry)
                    sw.Close()
                Catch ex As Exception
                    MsgBox("Error Creating Log File. " & ex.ToString)
                End Try
            Else
                Dim sw As StreamWriter = File.AppendText(ErrorLogFilename)
                sw.WriteLine(LogEntry)
                sw.Close()
            End If
            ' Timer1 is enabled after every log entry; clicking the form disables it.
            Timer1.Enabled = True

        Catch ex As Exception
            ' The log itself cannot be written, so the error is shown instead of logged.
            MsgBox("Error Writing to Log File. " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text between the first StartTag and the next EndTag after it. Extract("a
    ''' &lt;b&gt; c", "&lt;", "&gt;") splits into "a " and "b&gt; c", takes "b&gt; c", then splits
    ''' on "&gt;" and returns "b". Split always returns an array, so when StartTag is absent v(1)
    ''' throws, and the catch logs the error and returns "".
    ''' </summary>
    Public Function Extract(ByVal TextIN As String, Optional ByVal StartTag As String = " ", Optional ByVal EndTag As String = " ") As String

        Dim v As Object

        Try

            Extract = ""
            v = Split(TextIN, StartTag)

            If IsArray(v) Then
                Extract = v(1)
                v = Split(Extract, EndTag)

                If IsArray(v) Then
                    Extract = v(0)
                Else
                    Extract = ""
                End If
            End If
        Catch ex As Exception
            ErrorLog("Error - Extract", Err.Description & "   " & Err.Erl)
            Return ""
        End Try


    End Function


    Private Sub frmMain_Click(sender As Object, e As EventArgs) Handles Me.Click
        Try

            ' Stops Timer1 and clears the error flash, which acknowledges errors that ErrorLog
            ' signalled.
            Timer1.Enabled = False
            ProgramErrorFlash(False)

        Catch ex As Exception
            ErrorLog("Error - frmMain_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Sets the shared Done flag before closing the UDP client.
        SafeNativeMethods.Done = True
        If receivingUdpClient IsNot Nothing Then receivingUdpClient.Close()

    End Sub

End Class
