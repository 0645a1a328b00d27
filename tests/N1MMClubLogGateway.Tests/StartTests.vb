''' <summary>Start, About and the update check.</summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartWritesDefaultIniAndStartsListening()
        ' ResetFiles with no lines deletes the ini without writing one, so the form must write its
        ' own defaults.
        ResetFiles()
        Using Closer As New DialogCloser
            WithForm(Sub(Form)
                Assert.StartsWith("[Settings]" & vbCrLf & "ClubLogEmailAddress=Not Set" & vbCrLf, IniText())
                Assert.Contains("UDPPort=12060", IniText())
                Assert.Equal("STOP", Form.Button_start.Text)
                Assert.NotNull(Form.receivingUdpClient)
                ' The listener must be bound to the default port 12060.
                Assert.Equal(12060, CType(Form.receivingUdpClient.Client.LocalEndPoint, Net.IPEndPoint).Port)
            End Sub)
        End Using
    End Sub

    ''' <summary>The address is shared by every window of a process, so a first start needs a process of its own.</summary>
    <Fact>
    Public Sub FirstStartWithAnyAddressListens()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ' The program is run as its own mono process from the directory that holds samples,
            ' with an ini written there.
            Dim ProgramDir As String = Path.GetDirectoryName(SamplesDir)
            Dim Port As Integer = FreePort()
            ' Prepend puts the section header first; IPAddress=Any and a free port replace the
            ' default settings.
            File.WriteAllLines(Path.Combine(ProgramDir, "N1MM_ClubLog_Gateway.ini"), ClubLogSettings(Peer, "IPAddress=Any", "UDPPort=" & Port).Prepend("[Settings]"))
            Using Program = Process.Start(New ProcessStartInfo("mono", "N1MMClubLogGateway.exe") With {.WorkingDirectory = ProgramDir, .UseShellExecute = False})
                Try
                    ' A request reaching Peer shows the program has started; 30 seconds allows for
                    ' mono's start-up.
                    Assert.True(PumpUntil(Function() Peer.Requests.Count = 1, 30000))
                    Broadcast(Sample("contactinfo"), Port)
                    Assert.True(PumpUntil(Function() Peer.Posts.Count = 1, 10000))
                Finally
                    ' Kill sits in Finally so the process never outlives a failed assertion.
                    Program.Kill()
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        ' Every request gets 1.0.0, so the update check at start finds no update, as
        ' SameVersionSaysNoUpdate shows.
        Using Peer As New HttpPeer(Function(p, b) Tuple.Create(200, "1.0.0")), Closer As New DialogCloser
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                Form.mnuAbout.PerformClick()
                ' The expected version is the assembly's informational version attribute.
                Dim Version = GetType(N1MMClubLogGateway.frmMain).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyInformationalVersionAttribute), False)(0).InformationalVersion
                Assert.Contains("Version " & Version, Closer.Texts.Single)
                ' While the About form exists the port box is not checked; the other tests need it gone.
                N1MMClubLogGateway.My.MyProject.Forms.About = Nothing
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SameVersionSaysNoUpdate()
        Using Peer As New HttpPeer(Function(p, b) Tuple.Create(200, "1.0.0"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                ' A request with an empty body is recorded as the path plus a trailing space.
                Assert.Equal("/files/N1MM_ClubLogGatewayVer.txt ", Peer.Requests.Single)
                Assert.Equal("There is no Update available!", Form.Panel1.Text)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub NewerVersionOffersTheDownloadAndCloses()
        ' The server offers 9.9.9; Yes accepts the download, and the second dialog says the
        ' program will close.
        Using Peer As New HttpPeer(Function(p, b) Tuple.Create(200, "9.9.9")), Closer As New DialogCloser(DialogResult.Yes)
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            ' ShowForm is used instead of WithForm because the form is expected to close itself,
            ' which the test waits for.
            Dim Form = ShowForm()
            Assert.Contains("UPDATE Available", Closer.Texts(0))
            Assert.Contains("will close", Closer.Texts(1))
            Assert.True(PumpUntil(Function() Not Form.Visible))
        End Using
    End Sub

End Class
