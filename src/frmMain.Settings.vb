' Reads program settings from an INI file in the executable's folder and applies them to the main
' form's menus, text boxes and group boxes, and handles each incoming contact message. GetSettings
' reads keys from the INI "Settings" section and SaveSettings writes them back, both through
' SafeNativeMethods. When SaveSettings gets its switch set, it instead appends a timestamped line
' to DebugLog.txt. ProcessXMLString turns one XML contact message into an ADIF record built up in
' the shared LogRecord field. Depending on AutoUploadClublogEnabled and UploadMethod, it then
' calls CLR, calls BundleQsos, or appends the record to the not-uploaded log file.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This local shadows the form-level UploadMethod, so below the field is written as
        ' Me.UploadMethod; the local is later reused to hold the auto-upload flag text.
        Dim UploadMethod As String
        Try
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            AppPath = New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath).DirectoryName
            ' IniFilename must be set before CheckforInIfile and before every GetSettings call
            ' below, since GetSettings reads from this path.
            IniFilename = AppPath & "\N1MM_ClubLog_Gateway.ini"
            CheckforInIfile()
            txtPort.Text = GetSettings("UDPPort", "12060")
            ' Val reads leading digits and gives 0 for non-numeric text, so a stored "12060" gives
            ' port 12060 and "abc" gives 0 instead of throwing.
            SafeNativeMethods.UDPPort = CInt(Val(txtPort.Text))
            DebugLogFilename = AppPath & "\DebugLog.txt"
            ' CBool accepts "True" or "False"; other non-numeric text throws, which jumps to the
            ' Catch and skips every remaining step of the load.
            SafeNativeMethods.DebugEnabled = CBool(GetSettings("Debug", "False"))
            ' Calling the menu handlers reuses their check-mark logic, and both also write Debug
            ' and Version back to the INI, so every load rewrites those two keys.
            Select Case SafeNativeMethods.DebugEnabled
                Case False
                    mnuDebugOff_Click(sender, e)
                Case True
                    mnuDebugOn_Click(sender, e)
            End Select

            UploadProgressBar.Visible = False
            UploadProgressbartext.Visible = False
            ErrorLogFilename = AppPath & "\ErrorLog.txt"
            NonUploadedQsosLogFilename = AppPath & "\NotUploadedQsosLog.adi"
            ' "Not Set" is what the setup boxes show when a key is absent or stored empty, because
            ' GetSettings substitutes the default in both cases.
            txtClubLogEmailAddress.Text = GetSettings("ClubLogEmailAddress", "Not Set")
            txtClubLogCallsign.Text = GetSettings("ClubLogCallsign", "Not Set")
            txtClubLogPassword.Text = GetSettings("ClubLogPassword", "Not Set")
            txtIPAddress.Text = GetSettings("IPAddress", "127.0.0.1")
            ShowResults = CBool(GetSettings("ShowResults", "True"))
            mnuShowResults.Checked = ShowResults
            txtWebUploadScriptPath.Text = GetSettings("WebsiteUploadScriptPath", "Not Set")
            txtWebScriptFileNamefield.Text = GetSettings("WebsiteUploadScriptFieldName", "Not Set")
            txtWebsitePortNumber.Text = GetSettings("WebsitePortNumber", "80")
            txtWebsiteUploadPassword.Text = GetSettings("WebsiteUploadPassword", "Not Set")
            txtWebsiteScriptPasswordName.Text = GetSettings("WebsiteScriptPasswordName", "Not Set")
            'Remove Website Tab page
            SetupTab.TabPages.Remove(WebsiteUpload)

            BundlesUploaded = CInt(Val(GetSettings("BundledQsosUploaded", "0")))
            txtBundlesUploaded.Text = BundlesUploaded.ToString
            CurrentBundledQsosFilename = GetSettings("CurrentBundledQsosFilename", "")
            ' With a stored bundle file name, the count is recomputed from that file by
            ' CountBundledQsos; the saved CurrentBundledQsos counter is used only when no file
            ' name is stored.
            If Len(CurrentBundledQsosFilename) > 0 Then
                QsosBundled = CountBundledQsos(CurrentBundledQsosFilename)
                txtQsosBundled.Text = QsosBundled.ToString
            Else
                QsosBundled = CInt(Val(GetSettings("CurrentBundledQsos", "0")))
                txtQsosBundled.Text = QsosBundled.ToString
            End If
            ' A stored value other than "Single", "Batch25", "Batch50" or "Batch100" matches no
            ' Case, so the menus, labels, Me.UploadMethod and BundleUploadSize keep whatever
            ' values they already had.
            UploadMethod = GetSettings("UploadMethod", "Single")
            Select Case UploadMethod
                Case "Single"
                    mnuSingleUploadMethod.Checked = True
                    mnuBatchUpload25.Checked = False
                    mnuBatchUpload50.Checked = False
                    mnuBatchUpload100.Checked = False
                    ' Me.UploadMethod is the form field that ProcessXMLString tests; the bare name
                    ' in this method is the local string.
                    Me.UploadMethod = "Single"
                    Label8.Visible = False
                    Label9.Visible = False
                    Label11.Visible = True
                    Label10.Visible = True
                    Label10.Text = "Upload Type: Single Qso Upload"
                    txtQsosBundled.Visible = False
                    txtBundlesUploaded.Visible = False
                    Label2.Visible = True
                    txtTotalQSOUploaded.Visible = True
                    cmdReset.Visible = True
                    GroupBox2.Visible = True
                    ' Both group boxes are moved to the same point (273, 10), so whichever one is
                    ' visible fills the same area of the form.
                    GroupBox2.Top = 273
                    GroupBox2.Left = 10
                    'GroupBox3 is Batch Upload
                    GroupBox3.Visible = False
                    GroupBox3.Top = 273
                    GroupBox3.Left = 10
                    ' Single upload uses a bundle size of 0; the batch cases set 25, 50 or 100,
                    ' matching their label text and menu item.
                    BundleUploadSize = 0
                Case "Batch25"
                    mnuSingleUploadMethod.Checked = False
                    mnuBatchUpload25.Checked = True
                    mnuBatchUpload50.Checked = False
                    mnuBatchUpload100.Checked = False
                    Me.UploadMethod = "Batch25"
                    Label8.Visible = True
                    Label9.Visible = True
                    txtQsosBundled.Visible = True
                    txtBundlesUploaded.Visible = True
                    Label2.Visible = False
                    txtTotalQSOUploaded.Visible = False
                    cmdReset.Visible = False
                    Label10.Text = "Upload Type: Bundles of 25 qso's"
                    Label10.Visible = True
                    GroupBox2.Visible = False
                    GroupBox3.Visible = True
                    GroupBox3.Top = 273
                    GroupBox3.Left = 10
                    BundleUploadSize = 25
                Case "Batch50"
                    mnuSingleUploadMethod.Checked = False
                    mnuBatchUpload25.Checked = False
                    mnuBatchUpload50.Checked = True
                    mnuBatchUpload100.Checked = False
                    Me.UploadMethod = "Batch50"
                    Label8.Visible = True
                    Label9.Visible = True
                    txtQsosBundled.Visible = True
                    txtBundlesUploaded.Visible = True
                    Label2.Visible = False
                    txtTotalQSOUploaded.Visible = False
                    cmdReset.Visible = False
                    Label10.Text = "Upload Type: Bundles of 50 qso's"
                    Label10.Visible = True
                    GroupBox2.Visible = False
                    GroupBox3.Visible = True
                    GroupBox3.Top = 273
                    GroupBox3.Left = 10
                    BundleUploadSize = 50
                Case "Batch100"
                    mnuSingleUploadMethod.Checked = False
                    mnuBatchUpload25.Checked = False
                    mnuBatchUpload50.Checked = False
                    mnuBatchUpload100.Checked = True
                    Me.UploadMethod = "Batch100"
                    Label8.Visible = True
                    Label9.Visible = True
                    txtQsosBundled.Visible = True
                    txtBundlesUploaded.Visible = True
                    Label2.Visible = False
                    txtTotalQSOUploaded.Visible = False
                    cmdReset.Visible = False
                    Label10.Text = "Upload Type: Bundles of 100 qso's"
                    Label10.Visible = True
                    GroupBox2.Visible = False
                    GroupBox3.Visible = True
                    GroupBox3.Top = 273
                    GroupBox3.Left = 10
                    BundleUploadSize = 100
            End Select
            ' The local is reused for the flag text; with the default "True", CBool gives True and
            ' the box is checked.
            UploadMethod = GetSettings("AutoUploadClublogEnabled", "True")
            If CBool(UploadMethod) = True Then
                chkEnableClublogAuto.CheckState = System.Windows.Forms.CheckState.Checked
                AutoUploadClublogEnabled = True
            Else
                chkEnableClublogAuto.CheckState = System.Windows.Forms.CheckState.Unchecked
                AutoUploadClublogEnabled = False
            End If

            'Website upload enabled
            UploadMethod = GetSettings("AutoUploadWebsiteEnabled", "True")
            If CBool(UploadMethod) = True Then
                chkEnableWebsiteAuto.CheckState = System.Windows.Forms.CheckState.Checked
                AutoUploadWebsiteEnabled = True
            Else
                chkEnableWebsiteAuto.CheckState = System.Windows.Forms.CheckState.Unchecked
                AutoUploadWebsiteEnabled = False

            End If

            txtTotalQSOUploaded.Text = GetSettings("TotalRecordsUploaded", "0")
            TotalQsos = CInt(Val(txtTotalQSOUploaded.Text))
            ' Dir returns an empty string for a missing file, so the error menu and Timer1 are
            ' turned on if either the error log or the not-uploaded ADIF file already exists.
            If Dir(ErrorLogFilename) = "" And Dir(NonUploadedQsosLogFilename) = "" Then
                mnuError.Visible = False
                Timer1.Enabled = False
            Else
                mnuError.Visible = True
                Timer1.Enabled = True
            End If

            ' DequeueTimer starts disabled while the backup timer runs every 250 ms.
            DequeueTimer.Enabled = False
            DequeueBackupTimer.Interval = 250
            DequeueBackupTimer.Enabled = True
            btnShowSetup.Text = "Open Setup"
            ' The height of 455 with SetupTab hidden gives the collapsed layout that the "Open
            ' Setup" button text matches.
            Me.Height = 455
            SetupTab.Visible = False

            ' These run only after all settings and flags above are assigned, so anything they
            ' read sees the loaded values.
            Call Initialize()
            Call Button_start_Click(sender, e)
            txtResult.Focus()
            Call CheckforUpdate()
        Catch ex As Exception
            ' The load stops at the first exception, so settings after the failing line are not
            ' applied to the form.
            Call ErrorLog("Error - Form_Load", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Re-reads the credential, website and auto-upload keys exactly as the load does, leaving the
    ''' port, debug mode, upload method and counters untouched.
    ''' </summary>
    Private Sub LoadSetupSettings()

        txtClubLogEmailAddress.Text = GetSettings("ClubLogEmailAddress", "Not Set")
        txtClubLogCallsign.Text = GetSettings("ClubLogCallsign", "Not Set")
        txtClubLogPassword.Text = GetSettings("ClubLogPassword", "Not Set")
        txtIPAddress.Text = GetSettings("IPAddress", "127.0.0.1")
        ShowResults = CBool(GetSettings("ShowResults", "True"))
        mnuShowResults.Checked = ShowResults
        txtWebUploadScriptPath.Text = GetSettings("WebsiteUploadScriptPath", "Not Set")
        txtWebScriptFileNamefield.Text = GetSettings("WebsiteUploadScriptFieldName", "Not Set")
        txtWebsitePortNumber.Text = GetSettings("WebsitePortNumber", "80")
        txtWebsiteUploadPassword.Text = GetSettings("WebsiteUploadPassword", "Not Set")
        txtWebsiteScriptPasswordName.Text = GetSettings("WebsiteScriptPasswordName", "Not Set")

        Dim UploadMethod As String
        UploadMethod = GetSettings("AutoUploadClublogEnabled", "True")
        If CBool(UploadMethod) = True Then
            chkEnableClublogAuto.CheckState = System.Windows.Forms.CheckState.Checked
            AutoUploadClublogEnabled = True
        Else
            chkEnableClublogAuto.CheckState = System.Windows.Forms.CheckState.Unchecked
            AutoUploadClublogEnabled = False
        End If

        'Website upload enabled
        UploadMethod = GetSettings("AutoUploadWebsiteEnabled", "True")
        If CBool(UploadMethod) = True Then
            chkEnableWebsiteAuto.CheckState = System.Windows.Forms.CheckState.Checked
            AutoUploadWebsiteEnabled = True
        Else
            chkEnableWebsiteAuto.CheckState = System.Windows.Forms.CheckState.Unchecked
            AutoUploadWebsiteEnabled = False

        End If

    End Sub

    ''' <summary>
    ''' Maps a frequency to a band name by inclusive ranges, e.g. "14074" falls in 14000–14350 and
    ''' gives "20M", and "146000" gives "2M". Values between ranges, such as "222000", give an empty
    ''' string. Text that CDbl cannot parse is logged and also returns an empty string.
    ''' </summary>
    Public Function GetBandForFrequency(ByVal Frequency As String) As String
        Dim RetVal As String
        RetVal = ""
        Try
            Dim Freq As Double

            Freq = CDbl(Frequency)

            If Freq >= 1800 And Freq <= 2000 Then
                RetVal = "160M"
            ElseIf Freq >= 3500 And Freq <= 4000 Then
                RetVal = "80M"
            ElseIf Freq >= 5300 And Freq <= 5450 Then
                RetVal = "60M"
            ElseIf Freq >= 7000 And Freq <= 7300 Then
                RetVal = "40M"
            ElseIf Freq >= 10100 And Freq <= 10150 Then
                RetVal = "30M"
            ElseIf Freq >= 14000 And Freq <= 14350 Then
                RetVal = "20M"
            ElseIf Freq >= 18068 And Freq <= 18168 Then
                RetVal = "17M"
            ElseIf Freq >= 21000 And Freq <= 21450 Then
                RetVal = "15M"
            ElseIf Freq >= 24890 And Freq <= 24990 Then
                RetVal = "12M"
            ElseIf Freq >= 28000 And Freq <= 29700 Then
                RetVal = "10M"
            ElseIf Freq >= 50000 And Freq <= 54000 Then
                RetVal = "6M"
            Else
                ' This nested If works as a final ElseIf, so anything outside 144000–148000 leaves
                ' RetVal empty.
                If Freq >= 144000 And Freq <= 148000 Then
                    RetVal = "2M"
                End If
            End If

        Catch ex As Exception
            Call ErrorLog("Error - GetBandforFrequency", Err.Description & "   " & Err.Erl)
        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' Returns def when the key is missing, when its stored value is empty, or when the read
    ''' throws, so an empty stored value cannot be told apart from an absent one.
    ''' </summary>
    Public Function GetSettings(ByVal Key As String, ByVal def As String) As String
        Dim TmpStr As String
        Try
            ' The default is also handed to ReadIni, and the empty check below covers a key that
            ' exists with no value.
            TmpStr = SafeNativeMethods.ReadIni(IniFilename, "Settings", Key, def)
            'Section is Settings
            If TmpStr = "" Then
                TmpStr = def
            End If
            GetSettings = TmpStr

        Catch ex As Exception
            ErrorLog("Error - GetSettings", Err.Description & "   " & Err.Erl)
            GetSettings = def
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Non-numeric input returns False before any comparison; numeric input is compared late-bound
    ''' as an Object, and ports must be above 0 and strictly below INT_PORT_MAX, so 0 and negative
    ''' values fail.
    ''' </summary>
    Private Function isPort(ByVal vData As Object) As Boolean
        Try
            If IsNumeric(vData) Then
                isPort = (vData > 0) And (vData < INT_PORT_MAX)
            Else
                isPort = False
            End If
        Catch ex As Exception
            Call ErrorLog("Error - isPort", Err.Description & "   " & Err.Erl)
            isPort = False
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Appends the current LogRecord to the not-uploaded ADIF file. Only when that file does not
    ''' yet exist, two comment lines starting with an apostrophe are written before the record.
    ''' WriteLine ends each entry with a line break.
    ''' </summary>
    Public Sub NonUploadedQsosLog()
        Dim FlagNewFile As Boolean = True
        Dim RecordTitle As String = ""
        Dim VarOutputFile As StreamWriter
        Dim fs As FileStream = Nothing

        Try
            If Dir(NonUploadedQsosLogFilename) <> "" Then FlagNewFile = False

            If FlagNewFile Then
                RecordTitle = "'The qso's listed below were not uploaded to ClubLog due to an error occuring or Auto Uploading being turned off ." & vbCrLf & "'You should manually upload this file to ClubLog." & vbCrLf
                RecordTitle &= LogRecord
            Else
                RecordTitle = LogRecord
            End If

            ' A failure while creating the file shows a message box from this inner Catch instead
            ' of going to ErrorLog.
            If Not File.Exists(NonUploadedQsosLogFilename) Then
                Try
                    fs = File.Create(NonUploadedQsosLogFilename)
                    fs.Close()
                    VarOutputFile = File.AppendText(NonUploadedQsosLogFilename)
                    VarOutputFile.WriteLine(RecordTitle)
                    VarOutputFile.Close()
                Catch ex As Exception
                    MsgBox("Error writting to Debug file")
                End Try
            Else
                VarOutputFile = File.AppendText(NonUploadedQsosLogFilename)
                VarOutputFile.WriteLine(RecordTitle)
                VarOutputFile.Close()
            End If

        Catch ex As Exception
            Call ErrorLog("Error - NonUploadQSOSLog", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' True puts a notice in the status panel and flashes the window five times through
    ''' FlashWindowEx. False sends a second FLASHWINFO with dwFlags 0 and leaves the panel text as
    ''' it is.
    ''' </summary>
    Public Sub ProgramErrorFlash(ByVal Status As Boolean)

        'Used so system handles writes to error file
        Try
            If Status Then
                Panel1.Text = "Error information has been written to ErrorLog file!!"
                Dim FlashInfo As New SafeNativeMethods.FLASHWINFO
                ' cbSize must hold the marshalled size of the structure before it is passed to the
                ' native call.
                FlashInfo.cbSize = Marshal.SizeOf(FlashInfo)
                FlashInfo.hwnd = Me.Handle
                FlashInfo.dwFlags = 3
                FlashInfo.uCount = 5
                FlashInfo.dwTimeout = 1000
                SafeNativeMethods.FlashWindowEx(FlashInfo)
            Else
                Dim FlashInfo As New SafeNativeMethods.FLASHWINFO
                FlashInfo.cbSize = Marshal.SizeOf(FlashInfo)
                FlashInfo.dwFlags = 0
                FlashInfo.hwnd = Me.Handle
                SafeNativeMethods.FlashWindowEx(FlashInfo)
            End If
        Catch ex As Exception
            Call ErrorLog("Error - ProgramErrorFlash", Err.Description & "   " & Err.Erl)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' With Switch False, writes Key=Setting to the INI "Settings" section. With Switch True, the
    ''' INI is not touched and "time - Key = Setting" is appended to DebugLog.txt under AppPath.
    ''' That is how ProcessXMLString writes its debug lines.
    ''' </summary>
    Public Sub SaveSettings(ByVal Key As String, ByVal Setting As String, Optional ByVal Switch As Boolean = False)
        Dim RecordTitle As String
        Dim VarOutputFile As StreamWriter
        Dim TmpStr As String
        Dim fs As FileStream = Nothing
        Try
            TmpStr = AppPath & "\DebugLog.txt"
            If Not Switch Then
                SafeNativeMethods.writeIni(IniFilename, "Settings", Key, Setting)
            Else
                RecordTitle = CStr(Now) & " - " & Key & " = " & Setting
                ' The file is created empty and then appended to, so the first and later writes
                ' produce the same line format.
                If Not File.Exists(TmpStr) Then
                    Try
                        fs = File.Create(TmpStr)
                        fs.Close()
                        VarOutputFile = File.AppendText(TmpStr)
                        VarOutputFile.WriteLine(RecordTitle)
                        VarOutputFile.Close()
                    Catch ex As Exception
                        MsgBox("Error writting to Debug file")
                    End Try
                Else
                    VarOutputFile = File.AppendText(TmpStr)
                    VarOutputFile.WriteLine(RecordTitle)
                    VarOutputFile.Close()

                End If
            End If
        Catch ex As Exception
            Call ErrorLog("Error - SaveSettings", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub


    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        My.Forms.About.ShowDialog()

    End Sub

    ''' <summary>
    ''' Deletes ErrorLog.txt if present and hides the error menu; Timer1 and the not-uploaded file
    ''' are left as they are.
    ''' </summary>
    Private Sub mnuClearErrorLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearErrorLog.Click
        Dim TmpStr = AppPath & "\ErrorLog.txt"
        Try
            If File.Exists(TmpStr) Then Kill(TmpStr)
            mnuError.Visible = False
            Panel1.Text = ""
        Catch ex As Exception
            Call ErrorLog("Error - mnuClearErrorLog_Click", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Turning debug off is saved to the INI at once, along with the running product version.
    ''' </summary>
    Private Sub mnuDebugOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDebugOff.Click
        Try
            mnuDebugOn.Checked = False
            mnuDebugOff.Checked = True
            SafeNativeMethods.DebugEnabled = False
            SaveSettings("Debug", CStr(SafeNativeMethods.DebugEnabled))
            SaveSettings("Version", Application.ProductVersion)
        Catch ex As Exception
            Call ErrorLog("Error - mnuDebugOff_Click", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Turning debug on is saved to the INI at once, and from then on ProcessXMLString writes its
    ''' record and timing lines to DebugLog.txt.
    ''' </summary>
    Private Sub mnuDebugOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDebugOn.Click
        Try

            mnuDebugOff.Checked = False
            mnuDebugOn.Checked = True
            SafeNativeMethods.DebugEnabled = True
            SaveSettings("Debug", CStr(SafeNativeMethods.DebugEnabled))
            SaveSettings("Version", Application.ProductVersion)
        Catch ex As Exception
            Call ErrorLog("Error - mnuDebugOn_Click", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub

    Private Sub mnuOpenErrorLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenErrorLog.Click
        Dim TmpStr = AppPath & "\ErrorLog.txt"
        Try

            If File.Exists(TmpStr) Then
                ' Process.Start on a file path opens it with the program associated with its
                ' extension; nothing happens when the file is absent.
                Process.Start(TmpStr)
            End If
        Catch ex As Exception
            Call ErrorLog("Error - mnuOpenErrorLog_Click", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub

    Private Sub mnuViewNonUploaded_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewNonUploaded.Click
        Dim TmpStr = AppPath & "\NotUploadedQsosLog.adi"
        Try

            If File.Exists(TmpStr) Then
                ' Opens the .adi file with its associated program so the pending contacts can be
                ' uploaded by hand.
                Process.Start(TmpStr)
            End If
        Catch ex As Exception
            Call ErrorLog("Error - mnuViewNonUploaded_Click", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Parses one XML message, builds an ADIF record in LogRecord with AppendField, and then
    ''' uploads it, bundles it or logs it as not uploaded.
    ''' </summary>
    Private Sub ProcessXMLString(ByVal XMLString As String)

        Dim RxFrequency, DateFld, TimeFld As String
        Dim LogTimeStamp As String = ""
        Dim ModifiedN1MMBand As String = ""
        Dim WorkingFrequency = ""

        Try
            ' The DataSet and LogRecord are cleared on each call because the schema is inferred
            ' anew each time and AppendField adds to LogRecord.
            N1MMData.Clear()
            Panel1.Text = ""
            LogRecord = ""

            Dim x As New StringReader(XMLString)
            Dim XmlSettings As New System.Xml.XmlReaderSettings
            ' With DTD processing prohibited, a message containing a DTD throws and ends up in the
            ' Catch; with no resolver, no external resources are fetched.
            XmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            XmlSettings.XmlResolver = Nothing

            N1MMData.ReadXml(System.Xml.XmlReader.Create(x, XmlSettings), XmlReadMode.InferSchema)

            ' Messages without a contactinfo element produce no record and return silently.
            If N1MMData.Tables.Contains("contactinfo") = False Then
                N1MMData.Clear()
                Exit Sub
            End If

            Dim sw = New Stopwatch
            sw.Start()

            ' Only the first contactinfo row is used.
            Dim r As DataRow = N1MMData.Tables("contactinfo").Rows(0)

            AppendField("CALL", N1MMField(r, "call"))
            AppendField("RST_RCVD", N1MMField(r, "rcv"))
            AppendField("RST_SENT", N1MMField(r, "snt"))
            N1MMBand = N1MMField(r, "band")
            ' LogTimeStamp briefly holds the TX frequency so the "10" band test below can check
            ' its first two characters; it is reassigned to the timestamp afterwards.
            LogTimeStamp = N1MMField(r, "txfreq")
            ' The listed band values use the N1MM frequency fixer and band conversion. Band "10"
            ' takes that path only when the TX frequency begins with "10". Any other band,
            ' including "10" with other leading digits, goes through FixFrequency and keeps its
            ' band text unchanged.
            If N1MMBand = "1.8" Or N1MMBand = "3.5" Or N1MMBand = "7" Or N1MMBand = "14" Or
                        N1MMBand = "18" Or N1MMBand = "21" Or N1MMBand = "24" Or N1MMBand = "28" Or N1MMBand = "50" Or
                        N1MMBand = "144" Or N1MMBand = "222" Or N1MMBand = "420" Then
                WorkingFrequency = FixFrequencyN1MM(N1MMField(r, "txfreq"))
                ModifiedN1MMBand = ConvertN1MMBand(N1MMBand)
                RxFrequency = FixFrequencyN1MM(N1MMField(r, "rxfreq"))
            ElseIf N1MMBand = "10" And Strings.Left(LogTimeStamp, 2) = "10" Then
                WorkingFrequency = FixFrequencyN1MM(N1MMField(r, "txfreq"))
                ModifiedN1MMBand = ConvertN1MMBand(N1MMBand)
                RxFrequency = FixFrequencyN1MM(N1MMField(r, "rxfreq"))
            Else
                WorkingFrequency = FixFrequency(N1MMField(r, "txfreq"))
                ModifiedN1MMBand = N1MMBand
                RxFrequency = FixFrequency(N1MMField(r, "rxfreq"))
            End If

            AppendField("FREQ", WorkingFrequency)
            AppendField("BAND", ModifiedN1MMBand)
            AppendField("OPERATOR", N1MMField(r, "operator"))
            AppendField("MODE", N1MMField(r, "mode"))

            LogTimeStamp = N1MMField(r, "timestamp")
            Dim sArray() As String
            ' Expects "YYYY-MM-DD hh:mm:ss", giving QSO_DATE YYYYMMDD and TIME_ON hhmmss. A
            ' timestamp without a space makes sArray(1) out of range and lands in the Catch.
            sArray = Split(LogTimeStamp, " ")
            DateFld = Replace(sArray(0), "-", "")
            TimeFld = Replace(sArray(1), ":", "")

            AppendField("QSO_DATE", DateFld)
            AppendField("TIME_ON", TimeFld)
            AppendField("STX", N1MMField(r, "sntnr"))
            AppendField("SRX", N1MMField(r, "rcvnr"))
            AppendField("SRX_STRING", N1MMField(r, "exchange1"))
            AppendField("PFX", N1MMField(r, "wpxprefix"))
            ' Transmit power is always written as "-1".
            AppendField("TX_PWR", "-1")
            AppendField("FREQ_RX", RxFrequency)


            ' The end-of-record marker closes the ADIF record before it is logged, uploaded or
            ' bundled.
            LogRecord += "<EOR>"
            If SafeNativeMethods.DebugEnabled Then SaveSettings("Log Record  -> ", LogRecord, True)

            If AutoUploadClublogEnabled Then
                ' The single path exits before LogRecord is cleared, so the record stays in
                ' LogRecord after CLR returns; only this path logs the stopwatch time.
                If UploadMethod = "Single" Then
                    Call CLR()
                    If SafeNativeMethods.DebugEnabled Then SaveSettings("Time to Log QSO  -> ", CStr(sw.ElapsedMilliseconds), True)
                    Exit Sub
                Else
                    Call BundleQsos()
                End If
            Else
                Call NonUploadedQsosLog()


            End If
            LogRecord = ""
        Catch ex As Exception
            ' Errors here are written to DebugLog.txt even when debug mode is off, and also go to
            ' ErrorLog.
            SaveSettings("ProcessXMLString Error -> ", Err.Description & "   " & Err.Erl, True)
            Call ErrorLog("Error - ProcessXMLString", Err.Description & "   " & Err.Erl)
            Exit Sub
        End Try

    End Sub

End Class
