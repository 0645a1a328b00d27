''' <summary>Listening, contactinfo, contactreplace and contactdelete, batch upload, auto upload off.</summary>
Public Class ContactTests

    ''' <summary>
    ''' The ADIF text that each realtime post is expected to carry for the contactinfo sample. Tests
    ''' derive variants with Replace, for example "&lt;SRX:2&gt;12" to "&lt;SRX:2&gt;13" for
    ''' contactreplace, so any change to field order or spacing in the upload breaks every
    ''' comparison.
    ''' </summary>
    Const Record As String = "<CALL:6>DL1ABC <RST_RCVD:3>599 <RST_SENT:3>599 <FREQ:8>14.02519 <BAND:2>20 <OPERATOR:4>W1AW <MODE:2>CW <QSO_DATE:8>20261215 <TIME_ON:6>184338 <STX:1>5 <SRX:2>12 <SRX_STRING:2>DL <PFX:3>DL1 <TX_PWR:2>-1 <FREQ_RX:8>14.02519 <EOR>"
    ''' <summary>
    ''' The expected path, a space, then the form body up to the adif value, with Record appended by
    ''' the tests. This makes the field order email, password, callsign, api, adif part of what is
    ''' checked.
    ''' </summary>
    Const Login As String = "/realtime.php email=me@example.org&password=secret&callsign=W1AW&api=YOUR_CLUBLOG_API_KEY&adif="

    ''' <summary>The post with each form field URL-decoded.</summary>
    Private Shared Function Decoded(ByVal Post As String) As String
        ' Splits on & before decoding, so an encoded & inside a value stays within its field.
        ' UrlDecode turns a bare + into a space, so a literal + only survives here if it was sent
        ' percent-encoded.
        Return String.Join("&", Post.Split("&"c).Select(AddressOf System.Net.WebUtility.UrlDecode))
    End Function

    <Fact>
    Public Sub ContactInfoIsPostedAndCounted()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ' A + in the email address checks the same encoding for a login field; sent unencoded,
            ' it would decode to a space and the comparison would fail.
            ResetFiles(ClubLogSettings(Peer, "ClubLogEmailAddress=me+log@example.org"))
            WithForm(Sub(Form)
                ' The sample's SRX_STRING value DL becomes the XML-escaped D&amp;L+1. The upload
                ' must therefore unescape &amp; and percent-encode both & and +, and the expected
                ' length tag becomes 5 for D&L+1.
                Broadcast(Sample("contactinfo").Replace(">DL<", ">D&amp;L+1<"))
                Assert.True(PumpUntil(Function() Form.txtTotalQSOUploaded.Text = "1"))
                Assert.Equal(Login.Replace("me@", "me+log@") & Record.Replace("<SRX_STRING:2>DL", "<SRX_STRING:5>D&L+1"), Decoded(Peer.Posts.Single))
                ' The running total is expected in the settings file as well as on the form.
                Assert.Contains("TotalRecordsUploaded=1" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Runs once against a peer that replies 400 with a message, and once with ClubLogURL pointing
    ''' at a FreePort port instead of the peer, where the test expects the peer to receive no post.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub FailedUploadKeepsTheRecordAndLogsTheError(ByVal ServerAnswers As Boolean)
        Using Peer As New HttpPeer(ClubLogReply(400, "Record has no BAND"))
            ResetFiles(If(ServerAnswers, ClubLogSettings(Peer), ClubLogSettings(Peer, "ClubLogURL=http://127.0.0.1:" & FreePort())))
            WithForm(Sub(Form)
                Broadcast(Sample("contactinfo"))
                ' Waits for the error log rather than a fixed delay. Either way the record must
                ' stay in NotUploadedQsosLog.adi and the counter must stay at 0.
                Assert.True(PumpUntil(Function() File.Exists(AppFile("ErrorLog.txt"))))
                Assert.Contains(Record, File.ReadAllText(AppFile("NotUploadedQsosLog.adi")))
                Assert.Contains("Club Log Error Message Returned", File.ReadAllText(AppFile("ErrorLog.txt")))
                Assert.True(Form.mnuError.Visible)
                Assert.Equal("0", Form.txtTotalQSOUploaded.Text)
                Assert.Equal(If(ServerAnswers, 1, 0), Peer.Posts.Count)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ContactReplaceIsPostedAndContactDeleteIgnored()
        Using Peer As New HttpPeer(ClubLogReply(200, "Modified"))
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                Broadcast(Sample("contactreplace"))
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 1))
                Assert.Equal(Login & Record.Replace("<SRX:2>12", "<SRX:2>13"), Decoded(Peer.Posts(0)))
                Broadcast(Sample("contactdelete"))
                ' The delete has no visible effect to wait for, so a fixed pump gives it time. The
                ' next contactinfo post then shows, through the sequence check, that the delete
                ' produced no post of its own.
                Pump(1000)
                Broadcast(Sample("contactinfo"))
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 2))
                ' Extra time so that an unexpected third post would appear in the sequence
                ' comparison.
                Pump(500)
                Assert.Equal({Login & Record.Replace("<SRX:2>12", "<SRX:2>13"), Login & Record}, Peer.Posts.Select(AddressOf Decoded))
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub BatchUploadsAFullBundleThenSingleAgain()
        Using Peer As New HttpPeer(ClubLogReply(200, "Upload accepted"))
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                Form.mnuBatchUpload25.PerformClick()
                Assert.Contains("UploadMethod=Batch25", IniText())
                ' Twenty-five contacts with TIME_ON 18:44:10 to 18:44:34, each a distinct QSO,
                ' fill one Batch25 bundle, which must go out as exactly one post.
                For i = 10 To 34
                    Broadcast(Sample("contactinfo").Replace("18:43:38", "18:44:" & i))
                    Pump(50)
                Next
                Assert.True(PumpUntil(Function() Form.txtBundlesUploaded.Text = "1", 20000))
                Dim Upload As String = Peer.Posts.Single
                Assert.StartsWith("/putlogs.php ", Upload)
                ' Checks the multipart field in the raw body: the header line, a blank line, the
                ' value, then CRLF.
                Assert.Contains("name=""callsign""" & vbCrLf & vbCrLf & "W1AW" & vbCrLf, Upload)
                Assert.Equal(25, Text.RegularExpressions.Regex.Matches(Upload, "<EOR>").Count)
                ' After success the bundle file is expected to end in Uploaded.ADI. The INI bundle
                ' state must also reset: count 0, uploaded 1 and an empty file name.
                Dim Bundle = Directory.GetFiles(AppDir, "Bundle1W1AW*.ADI").Single
                Assert.EndsWith("Uploaded.ADI", Bundle)
                Assert.Contains("CurrentBundledQsos=0" & vbCrLf, IniText())
                Assert.Contains("BundledQsosUploaded=1" & vbCrLf, IniText())
                Assert.Contains("CurrentBundledQsosFilename=" & vbCrLf, IniText())

                ' Switching back must send the next contact through realtime.php again, as the
                ' second post.
                Form.mnuSingleUploadMethod.PerformClick()
                Broadcast(Sample("contactinfo"))
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 2))
                Assert.Equal(Login & Record, Decoded(Peer.Posts(1)))
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub FailedBundleUploadIsKeptAndTriedAgain()
        Using Peer As New HttpPeer(ClubLogReply(500, "Server error")), Closer As New DialogCloser
            ResetFiles(ClubLogSettings(Peer, "UploadMethod=Batch25"))
            WithForm(Sub(Form)
                For i = 10 To 34
                    Broadcast(Sample("contactinfo").Replace("18:43:38", "18:44:" & i))
                    Pump(50)
                Next
                ' After the 500 reply, the bundle keeps its name without the Uploaded suffix and
                ' the INI still counts 25 bundled QSOs.
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 1, 20000))
                Assert.False(Directory.GetFiles(AppDir, "Bundle1W1AW*.ADI").Single.EndsWith("Uploaded.ADI"))
                Assert.Contains("CurrentBundledQsos=25" & vbCrLf, IniText())
                Assert.Contains("BundledQsosUploaded=0" & vbCrLf, IniText())

                Peer.Reply = ClubLogReply(200, "Upload accepted")
                ' The 26th contact triggers another attempt. The retried upload must carry all 26
                ' records, so the failed bundle is neither split nor discarded.
                Broadcast(Sample("contactinfo").Replace("18:43:38", "18:44:35"))
                Assert.True(PumpUntil(Function() Form.txtBundlesUploaded.Text = "1"))
                Assert.Equal(26, Text.RegularExpressions.Regex.Matches(Peer.Posts(1), "<EOR>").Count)
                Assert.EndsWith("Uploaded.ADI", Directory.GetFiles(AppDir, "Bundle1W1AW*.ADI").Single)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AutoUploadOffKeepsContactsInTheNotUploadedFile()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                ' The setting is expected in the INI before any contact arrives.
                Raise(Form.chkEnableClublogAuto, "OnClick", EventArgs.Empty)
                Assert.Contains("AutoUploadClublogEnabled=False", IniText())
                Broadcast(Sample("contactinfo"))
                Assert.True(PumpUntil(Function() File.Exists(AppFile("NotUploadedQsosLog.adi"))))
                ' Keeps pumping after the file appears, so that a late post would still fail the
                ' empty-posts check.
                Pump(500)
                Assert.Contains(Record, File.ReadAllText(AppFile("NotUploadedQsosLog.adi")))
                Assert.Empty(Peer.Posts)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub StopClosesTheListenerAndStartOpensTheTypedPort()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                ' The listener is already running when the form opens, so this first click stops
                ' it. The button then reads Start, and a broadcast must produce no post.
                Form.Button_start.PerformClick()
                Assert.Equal("Start", Form.Button_start.Text)
                Broadcast(Sample("contactinfo"))
                Pump(1000)
                Assert.Empty(Peer.Posts)

                ' Starting must use the port typed into txtPort at the time of the click.
                Dim NewPort As Integer = FreePort()
                Form.txtPort.Text = NewPort.ToString
                Form.Button_start.PerformClick()
                Assert.Equal("STOP", Form.Button_start.Text)
                Broadcast(Sample("contactinfo"), NewPort)
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 1))

                ' Five stop/start cycles on the same port, each with a distinct TIME_ON from
                ' 18:43:42 to 18:43:46, check that the port is released and bound again every
                ' time. Expected copies Round so that each lambda captures its own value.
                For Round As Integer = 2 To 6
                    Form.Button_start.PerformClick()
                    Form.Button_start.PerformClick()
                    Broadcast(Sample("contactinfo").Replace("18:43:38", "18:43:4" & Round), NewPort)
                    Dim Expected As Integer = Round
                    Assert.True(PumpUntil(Function() Peer.Posts.Count = Expected))
                Next
            End Sub)
        End Using
    End Sub

End Class
