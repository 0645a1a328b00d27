''' <summary>The Error Log menu, the error flash, and ErrorLog itself.</summary>
Public Class ErrorLogTests

    <Fact>
    Public Sub ErrorLogMenuFollowsTheLogFilesAndClears()
        ' Every request the program makes to Peer is recorded; ClubLogReply answers the update
        ' check (paths ending in .txt) with 1.0.0 and anything else with 200 OK.
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ' ResetFiles deletes the program's files and writes an ini holding only UpdateURL, so
            ' the update check goes to Peer.
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            ' With neither ErrorLog.txt nor NotUploadedQsosLog.adi present at start, the Error
            ' menu stays hidden and the flash timer stays off.
            WithForm(Sub(Form)
                Assert.False(Form.mnuError.Visible)
                Assert.False(Form.Timer1.Enabled)
            End Sub)
            ' Both files are written between the two form lifetimes, so the second form finds them
            ' when it starts.
            File.WriteAllText(AppFile("ErrorLog.txt"), "entry")
            File.WriteAllText(AppFile("NotUploadedQsosLog.adi"), "record")
            WithForm(Sub(Form)
                Assert.True(Form.mnuError.Visible)
                Assert.True(Form.Timer1.Enabled)
                ' Clearing deletes only ErrorLog.txt; the unsent-QSO file survives, yet the menu
                ' is expected to hide and the panel text to be blanked.
                Form.mnuClearErrorLog.PerformClick()
                Assert.False(File.Exists(AppFile("ErrorLog.txt")))
                Assert.True(File.Exists(AppFile("NotUploadedQsosLog.adi")))
                Assert.False(Form.mnuError.Visible)
                Assert.Equal("", Form.Panel1.Text)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorLogCreatesTheFileThenAppends()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                Form.ErrorLog("First title", "first detail")
                Form.ErrorLog("Second title", "second detail")
                Dim Text As String = File.ReadAllText(AppFile("ErrorLog.txt"))
                ' (?s) lets .* span line breaks. Each entry starts with a dashed line and a line
                ' ending " - title", with the detail between the two Error Report markers. The
                ' second title following the first shows the file is appended to, not overwritten.
                Assert.Matches("(?s)^----------\r\n.* - First title\r\n =Error Report= \r\nfirst detail\r\n =Error Report End= \r\n.*----------\r\n.* - Second title\r\n", Text)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorLogThatCannotBeWrittenIsShown()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK")), Closer As New DialogCloser
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                ' FileShare.None holds ErrorLog.txt exclusively, so the write inside ErrorLog
                ' fails while the lock lives.
                Using Lock As New FileStream(AppFile("ErrorLog.txt"), FileMode.Create, FileAccess.ReadWrite, FileShare.None)
                    Form.ErrorLog("Club Log Error Message Returned", "detail")
                End Using
                ' Single also proves that exactly one dialog opened for the failed write.
                Assert.Contains("Error Writing to Log File.", Closer.Texts.Single)
            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorFlashesUntilTheFormIsClicked()
        Using Peer As New HttpPeer(ClubLogReply(200, "OK"))
            ResetFiles("UpdateURL=" & Peer.Url & "/files")
            WithForm(Sub(Form)
                Form.ErrorLog("Club Log Error Message Returned", "detail")
                Dim Logged As String = File.ReadAllText(AppFile("ErrorLog.txt"))
                Assert.True(Form.Timer1.Enabled)
                ' Raise calls the protected OnTick directly, so one flash step runs without
                ' waiting for the timer interval.
                Raise(Form.Timer1, "OnTick", EventArgs.Empty)
                Assert.Equal("Error information has been written to ErrorLog file!!", Form.Panel1.Text)
                ' A click on the form is expected to stop the flash; the log must be byte-for-byte
                ' unchanged, so the click adds no entry.
                Raise(Form, "OnClick", EventArgs.Empty)
                Assert.False(Form.Timer1.Enabled)
                Assert.Equal(Logged, File.ReadAllText(AppFile("ErrorLog.txt")))
            End Sub)
        End Using
    End Sub

End Class
