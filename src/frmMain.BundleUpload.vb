' Receives UDP datagrams on a background thread, turns contact-replace XML into a log record, and
' sends that record to a single upload, a bundle file or a non-upload log, uploading full bundles
' to Club Log through a multipart POST. Button_start opens the UdpClient and starts
' ReceiveMessages, which takes one datagram and hands it to the UI thread through Invoke.
' ProcessIncomingMessage dispatches by message type and then starts a fresh receive thread through
' NewInitialize, so each thread handles a single datagram. LogRecord is shared between the parser
' and the upload paths. QsosBundled, BundlesUploaded and CurrentBundledQsosFilename track the open
' bundle and are written to settings as they change, and UploadToClubLog returns True only for a
' 200 reply, the one case in which BundleQsos resets and renames the bundle.
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Data
Imports System.Text.RegularExpressions


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sent as the "api" form field on every Club Log upload, and masked in the debug log.
    ''' </summary>
    Const ClubLogAPIKey = "YOUR_CLUBLOG_API_KEY"
    ''' <summary>
    ''' Number of records written into the current bundle file. It is reset to 0 only after a
    ''' successful upload and is saved as "CurrentBundledQsos".
    ''' </summary>
    Private QsosBundled As Integer
    ''' <summary>
    ''' Count of bundles uploaded successfully. BundleQsos builds the next bundle's file name from
    ''' this value plus one.
    ''' </summary>
    Private BundlesUploaded As Integer
    ''' <summary>
    ''' Threshold set only by the batch menu handler (25, 50 or 100). It stays 0 until a batch size
    ''' is chosen, and choosing Single leaves it unchanged.
    ''' </summary>
    Private BundleUploadSize As Integer
    ''' <summary>
    ''' Path of the bundle being filled. An empty value makes BundleQsos generate a new name.
    ''' </summary>
    Private CurrentBundledQsosFilename As String
    ''' <summary>
    ''' Reused for every parsed message and cleared before each read, so rows from the previous
    ''' message don't remain.
    ''' </summary>
    Private N1MMData As New DataSet
    ''' <summary>
    ''' Shared by all instances. It only feeds the start and receive text shown in txtResult,
    ''' because the UdpClient is created from the port alone.
    ''' </summary>
    Private Shared HostIP As IPAddress = IPAddress.Any
    ''' <summary>
    ''' Folder in which BundleQsos creates the bundle files.
    ''' </summary>
    Public AppPath As String

    ''' <summary>
    ''' Filled with the sender's address by UdpClient.Receive, and set to Nothing when receiving is
    ''' stopped.
    ''' </summary>
    Public RemoteIpEndPoint As IPEndPoint

    ''' <summary>
    ''' Replaced each time a new receive thread starts. Only the latest thread is referenced.
    ''' </summary>
    Public ThreadReceive As Thread

    ''' <summary>
    ''' Parses one contact-replace XML message with an inferred schema, takes only the first
    ''' contactreplace row, and builds LogRecord field by field before routing it by upload setting.
    ''' </summary>
    Private Sub ProcessReplaceXMLString(ByVal XMLString As String)
        Dim fqrg As String
        Dim fband As String
        Dim txFreq As String = ""
        Dim frcvfreq As String
        Dim qtime As String
        Dim qdate As String
        Try
            N1MMData.Clear()
            Panel1.Text = ""
            ' LogRecord is cleared so that fields from the previous QSO are not carried into this
            ' one.
            LogRecord = ""

            Dim strrdr As New StringReader(XMLString)
            N1MMData.ReadXml(strrdr, XmlReadMode.InferSchema)
            ' Any other message type leaves the DataSet empty and writes no record.
            If N1MMData.Tables.Contains("contactreplace") = False Then
                N1MMData.Clear()
                Exit Sub
            End If
            ' The elapsed time is logged only on the Single upload path, before the early exit.
            Dim lCount As New Stopwatch
            lCount.Start()
            Dim row As DataRow = N1MMData.Tables("contactreplace").Rows(0)
            AppendField("CALL", N1MMField(row, "call"))

            AppendField("RST_RCVD", N1MMField(row, "rcv"))
            AppendField("RST_SENT", N1MMField(row, "snt"))

            ' The band string decides how both frequencies are converted. For example, band "14"
            ' uses FixFrequencyN1MM and ConvertN1MMBand. Band "10" with a txfreq starting "10"
            ' takes the second branch. Band "10" with a txfreq starting "28" takes the last
            ' branch, which keeps "10" as the band.
            N1MMBand = N1MMField(row, "band")
            txFreq = N1MMField(row, "txfreq")
            If N1MMBand = "1.8" Or N1MMBand = "3.5" Or N1MMBand = "7" Or N1MMBand = "14" Or N1MMBand = "18" Or _
                N1MMBand = "21" Or N1MMBand = "24" Or N1MMBand = "28" Or N1MMBand = "50" Or N1MMBand = "144" Or _
                N1MMBand = "222" Or N1MMBand = "420" Then
                fqrg = FixFrequencyN1MM(N1MMField(row, "txfreq"))
                fband = ConvertN1MMBand(N1MMBand)
                frcvfreq = FixFrequencyN1MM(N1MMField(row, "rxfreq"))
            ElseIf N1MMBand = "10" And Strings.Left(txFreq, 2) = "10" Then
                'Assume this is New N1MM Version 10-12 means 10 Meters
                fqrg = FixFrequencyN1MM(N1MMField(row, "txfreq"))
                fband = ConvertN1MMBand(N1MMBand)
                frcvfreq = FixFrequencyN1MM(N1MMField(row, "rxfreq"))

            Else
                'Assume this is Older N1MM
                fqrg = FixFrequency(N1MMField(row, "txfreq"))
                fband = N1MMBand
                frcvfreq = FixFrequency(N1MMField(row, "rxfreq"))
            End If
            AppendField("FREQ", fqrg)
            AppendField("BAND", fband)
            AppendField("OPERATOR", N1MMField(row, "operator"))
            AppendField("MODE", N1MMField(row, "mode"))
            ' The timestamp is split on its first space. The date part loses its hyphens and the
            ' time part loses its colons, so "yyyy-MM-dd HH:mm:ss" becomes "yyyyMMdd" and
            ' "HHmmss". A timestamp with no space makes ndate(1) throw, and the Catch below logs
            ' the error, so no record is routed.
            Dim tstamp As String = N1MMField(row, "timestamp")
            Dim ndate() As String = Split(tstamp, " ")
            qdate = Replace(ndate(0), "-", "")
            qtime = Replace(ndate(1), ":", "")
            AppendField("QSO_DATE", qdate)
            AppendField("TIME_ON", qtime)
            AppendField("STX", N1MMField(row, "sntnr"))
            AppendField("SRX", N1MMField(row, "rcvnr"))
            AppendField("SRX_STRING", N1MMField(row, "exchange1"))
            AppendField("PFX", N1MMField(row, "wpxprefix"))
            ' Transmit power is always written as "-1", whatever the message contains.
            AppendField("TX_PWR", "-1")
            AppendField("FREQ_RX", frcvfreq)

            ' CountBundledQsos counts records by matching "<CALL" up to "<EOR>", and CALL is the
            ' first field appended above.
            LogRecord = LogRecord & "<EOR>"
            If DebugEnabled Then SaveSettings("Log Record  -> ", LogRecord, True)

            ' With auto-upload on, Single hands the record to CLR and Batch modes append it to the
            ' bundle. With auto-upload off, the record goes to NonUploadedQsosLog.
            If AutoUploadClublogEnabled Then
                If UploadMethod = "Single" Then
                    CLR()
                    If DebugEnabled Then SaveSettings("Time to Log QSO  -> ", lCount.ElapsedMilliseconds, True)
                    ' The return skips the reset of LogRecord below, so the record stays in
                    ' LogRecord until the next message clears it.
                    Exit Sub
                Else
                    BundleQsos()
                End If
            Else
                NonUploadedQsosLog()
            End If

            LogRecord = ""
        Catch ex As Exception
            ' The Err object holds the caught exception, so its description is written both to
            ' settings and to the error log.
            SaveSettings("ProcessXMLString Error -> ", Err.Description & "   " & Err.Erl, True)
            ErrorLog("Error - ProcessXMLString", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    ' Return empty string as a default for missing fields. We can change this to a constant if need be
    Public Function N1MMField(ByRef dr As DataRow, ByVal field As String) As String
        ' InferSchema only creates columns for elements present in the XML, so an absent element
        ' returns "" here instead of throwing. A column holding DBNull also gives "" through
        ' ToString.
        If dr.Table.Columns.Contains(field) Then
            Return dr.Item(field).ToString
        Else
            Return ""
        End If
    End Function

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Calls ProgramErrorFlash(True) on every timer tick.
        ProgramErrorFlash(True)

    End Sub


    Private Sub txtClubLogCallsign_TextChanged(sender As Object, e As EventArgs) Handles txtClubLogCallsign.TextChanged

        ' These settings are saved on every keystroke, so the stored value always matches the text
        ' box.
        SaveSettings("ClubLogCallsign", txtClubLogCallsign.Text, False)

    End Sub

    Private Sub txtClubLogEmailAddress_TextChanged(sender As Object, e As EventArgs) Handles txtClubLogEmailAddress.TextChanged

        SaveSettings("ClubLogEmailAddress", txtClubLogEmailAddress.Text, False)

    End Sub

    Private Sub txtClubLogPassword_TextChanged(sender As Object, e As EventArgs) Handles txtClubLogPassword.TextChanged

        SaveSettings("ClubLogPassword", txtClubLogPassword.Text, False)

    End Sub

    Private Sub txtIPAddress_TextChanged(sender As Object, e As EventArgs) Handles txtIPAddress.TextChanged

        SaveSettings("IPAddress", txtIPAddress.Text, False)

    End Sub

    Private Sub txtPort_LostFocus(sender As Object, e As EventArgs) Handles txtPort.LostFocus

        ' Validation is skipped while My.Forms.m_About is not Nothing.
        If My.Forms.m_About IsNot Nothing Then Exit Sub

        If Not isPort(txtPort.Text) Then
            MsgBox("Invalid port specified!", MsgBoxStyle.Exclamation, "Failure")
            ' An invalid port restores the saved "UDPPort" setting, which defaults to "12060".
            txtPort.Text = GetSettings("UDPPort", "12060")
        Else
            ' Only the stored setting changes here. The UDPPort variable itself is set when Start
            ' is pressed.
            If txtPort.Text <> UDPPort Then SaveSettings("UDPPort", txtPort.Text, False)
        End If

    End Sub

    ''' <summary>
    ''' Posts the ADIF file named in txtUploadADIFPathClubLog to putlogs.php with the account
    ''' fields, then reads the reply text from Common.ResponseStr. Its first three characters are
    ''' the status code. The function returns True only for "200", and any exception or other code
    ''' returns the default False.
    ''' </summary>
    Public Function UploadToClubLog() As Boolean
        Dim Response As Integer
        Dim lWebUrl As String = GetSettings("ClubLogURL", "https://clublog.org") & "/putlogs.php"
        Dim lResponseCode As String
        Dim lOKreponseReceived As Boolean = False

        Try

            UploadProgressBar.Visible = True
            UploadProgressbartext.Visible = True

            Panel1.Text = "File Uploading to ClubLog!"

            ' Lets the progress bar and status text paint before the blocking upload starts.
            Call Application.DoEvents()

            If DebugEnabled Then SaveSettings("Uploading file to ClubLog", "", True)
            If DebugEnabled Then SaveSettings("ClubLog email", txtClubLogEmailAddress.Text, True)
            ' The password and API key are written to the debug log as asterisks, never as their
            ' values.
            If DebugEnabled Then SaveSettings("ClubLog password", "********", True)
            If DebugEnabled Then SaveSettings("ClubLog callsign", txtClubLogCallsign.Text, True)
            If DebugEnabled Then SaveSettings("ClubLog api", "********", True)
            If DebugEnabled Then SaveSettings("ClubLog file", txtUploadADIFPathClubLog.Text, True)

            ' Both settings apply to the whole process. Turning off Expect100Continue makes the
            ' body go out without waiting for an interim 100 reply.
            ServicePointManager.Expect100Continue = False
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim m As New norvanco.http.MultipartForm(lWebUrl)

            m.setField("email", txtClubLogEmailAddress.Text)
            m.setField("password", txtClubLogPassword.Text)
            m.setField("callsign", txtClubLogCallsign.Text)
            m.setField("api", ClubLogAPIKey)

            m.sendFile("file", txtUploadADIFPathClubLog.Text)

            Dim response_text As String = Common.ResponseStr
            Debug.Print(response_text)

            ' A reply such as "403 ..." gives lResponseCode "403". An empty reply gives "", which
            ' falls to the final error branch.
            lResponseCode = Strings.Left(response_text, 3)
            If Strings.Left(lResponseCode, 1) = "2" Then        'Succesful upload status codes start with two
                lOKreponseReceived = True
            End If

            If DebugEnabled Then SaveSettings("ClubLog Upload Status Code", lResponseCode, True)
            If DebugEnabled Then SaveSettings("ClubLog response from Upload", response_text, True)

            UploadProgressBar.Visible = False
            UploadProgressbartext.Visible = False

            If lOKreponseReceived Then
                ' A 2xx code other than 200, such as "201", shows the error message, logs it, and
                ' returns False.
                If lResponseCode <> 200 Then
                    MsgBox("An Error has occured in uploading your file to the Club Log Server." & vbCrLf & "Please wait for a few minutes and try the upload again." & vbCrLf & "The error information has been saved to the ErrorLog.txt file.")
                    Panel1.Text = "Uploading Data Returned Error's"
                    ErrorLog("Club Log Error Message Returned", Str(lResponseCode) & vbCrLf & response_text)
                    mnuError.Visible = True
                    Exit Function
                Else
                    If ShowResults Then
                        MsgBox("The Club Log Servers returned the following message:" & vbCrLf & vbCrLf & response_text & vbCrLf & vbCrLf & "Please Note:" & vbCrLf & "You will receive an email from Club Log" & vbCrLf & "with the status of your upload if you have that option turned on at Club Log.")
                    End If
                    If DebugEnabled Then SaveSettings("Club Log Return Message", response_text, True)
                    Panel1.Text = "Uploading Data Complete"
                End If
            Else
                ' A 403 reply whose text contains "checksum duplicate" is treated as a duplicate
                ' file name and hides mnuError. Any other 403 reply is logged and shows mnuError.
                If lResponseCode = "403" Then
                    If InStr(response_text, "checksum duplicate") > 0 Then
                        Panel1.Text = "Duplicate Filename Detected!"
                        MsgBox("The Club Log returned that a file with this filename has already been uploaded." & vbCrLf & "Clublog no longer allows the same filename be uploaded to their servers. " & vbCrLf & "The upload has not taken place. Rename the file and try the upload again. " & vbCrLf)
                        If DebugEnabled Then SaveSettings("Duplicate Filename Upload Message", response_text, True)
                        Panel1.Text = ""
                        mnuError.Visible = False
                    Else
                        MsgBox("The Club Log Servers returned the following message:" & vbCrLf & vbCrLf & response_text & vbCrLf & vbCrLf & "The error information has been saved to the ErrorLog.txt file.")
                        ErrorLog("Club Log Upload Error403", lResponseCode & vbCrLf & response_text)
                        Panel1.Text = "Uploading Data Returned Error's"
                        mnuError.Visible = True
                    End If
                    Exit Function
                Else
                    ' Every code that does not start with "2" and is not "403" ends here. This
                    ' branch logs the reply but leaves mnuError as it is.
                    MsgBox("The Club Log Servers returned the following message:" & vbCrLf & vbCrLf & response_text & vbCrLf & vbCrLf & "Please wait for a few minutes and try the upload again." & vbCrLf & " If the problem continues try going to the Club Log website" & vbCrLf & "and try uploading it there.." & vbCrLf & "The error information has been saved to the ErrorLog.txt file.")
                    ErrorLog("Club Log Upload Error2", lResponseCode & vbCrLf & response_text)
                    Panel1.Text = "Uploading Data Returned Error's"
                    Exit Function
                End If

            End If
            ' Only a 200 reply gets here. Every failure above returns False.
            UploadToClubLog = True

            ' In batch modes the file is neither deleted nor prompted for, because BundleQsos
            ' renames it after this returns True.
            If UploadMethod <> "Single" Then
                txtUploadADIFPathClubLog.Text = ""
                Panel1.Text = ""
                Exit Function
            End If

            Response = MsgBox("Would you like to delete " & vbCrLf & txtUploadADIFPathClubLog.Text & " ?", MsgBoxStyle.YesNo)
            If Response = vbYes Then
                ' Kill deletes the uploaded file from disk.
                Kill(txtUploadADIFPathClubLog.Text)
            End If
            txtUploadADIFPathClubLog.Text = ""
            Panel1.Text = ""
        Catch
            ' Any exception hides the progress UI and writes to the error log without a message
            ' box, and the function returns False.
            UploadProgressBar.Visible = False
            UploadProgressbartext.Visible = False
            ErrorLog("Error- Main.UploadToClubLog", Err.Description & "     " & Err.Erl)
        End Try

    End Function

    Private Sub Button_start_Click(sender As Object, e As EventArgs) Handles Button_start.Click

        Try
            ' The button text holds the running state: "Start" means idle and "STOP" means
            ' listening.
            If Button_start.Text = "Start" Then
                UDPPort = txtPort.Text
                ' With "Any", HostIP keeps whatever value it already holds, IPAddress.Any until an
                ' address is parsed.
                If txtIPAddress.Text <> "Any" Then
                    Try
                        HostIP = IPAddress.Parse(txtIPAddress.Text)
                    Catch ex As Exception
                        ' After a parse failure, start-up continues with the previous HostIP.
                        MsgBox("error")
                    End Try
                End If
                Panel1.Text = "Waiting ..."
                Button_start.Text = "STOP"
                Button_start.BackColor = Color.Red

                txtResult.AppendText("Start : " & Now() & ":" & Now().Millisecond & " - IP:" & HostIP.ToString() & vbCrLf)

                ' The client binds the port on all local addresses.
                receivingUdpClient = New UdpClient(UDPPort)

                ' This thread handles one datagram only. The next receive thread is started by
                ' NewInitialize.
                ThreadReceive = New Thread(New ThreadStart(AddressOf ReceiveMessages))
                ThreadReceive.Start()

            Else
                Button_start.Text = "Start"
                Button_start.BackColor = Color.Lime
                Panel1.Text = "Stopped ..."

                ' Closing the client makes a pending Receive on the worker thread throw, and
                ' ReceiveMessages catches that silently, so the thread ends.
                receivingUdpClient.Close()
                RemoteIpEndPoint = Nothing

                txtResult.AppendText(vbCrLf & "End : " & Now() & ":" & Now().Millisecond & vbCrLf)
            End If
        Catch
            ErrorLog("Error - Button_start_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on a worker thread and blocks in Receive until one datagram arrives. It decodes the
    ''' bytes as ASCII, so non-ASCII bytes become "?". It then runs the display and UDPDataArrival
    ''' synchronously on the UI thread through Invoke. Any exception, including the one raised when
    ''' the client is closed, ends the thread without a message.
    ''' </summary>
    Public Sub ReceiveMessages()

        Dim LocalHostEndPoint As IPEndPoint

        Try
            ' This endpoint is built from the configured HostIP and port, so the "From" text shows
            ' that local address, not the sender held in RemoteIpEndPoint.
            LocalHostEndPoint = New IPEndPoint(HostIP, UDPPort)
            Dim receiveBytes As [Byte]() = receivingUdpClient.Receive(RemoteIpEndPoint)
            Dim returnData As String = Encoding.ASCII.GetString(receiveBytes, 0, receiveBytes.Length)

            Me.Invoke(Sub()
                          ' The box is cleared first, so only the latest datagram is shown.
                          txtResult.Text = ""
                          txtResult.AppendText(Now() & ":" & Now().Millisecond & " - From " & LocalHostEndPoint.ToString() & vbCrLf & returnData)

                          UDPDataArrival(returnData)
                          Application.DoEvents()
                      End Sub)
        Catch
        End Try

    End Sub

    Public Sub ProcessIncomingMessage(ByVal Message As String)

        Debug.Print("Message= " & Message)
        If DebugEnabled Then SaveSettings("UDP Message from N1MM", Message, True)

        ' The cases are tested in order and the first match wins, so a message containing both
        ' "contactinfo" and "contactreplace" goes to ProcessXMLString. A "contactdelete" message
        ' matches a case with no statements and reaches neither parser.
        Select Case True

            Case InStr(Message, "contactinfo") > 0
                ProcessXMLString(Message)
            Case InStr(Message, "contactreplace") > 0
                ProcessReplaceXMLString(Message)
            Case InStr(Message, "contactdelete") > 0
        End Select
        ' Runs for every message, whatever its type, so a new receive thread starts after each
        ' one.
        NewInitialize()

    End Sub


    Sub NewInitialize()
        Console.WriteLine("Thread *Thread Receive* reinitialized")

        ' If the UdpClient has been closed, the new thread's Receive throws and the thread ends
        ' silently.
        ThreadReceive = New Thread(New ThreadStart(AddressOf ReceiveMessages))
        ThreadReceive.Start()

    End Sub

    ''' <summary>
    ''' Maps the clicked item's Tag to a batch size. For example, Tag 50 gives "Batch50" and
    ''' BundleUploadSize 50, so a bundle is uploaded once 50 records are appended. A sender that is
    ''' not a ToolStripMenuItem leaves the value 0, which matches no branch and only re-saves the
    ''' current UploadMethod.
    ''' </summary>
    Private Sub mnuBatchUpload_Click(sender As Object, e As EventArgs) Handles mnuBatchUpload25.Click, mnuBatchUpload50.Click, mnuBatchUpload100.Click
        Dim menuTag As String = ""
        Dim menu As ToolStripMenuItem
        Dim menuTagValue As Integer



        If TypeOf sender Is ToolStripMenuItem Then
            menu = CType(sender, ToolStripMenuItem)
            menuTagValue = CInt(menu.Tag)
        End If

        Select Case menuTagValue
            Case 25
                menuTag = "Batch25"
            Case 50
                menuTag = "Batch50"
            Case 100
                menuTag = "Batch100"
        End Select

        If menuTag = "Batch25" Then
            ' Exactly one upload-method item is checked at a time. Bundle counters are shown and
            ' the single-upload total and reset are hidden.
            mnuSingleUploadMethod.Checked = False
            mnuBatchUpload25.Checked = True
            mnuBatchUpload50.Checked = False
            mnuBatchUpload100.Checked = False
            UploadMethod = "Batch25"
            Label8.Visible = True
            Label9.Visible = True
            txtQsosBundled.Visible = True
            txtBundlesUploaded.Visible = True
            Label2.Visible = False
            txtTotalQSOUploaded.Visible = False
            cmdReset.Visible = False
            Label11.Visible = False
            Label10.Visible = True
            Label10.Text = "Upload Type: Bundles of 25 qso's"
            GroupBox2.Visible = False
            GroupBox3.Visible = True
            GroupBox3.Top = 273
            GroupBox3.Left = 10
            BundleUploadSize = 25
        End If
        If menuTag = "Batch50" Then
            mnuSingleUploadMethod.Checked = False
            mnuBatchUpload25.Checked = False
            mnuBatchUpload50.Checked = True
            mnuBatchUpload100.Checked = False
            UploadMethod = "Batch50"
            Label8.Visible = True
            Label9.Visible = True
            txtQsosBundled.Visible = True
            txtBundlesUploaded.Visible = True
            Label2.Visible = False
            Label11.Visible = False
            txtTotalQSOUploaded.Visible = False
            cmdReset.Visible = False
            Label10.Visible = True
            Label10.Text = "Upload Type: Bundles of 50 qso's"
            GroupBox2.Visible = False
            GroupBox3.Visible = True
            GroupBox3.Top = 273
            GroupBox3.Left = 10
            BundleUploadSize = 50
        End If
        If menuTag = "Batch100" Then
            mnuSingleUploadMethod.Checked = False
            mnuBatchUpload25.Checked = False
            mnuBatchUpload50.Checked = False
            mnuBatchUpload100.Checked = True
            UploadMethod = "Batch100"
            Label8.Visible = True
            Label9.Visible = True
            txtQsosBundled.Visible = True
            txtBundlesUploaded.Visible = True
            Label2.Visible = False
            txtTotalQSOUploaded.Visible = False
            cmdReset.Visible = False
            Label11.Visible = False
            Label10.Visible = True
            Label10.Text = "Upload Type: Bundles of 100 qso's"
            GroupBox2.Visible = False
            GroupBox3.Visible = True
            GroupBox3.Top = 273
            GroupBox3.Left = 10
            BundleUploadSize = 100
        End If
        ' The chosen method is stored so it persists beyond this session.
        SaveSettings("UploadMethod", UploadMethod, False)
    End Sub

    ''' <summary>
    ''' Switches to single upload: it shows the upload total and reset button and hides the bundle
    ''' counters. BundleUploadSize keeps its last batch value.
    ''' </summary>
    Private Sub mnuSingleUploadMethod_Click(sender As Object, e As EventArgs) Handles mnuSingleUploadMethod.Click
        mnuSingleUploadMethod.Checked = True
        mnuBatchUpload25.Checked = False
        mnuBatchUpload50.Checked = False
        mnuBatchUpload100.Checked = False
        UploadMethod = "Single"
        Label8.Visible = False
        txtQsosBundled.Visible = False
        txtBundlesUploaded.Visible = False
        Label2.Visible = True
        txtTotalQSOUploaded.Visible = True
        cmdReset.Visible = True
        Label11.Visible = True
        Label10.Visible = False
        Label10.Text = "Upload Type: Single Qso Upload"
        GroupBox2.Visible = True
        GroupBox3.Visible = False
        GroupBox3.Top = 273
        GroupBox3.Left = 10
        SaveSettings("UploadMethod", UploadMethod, False)
    End Sub

    ''' <summary>
    ''' Appends LogRecord to the open bundle file and counts it. When the count reaches
    ''' BundleUploadSize, it uploads the file. Only after a successful upload does it reset the
    ''' count, raise BundlesUploaded, rename the file and clear the bundle name.
    ''' </summary>
    Public Sub BundleQsos()
        Dim BundledQsosFileName As String
        Dim lNewADIFPathName As String = ""
        Dim sw As StreamWriter

        Try
            If Len(CurrentBundledQsosFilename) > 0 Then
                BundledQsosFileName = CurrentBundledQsosFilename
                SaveSettings("CurrentBundledQsosFilename", BundledQsosFileName, False)
            Else
                Dim lcurrentDate As String = DateTime.Now.ToString("MMddyyyy")
                ' With BundlesUploaded 2 the name is AppPath\Bundle3 followed by the callsign
                ' text, the date as MMddyyyy digits, and ".ADI".
                BundledQsosFileName = AppPath & "\" & "Bundle" & BundlesUploaded + 1 & txtClubLogCallsign.Text & lcurrentDate & ".ADI"
                SaveSettings("CurrentBundledQsosFilename", BundledQsosFileName, False)
                CurrentBundledQsosFilename = BundledQsosFileName
            End If


            ' Creating a new file counts the first record but never checks the threshold. That
            ' check runs only in the append branch.
            If Not File.Exists(BundledQsosFileName) Then
                Try
                    'write the first qso to this new bundled qso file
                    sw = File.CreateText(BundledQsosFileName)
                    sw.WriteLine(LogRecord)
                    sw.Close()
                    QsosBundled = QsosBundled + 1
                    txtQsosBundled.Text = Str(QsosBundled)
                    SaveSettings("CurrentBundledQsos", QsosBundled, False)
                    SaveSettings("BundledQsosUploaded", BundlesUploaded, False)


                Catch ex As Exception
                    MsgBox("Error was written to Error Log.")

                End Try
            Else
                'File exists so just append the qso to it
                sw = File.AppendText(BundledQsosFileName)
                sw.WriteLine(LogRecord)
                sw.Close()
                QsosBundled = QsosBundled + 1

                ' ">=" means that after a failed upload the count stays at or above the size, so
                ' every further record triggers another attempt.
                If QsosBundled >= BundleUploadSize Then 'got the max qso's so upload the file
                    txtUploadADIFPathClubLog.Text = BundledQsosFileName
                    ' A failed upload keeps the bundle and its count, so the next QSO tries the
                    ' upload again.
                    If UploadToClubLog() Then
                        QsosBundled = 0
                        txtQsosBundled.Text = Str(QsosBundled)
                        BundlesUploaded = BundlesUploaded + 1
                        txtBundlesUploaded.Text = BundlesUploaded
                        ' RenameFile takes a bare new name, so the file stays in its folder. For
                        ' example, "Bundle3...ADI" becomes "Bundle3...Uploaded.ADI".
                        lNewADIFPathName = Path.GetFileNameWithoutExtension(BundledQsosFileName)
                        lNewADIFPathName = lNewADIFPathName & "Uploaded.ADI"
                        My.Computer.FileSystem.RenameFile(BundledQsosFileName, lNewADIFPathName)
                        ' Clearing the name makes the next record start a new file, numbered from
                        ' the incremented BundlesUploaded.
                        CurrentBundledQsosFilename = ""
                        SaveSettings("CurrentBundledQsosFilename", "", False)
                        BundledQsosFileName = ""
                    Else
                        txtQsosBundled.Text = Str(QsosBundled)
                    End If
                Else
                    txtQsosBundled.Text = Str(QsosBundled)
                End If
                ' The counts are stored after every append, whether or not an upload happened.
                SaveSettings("CurrentBundledQsos", QsosBundled, False)
                SaveSettings("BundledQsosUploaded", BundlesUploaded, False)
            End If


        Catch
            ErrorLog("Error - BundleQsos", Err.Description & "   " & Err.Erl)
        End Try


    End Sub

    ''' <summary>
    ''' Counts the records in an ADIF file as the matches that start at "&lt;CALL" and end at the
    ''' next "&lt;EOR&gt;". Two such records give 2, and a file with none gives 0. If the file does
    ''' not exist, ReadAllText throws to the caller.
    ''' </summary>
    Public Function CountBundledQsos(ByVal fname As String) As Integer
        Dim lBundledQsos As Integer = 0
        Dim content As String = System.IO.File.ReadAllText(fname)
        ' Singleline lets "." match a newline, so a record may span lines. The lazy match stops at
        ' the first <EOR>.
        Dim lMatchCollection As MatchCollection = Regex.Matches(content, "(?=<CALL).+?(<EOR>)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        lBundledQsos = lMatchCollection.Count

        Debug.Print(Str(lBundledQsos))
        Return lBundledQsos
    End Function

    Private Sub mnuShowResults_Click(sender As Object, e As EventArgs) Handles mnuShowResults.Click
        Try
            ' Toggles ShowResults, which decides whether UploadToClubLog shows the server's reply
            ' after a 200 upload.
            If mnuShowResults.Checked Then
                mnuShowResults.Checked = False
                ShowResults = False
                SaveSettings("ShowResults", "False", False)
            Else
                mnuShowResults.Checked = True
                ShowResults = True
                SaveSettings("ShowResults", "True", False)
            End If
        Catch
            ErrorLog("Error - mnuShowResults_Click", Err.Description & "   " & Err.Erl)
        End Try
    End Sub

    Public Sub StartDeqTimer()
        ' This is the only way shown here to restart DequeueTimer after its tick has disabled it.
        DequeueTimer.Enabled = True
    End Sub


    Private Sub DequeueTimer_Tick(sender As Object, e As EventArgs) Handles DequeueTimer.Tick

        ' The timer disables itself before dequeuing, so each start gives one DequeueMessages
        ' call.
        Me.DequeueTimer.Enabled = False
        DequeueMessages()

    End Sub
    Private Sub DequeueBackupTimer_Tick(sender As Object, e As EventArgs) Handles DequeueBackupTimer.Tick

        ' Like DequeueTimer, this timer is one-shot. It runs DequeueMessages once and stays off
        ' until something enables it again.
        Me.DequeueBackupTimer.Enabled = False
        DequeueMessages()

    End Sub

End Class
