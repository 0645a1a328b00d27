''' <summary>The setup panel, port box, show results, reset, debug, and the settings store.</summary>
Public Class SettingsTests

    Private Shared Sub ClickSetupButton(ByVal Form As N1MMClubLogGateway.frmMain)
        ' Each raised MouseDown flips the setup tab between open and closed, and the button
        ' caption changes with it.
        Raise(Form.btnShowSetup, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub SetupPanelOpensClosesAndKeepsTheLogin()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                ClickSetupButton(Form)
                Assert.True(Form.SetupTab.Visible)
                Assert.Equal("Close Setup", Form.btnShowSetup.Text)
                ' The ampersand and space in the password check that values are stored raw; the
                ' ini line must match exactly.
                Form.txtClubLogEmailAddress.Text = "me@example.org"
                Form.txtClubLogCallsign.Text = "W1AW"
                Form.txtClubLogPassword.Text = "p&ss word"
                Form.txtIPAddress.Text = "Any"
                ' Closing the tab is expected to save these fields, because the ini is read only
                ' after this form closes.
                ClickSetupButton(Form)
                Assert.False(Form.SetupTab.Visible)
                Assert.Equal("Open Setup", Form.btnShowSetup.Text)
            End Sub)
            Assert.Contains("ClubLogPassword=p&ss word" & vbCrLf, IniText())
            ' A new form must reload all four values from the ini into the setup fields.
            WithForm(Sub(Form)
                ClickSetupButton(Form)
                Assert.Equal({"me@example.org", "W1AW", "p&ss word", "Any"}, {Form.txtClubLogEmailAddress.Text, Form.txtClubLogCallsign.Text, Form.txtClubLogPassword.Text, Form.txtIPAddress.Text})
            End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' Zero is below the valid range, abc is not a number, and 65536 is one above the largest port,
    ''' 65535.
    ''' </summary>
    <Theory>
    <InlineData("0")>
    <InlineData("abc")>
    <InlineData("65536")>
    Public Sub InvalidPortIsRefusedAndReverts(ByVal Port As String)
        Using Peer As New HttpPeer(ClubLogReply(200, "OK")), Closer As New DialogCloser
            ' UDPPort=12061 gives a known earlier value for the port box to revert to.
            ResetFiles("UpdateURL=" & Peer.Url & "/files", "UDPPort=12061")
            WithForm(Sub(Form)
                Form.txtPort.Text = Port
                ' Losing focus triggers the check; the test expects one message box, the box back
                ' at 12061, and the ini still holding 12061.
                Raise(Form.txtPort, "OnLostFocus", EventArgs.Empty)
                Assert.Contains("Invalid port specified!", Closer.Texts.Single)
                Assert.Equal("12061", Form.txtPort.Text)
                Assert.Contains("UDPPort=12061" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ValidPortIsSaved()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK")), Closer As New DialogCloser
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                ' 65535 is the highest port number, so it must be accepted silently and saved.
                Form.txtPort.Text = "65535"
                Raise(Form.txtPort, "OnLostFocus", EventArgs.Empty)
                Assert.Empty(Closer.Texts)
                Assert.Contains("UDPPort=65535" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ShowResultsToggleIsSaved()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                ' With no ShowResults line in the ini the menu starts checked; each click flips it
                ' and saves True or False.
                Assert.True(Form.mnuShowResults.Checked)
                Form.mnuShowResults.PerformClick()
                Assert.False(Form.mnuShowResults.Checked)
                Assert.Contains("ShowResults=False" & vbCrLf, IniText())
                Form.mnuShowResults.PerformClick()
                Assert.True(Form.mnuShowResults.Checked)
                Assert.Contains("ShowResults=True" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ResetZeroesTheCounter()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files", "TotalRecordsUploaded=7")
            WithForm(Sub(Form)
                Assert.Equal("7", Form.txtTotalQSOUploaded.Text)
                ' Reset must zero both the text box and the stored TotalRecordsUploaded.
                Form.cmdReset.PerformClick()
                Assert.Equal("0", Form.txtTotalQSOUploaded.Text)
                Assert.Contains("TotalRecordsUploaded=0" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DebugOnTracesContactsAndIsLoadedAgain()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles(ClubLogSettings(Peer))
            WithForm(Sub(Form)
                ' The sample is sent to the default port 12060; PumpUntil keeps the message loop
                ' running so the form can receive it and post.
                Broadcast(Sample("contactinfo"))
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 1))
                ' With debug off, the first contact must leave no DebugLog.txt.
                Assert.False(File.Exists(AppFile("DebugLog.txt")))
                ' Debug On and Debug Off act as a pair: checking one unchecks the other, and
                ' Debug=True is saved along with a Version line.
                Form.mnuDebugOn.PerformClick()
                Assert.True(Form.mnuDebugOn.Checked)
                Assert.False(Form.mnuDebugOff.Checked)
                Assert.Contains("Debug=True" & vbCrLf, IniText())
                Assert.Contains("Version=", IniText())
                Broadcast(Sample("contactinfo"))
                Assert.True(PumpUntil(Function() Peer.Posts.Count = 2))
            End Sub)
            ' The trace is read after the form closes. It must hold the raw UDP message, the ADIF
            ' record and the upload reply, but never the password.
            Dim Trace As String = File.ReadAllText(AppFile("DebugLog.txt"))
            Assert.Contains("UDP Message from N1MM = ", Trace)
            Assert.Contains("Log Record  ->  = <CALL:6>DL1ABC", Trace)
            Assert.Contains("ClubLog RT Upload Returned  ->  = OK", Trace)
            Assert.DoesNotContain("secret", Trace)
            ' A third form must start with debug on, loaded from the ini, before it is switched
            ' off and False is saved.
            WithForm(Sub(Form)
                Assert.True(Form.mnuDebugOn.Checked)
                Form.mnuDebugOff.PerformClick()
                Assert.Contains("Debug=False" & vbCrLf, IniText())
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsStoreReplacesAddsAndKeeps()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ' Alpha=9 sits in a separate [Other] section, so the writes must not touch it.
            ResetFiles("Alpha=1", "Beta=2", "UpdateURL=" & Peer.Url & "/files", "[Other]", "Alpha=9")
            WithForm(Sub(Form)
                ' Alpha is replaced in place, Gamma is added at the end of [Settings] (before
                ' [Other]), and Beta keeps its key with an empty value.
                Form.SaveSettings("Alpha", "3")
                Form.SaveSettings("Gamma", "4")
                Form.SaveSettings("Beta", "")
                Assert.StartsWith("[Settings]" & vbCrLf & "Alpha=3" & vbCrLf & "Beta=" & vbCrLf, IniText())
                Assert.EndsWith("Gamma=4" & vbCrLf & "[Other]" & vbCrLf & "Alpha=9" & vbCrLf, IniText())
                ' GetSettings reads Alpha from [Settings] rather than [Other], and returns the
                ' default both for an empty value (Beta) and for a missing key (Delta).
                Assert.Equal("3", Form.GetSettings("Alpha", "0"))
                Assert.Equal("default", Form.GetSettings("Beta", "default"))
                Assert.Equal("default", Form.GetSettings("Delta", "default"))
            End Sub)
        End Using
    End Sub

End Class
