''' <summary>Manual upload of an ADIF file from the setup tab.</summary>
Public Class ManualUploadTests

    ''' <summary>
    ''' A single ADIF record ending in EOR and CRLF; the upload body must carry these exact
    ''' characters.
    ''' </summary>
    Const Adif As String = "<CALL:5>G4XYZ <QSO_DATE:8>20261201 <TIME_ON:4>1200 <BAND:3>40m <MODE:3>SSB <EOR>" & vbCrLf

    ''' <summary>Opens the setup tab, as the upload button is clicked there, and picks the file.</summary>
    Private Sub ChooseFile(ByVal Form As N1MMClubLogGateway.frmMain)
        ' The setup tab is opened by raising MouseDown on the setup button before the path is
        ' filled in.
        Raise(Form.btnShowSetup, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Form.txtUploadADIFPathClubLog.Text = UploadFile()
    End Sub

    Private Function UploadFile() As String
        ' Assigning to the function name sets its return value; the same temp path is written
        ' afresh on each call.
        UploadFile = Path.Combine(Path.GetTempPath(), "ManualUpload.adi")
        File.WriteAllText(UploadFile, Adif)
    End Function

    <Fact>
    Public Sub SuccessShowsTheReplyAndMayDeleteTheFile()
        ' DialogResult.Yes answers both the results box and the prompt that follows it.
        Using Peer As New HttpPeer(ClubLogReply(200, "Upload accepted: 1 QSO")), Closer As New DialogCloser(DialogResult.Yes)
            ' ShowResults=True replaces the default False from ClubLogSettings, so the server
            ' reply is shown in a box.
            ResetFiles(ClubLogSettings(Peer, "ShowResults=True"))
            WithForm(Sub(Form)
                ChooseFile(Form)
                Form.cmdProcessandUpload.PerformClick()
                ' Posts leaves out the /files/ update check, so Single asserts exactly one upload
                ' request.
                Dim Upload As String = Peer.Posts.Single
                ' Requests are recorded as path, a space, then body, hence the space after
                ' putlogs.php.
                Assert.StartsWith("/putlogs.php ", Upload)
                For Each Field In {"email", "me@example.org", "password", "secret", "callsign", "W1AW", "api", "YOUR_CLUBLOG_API_KEY"}.Select(Function(f, i) If(i Mod 2 = 0, "name=""" & f & """", vbCrLf & f & vbCrLf))
                    Assert.Contains(Field, Upload)
                Next
                ' The file part must name the chosen file and carry its content unchanged after
                ' the blank header line.
                Assert.Contains("filename=""ManualUpload.adi""" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf & Adif, Upload)
                ' The first dialog shows status and reply text; the second asks about deleting,
                ' and answering Yes removes the file and clears the path box.
                Assert.Contains("200 Upload accepted: 1 QSO", Closer.Texts(0))
                Assert.Contains("delete", Closer.Texts(1))
                Assert.False(File.Exists(Form.txtUploadADIFPathClubLog.Text))
                Assert.Equal("", Form.txtUploadADIFPathClubLog.Text)
                Assert.False(File.Exists(AppFile("ErrorLog.txt")))
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateFileIsReportedWithoutAnError()
        ' A 403 whose text reports a checksum duplicate is expected to give a notice only: no
        ' Error menu, no log, and the file kept.
        Using Peer As New HttpPeer(ClubLogReply(403, "Upload rejected: checksum duplicate")), Closer As New DialogCloser
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                ChooseFile(Form)
                Form.cmdProcessandUpload.PerformClick()
                Assert.Contains("already been uploaded", Closer.Texts.Single)
                Assert.False(Form.mnuError.Visible)
                Assert.False(File.Exists(AppFile("ErrorLog.txt")))
                Assert.True(File.Exists(UploadFile()))
            End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' The cases are a 403 with other text, a 500, and a 2xx status other than 200; each must
    ''' produce its own title in the log.
    ''' </summary>
    <Theory>
    <InlineData(403, "Login rejected", "Club Log Upload Error403")>
    <InlineData(500, "Server error", "Club Log Upload Error2")>
    <InlineData(201, "Created", "Club Log Error Message Returned")>
    Public Sub OtherRepliesAreLogged(ByVal Status As Integer, ByVal Reply As String, ByVal Title As String)
        Using Peer As New HttpPeer(ClubLogReply(Status, Reply)), Closer As New DialogCloser
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                ChooseFile(Form)
                Form.cmdProcessandUpload.PerformClick()
                ' The reply text may appear in the dialog or in the log, so the test searches the
                ' two joined together.
                Assert.Contains(Reply, Closer.Texts.Single & File.ReadAllText(AppFile("ErrorLog.txt")))
                Assert.Contains(Title, File.ReadAllText(AppFile("ErrorLog.txt")))
                ' All three cases are expected to end with the same panel message.
                Assert.Equal("Uploading Data Returned Error's", Form.Panel1.Text)
            End Sub)
        End Using
    End Sub

End Class
