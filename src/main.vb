Option Strict Off
Option Explicit On


Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.ComponentModel
Imports System.IO

Partial Public Class frmMain
   Inherits System.Windows.Forms.Form


   Public Structure GrittyExchange
      Dim Word As String
      Dim Kind As String
      Dim Shift As String
      Dim Pos As Short
   End Structure


   Public Structure Element
      Dim Charactor As String
      Dim Newline As Boolean
      Dim MinProbability As Single
      Dim Weak As Boolean
      Dim DeleteCount As Integer
      Dim WordKind As String
   End Structure


   ''' <summary>
   ''' Mirrors txtWebsitePortNumber on every edit, so it always holds the last text typed there.
   ''' </summary>
   Dim WebsiteUploadPort As String

   ''' <summary>
   ''' Record count of the ADIF file chosen in cmdBrowseforUploadADIF2_Click.
   ''' </summary>
   Dim NumWebUploadRecords As Integer
   ''' <summary>
   ''' Band selector read by both FixFrequency functions.
   ''' </summary>
   Public N1MMBand As String

   ''' <summary>
   ''' Inserts a decimal point into a digits-only frequency string, choosing the split by the band
   ''' held in N1MMBand. For example, band "14" and "1402500" give "14" &amp; "." &amp; "02500" =
   ''' "14.02500". Mid keeps at most five digits after the point. Any band not listed returns the
   ''' input unchanged.
   ''' </summary>
   Private Function FixFrequencyN1MM(ByVal frequency As String) As String

      Select Case N1MMBand
         Case "1.8", "3.5", "7"
            Return Microsoft.VisualBasic.Left(frequency, 1) & "." & Mid(frequency, 2, 5)
         Case "10", "14", "18", "21", "24", "28", "50"
            Return Microsoft.VisualBasic.Left(frequency, 2) & "." & Mid(frequency, 3, 5)
         Case "144", "222", "420"
            Return Microsoft.VisualBasic.Left(frequency, 3) & "." & Mid(frequency, 4, 5)
         Case Else
            Return frequency

      End Select
   End Function

   ''' <summary>
   ''' Same splitting as FixFrequencyN1MM, but the cases match band names such as "20" or "2" rather
   ''' than the "14"/"144" style. ConvertN1MMBand maps between the two styles. For example, with
   ''' N1MMBand "40", "7025000" becomes "7.02500".
   ''' </summary>
   Private Function FixFrequency(ByVal frequency As String) As String

      Select Case N1MMBand

         Case "160", "80", "40"
            Return Microsoft.VisualBasic.Left(frequency, 1) & "." & Mid(frequency, 2, 5)
         Case "30", "20", "17", "15", "12", "10", "6"
            Return Microsoft.VisualBasic.Left(frequency, 2) & "." & Mid(frequency, 3, 5)
         Case "2", "1.25", "70"
            Return Microsoft.VisualBasic.Left(frequency, 3) & "." & Mid(frequency, 4, 5)
         Case Else
            Return frequency

      End Select
   End Function

   Dim Quote As String
   Dim ErrorLogExistsFlag As Boolean
   Dim PrevCharWasNewline As Boolean
   Dim NonNewlineCount As Integer
   Dim theMessage As String
   Dim LastErrorDescription As String
   ''' <summary>
   ''' Must run before any UDP data arrives, because it creates the 65 BufferedMessage slots
   ''' (indices 0 through 64) that UDPDataArrival and DequeueMessages index directly. It also resets
   ''' both ring pointers to 0 and clears the re-entrancy flag. Any exception is only printed to the
   ''' debug output.
   ''' </summary>
   Public Sub Initialize()


      Try

         Quote = """"

         ErrorLogExistsFlag = False
         PrevCharWasNewline = False
         NonNewlineCount = 0


         Dim i As Integer
         ' MessageBufferArray is declared with upper bound 64, so this loop fills every element. A
         ' slot whose Valid is False is free for the producer to write.
         For i = 0 To 64
            MessageBufferArray(i) = New BufferedMessage
            MessageBufferArray(i).Data = ""
            MessageBufferArray(i).Valid = False
         Next
         MessageBufferInPtr = 0
         MessageBufferOutPtr = 0
         DequeueinProgress = False
         LastErrorDescription = "Error"
         theMessage = ""

      Catch Ex As Exception
         Debug.Print("Error in Initialize" & Ex.Message)
      End Try

   End Sub

   ''' <summary>
   ''' Strips one pair of enclosing double quotes, only when both the first and last characters are
   ''' quotes. For example, "abc" wrapped in quotes returns abc, and a bare pair of quotes returns
   ''' an empty string. Input shorter than two characters, or not quoted at both ends, is returned
   ''' as is. Any exception yields an empty string.
   ''' </summary>
   Public Function DeQuote(ByVal theComponent As String) As String

      Try
         DeQuote = theComponent
         If Len(theComponent) < 2 Then
            Exit Function
         End If
         If Mid(theComponent, 1, 1) = Quote Then
            If Mid(theComponent, Len(theComponent), 1) = Quote Then
               ' A length of exactly 2 here means the text is just two quote marks, so nothing
               ' lies between them.
               If Len(theComponent) < 3 Then
                  DeQuote = ""
                  Exit Function
               Else
                  DeQuote = Mid(theComponent, 2, Len(theComponent) - 2)
               End If
            End If
         End If


      Catch ex As Exception
         DeQuote = ""
      End Try


   End Function

   ''' <summary>
   ''' Single entry point through which DequeueMessages hands each queued string to
   ''' ProcessIncomingMessage.
   ''' </summary>
   Public Sub ParseMessage(ByVal NewMessage As String)

      ProcessIncomingMessage(NewMessage)

   End Sub

   ''' <summary>
   ''' Producer side of the ring buffer. It stores the message in the slot at MessageBufferInPtr and
   ''' marks that slot Valid. It advances the pointer and arms DequeueTimer with a 1 ms interval. If
   ''' the slot is still Valid, the consumer has not reached it yet, so the new message is dropped
   ''' with only a debug print.
   ''' </summary>
   Public Sub UDPDataArrival(ByVal theMessage As String)
      Try

         'Write the string to the buffer
         If MessageBufferArray(MessageBufferInPtr).Valid Then
            Debug.Print("Buffer over run")
         Else

            MessageBufferArray(MessageBufferInPtr).Data = theMessage
            MessageBufferArray(MessageBufferInPtr).Valid = True
            MessageBufferInPtr = MessageBufferInPtr + 1
            If MessageBufferInPtr > 64 Then
               MessageBufferInPtr = 1
            End If
            ' The message is not parsed inside this call. Setting Interval before Enabled arms the
            ' timer for its earliest tick.
            DequeueTimer.Interval = 1
            DequeueTimer.Enabled = True
            Application.DoEvents()

         End If


      Catch ex As Exception
         Debug.Print("Error UDP Arrival" & ex.Message)
      End Try




   End Sub

   ''' <summary>
   ''' Consumer side of the ring buffer. It parses slots in order from MessageBufferOutPtr until it
   ''' reaches one not marked Valid, then enables DequeueBackupTimer.
   ''' </summary>
   Public Sub DequeueMessages()
      Try
         ' Application.DoEvents inside the loop can dispatch other pending events. A call made
         ' while a drain is running returns here at once, so two loops never move
         ' MessageBufferOutPtr together.
         If DequeueinProgress Then
            Exit Sub
         End If
         DequeueinProgress = True

         Do While MessageBufferArray(MessageBufferOutPtr).Valid
            ParseMessage(MessageBufferArray(MessageBufferOutPtr).Data)
            ' Valid is cleared only after parsing finishes. The producer therefore cannot
            ' overwrite a slot whose data is still being handled.
            MessageBufferArray(MessageBufferOutPtr).Valid = False
            MessageBufferOutPtr = MessageBufferOutPtr + 1
            If MessageBufferOutPtr > 64 Then
               MessageBufferOutPtr = 1
            End If
            Application.DoEvents()
         Loop

         DequeueinProgress = False
         DequeueBackupTimer.Enabled = True

      Catch ex As Exception
         ' If ParseMessage throws, this slot keeps Valid set and the pointer does not move, so the
         ' next drain retries the same message. Resetting the flag lets that next drain start.
         DequeueinProgress = False
      End Try

   End Sub

   Private Sub frmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

      Debug.Print(Me.Height & "    " & Me.Width)

   End Sub

   ''' <summary>
   ''' Toggles the setup tab on mouse-down and sets the form height to 455 when closed or 845 when
   ''' open. LoadSetupSettings is called only when opening, so the controls are refreshed each time
   ''' the tab is shown.
   ''' </summary>
   Private Sub btnShowSetup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnShowSetup.MouseDown
      If SetupTab.Visible = True Then
         btnShowSetup.Text = "Open Setup"
         SetupTab.Visible = False
         Me.Height = 455
      Else

         btnShowSetup.Text = "Close Setup"
         SetupTab.Visible = True
         Me.Height = 845
         LoadSetupSettings()

      End If
   End Sub

   ''' <summary>
   ''' Each of these TextChanged handlers writes to the settings on every keystroke. The stored
   ''' value is therefore whatever text the box holds at that moment.
   ''' </summary>
   Private Sub txtWebUploadScriptPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebUploadScriptPath.TextChanged
      SaveSettings("WebsiteUploadScriptPath", txtWebUploadScriptPath.Text, False)
   End Sub

   Private Sub txtWebScriptFileNamefield_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebScriptFileNamefield.TextChanged
      SaveSettings("WebsiteUploadScriptFieldName", txtWebScriptFileNamefield.Text, False)
   End Sub

   Private Sub txtWebsitePortNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebsitePortNumber.TextChanged
      SaveSettings("WebsitePortNumber", txtWebsitePortNumber.Text, False)
      WebsiteUploadPort = txtWebsitePortNumber.Text

   End Sub

   ''' <summary>
   ''' The checkbox state is saved as the text "True" or "False". The state also enables or disables
   ''' the password box, the password-field-name box and their two labels together.
   ''' </summary>
   Private Sub chkWebsitePasswordProtected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWebsitePasswordProtected.CheckedChanged

      If chkWebsitePasswordProtected.Checked = False Then
         SaveSettings("WebsiteUploadPasswordProtected", "False", False)
         Label15.Enabled = False
         Label14.Enabled = False
         txtWebsiteUploadPassword.Enabled = False
         txtWebsiteScriptPasswordName.Enabled = False
      Else
         SaveSettings("WebsiteUploadPasswordProtected", "True", False)
         Label15.Enabled = True
         Label14.Enabled = True
         txtWebsiteUploadPassword.Enabled = True
         txtWebsiteScriptPasswordName.Enabled = True
      End If

   End Sub

   Private Sub txtWebsiteUploadPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebsiteUploadPassword.TextChanged
      SaveSettings("WebsiteUploadPassword", txtWebsiteUploadPassword.Text, False)
   End Sub

   Private Sub txtWebsiteScriptPasswordName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebsiteScriptPasswordName.TextChanged
      SaveSettings("WebsiteScriptPasswordName", txtWebsiteScriptPasswordName.Text, False)
   End Sub

    ''' <summary>
    ''' Lets the user pick an ADIF file, puts its path in txtWebsiteUploadFilePath and immediately
    ''' counts its records into NumWebUploadRecords. Cancelling the dialog or returning an empty
    ''' name leaves both unchanged.
    ''' </summary>
    Private Sub cmdBrowseforUploadADIF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseforUploadADIF2.Click
      Try
         With OpenFileDialog1
            .Title = "Select ADIF file to Process Path"
            .InitialDirectory = AppPath
            .Filter = "ADIF (*.adi) | *.adi|All files (*.*)|*.*"
            .FileName = ""
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
               If Len(.FileName) = 0 Then
                  Exit Sub
               End If

               txtWebsiteUploadFilePath.Text = .FileName
               NumWebUploadRecords = CountnumRecordsinFile(txtWebsiteUploadFilePath.Text, False)
            End If

         End With
      Catch
         ErrorLog("Error - cmbBrowseforUploadADIF2_Click", Err.Description & "   " & Err.Erl)
    End Try
   End Sub

   ''' <summary>
   ''' Reads the whole file as one string and counts ADIF records with a regex. The lookahead makes
   ''' each match start at a "&lt;CALL" tag, and the lazy .+? stops at the first following
   ''' "&lt;EOR&gt;". For example, "&lt;CALL:5&gt;AB1CD&lt;BAND:3&gt;20m&lt;EOR&gt;" repeated twice
   ''' gives 2. IgnoreCase accepts lower-case tags, and Singleline lets a record span line breaks.
   ''' </summary>
   Function CountnumRecordsinFile(ByVal filename As String, Optional ByVal CLTest As Boolean = False) As Long

      Try

         Select Case CLTest

            Case False


               If SafeNativeMethods.DebugEnabled = True Then SaveSettings("CountnumRecordsinFile Start-False", filename, True)
               Dim allLines As String = System.IO.File.ReadAllText(filename)
               Dim newMatches As MatchCollection
               newMatches = Regex.Matches(allLines, "(?=<CALL).+?(<EOR>)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

               CountnumRecordsinFile = newMatches.Count

               If SafeNativeMethods.DebugEnabled = True Then SaveSettings("CountnumRecordsinFile Finish Records processed", Str(CountnumRecordsinFile), True)

            ' This branch counts exactly as the False branch does. CLTest only changes the label
            ' written to the debug settings entries.
            Case True


               If SafeNativeMethods.DebugEnabled = True Then SaveSettings("CountnumRecordsinFile Start-True", filename, True)
               Dim allLines As String = System.IO.File.ReadAllText(filename)
               Dim newMatches As MatchCollection
               newMatches = Regex.Matches(allLines, "(?=<CALL).+?(<EOR>)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

               CountnumRecordsinFile = newMatches.Count

               If SafeNativeMethods.DebugEnabled = True Then SaveSettings("CountnumRecordsinFile Finish Records processed ClubLogRealTimeCheck", Str(CountnumRecordsinFile), True)


            Case Else

               CountnumRecordsinFile = 0
         End Select
      Catch ex As Exception
         ' A missing or unreadable file is logged with its stack trace, and the method returns 0.
         Call ErrorLog("Error- Main.CountnumRecordsinFile", ex.Message & vbCrLf & ex.StackTrace)
         CountnumRecordsinFile = 0
      End Try
   End Function

   Friend WithEvents DequeueBackupTimer As System.Windows.Forms.Timer
   Friend WithEvents DequeueTimer As System.Windows.Forms.Timer
   Dim DequeueinProgress As Boolean
   ''' <summary>
   ''' Shared ring buffer of 65 slots, written by UDPDataArrival and read by DequeueMessages. Each
   ''' slot's Valid flag marks whether it holds unread data.
   ''' </summary>
   Dim MessageBufferArray(64) As BufferedMessage
   Dim MessageBufferOutPtr As Integer
   Dim MessageBufferInPtr As Integer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SetupTab As System.Windows.Forms.TabControl
   Friend WithEvents txtWebScriptFileNamefield As System.Windows.Forms.TextBox
    Friend WithEvents txtWebUploadScriptPath As System.Windows.Forms.TextBox
    Friend WithEvents txtWebsitePortNumber As System.Windows.Forms.TextBox
   Friend WithEvents txtWebsiteScriptPasswordName As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtWebsiteUploadPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkWebsitePasswordProtected As System.Windows.Forms.CheckBox
    Friend WithEvents txtWebsiteUploadFilePath As System.Windows.Forms.TextBox
   Friend WithEvents btnShowSetup As System.Windows.Forms.Button

   ''' <summary>
   ''' Reads the window's current rectangle and passes it back to Common.SetWindowPos unchanged, so
   ''' only the z-order argument differs between the two branches. State is also recorded in
   ''' Common.SetFormonTop.
   ''' </summary>
   Sub SetonTop(ByVal State As Boolean, ByVal hwnd As Long)
      On Error GoTo Oops
      Dim crect As Common.RECT
      Dim crect2 As Common.RECT
      Common.SetFormonTop = State
      Call Common.GetWindowRect(hwnd, crect)
      Call Common.CopyRect(crect2, crect)

      Select Case State
         Case False
            ' Width and height are computed as Right minus Left and Bottom minus Top from the
            ' copied rectangle.
            Common.SetWindowPos(hwnd, New IntPtr(-2), crect2.Left, crect2.Top, crect2.Right - crect2.Left, crect2.Bottom - crect2.Top, &H43)
         Case True
            Common.SetWindowPos(hwnd, New IntPtr(-1), crect2.Left, crect2.Top, crect2.Right - crect2.Left, crect2.Bottom - crect2.Top, &H43)
      End Select

      Exit Sub

Oops:
      ErrorLog("Error - frm.Main.SetonTop", Err.Description)
   End Sub

    ''' <summary>
    ''' Maps a band in the "14"/"144" style to the "20"/"2" style used by FixFrequency. For example,
    ''' "7" returns "40" and "420" returns "70".
    ''' </summary>
    Function ConvertN1MMBand(ByVal Bnd As String) As String
        Select Case Bnd
            Case "1.8"
                Return "160"
            Case "3.5"
                Return "80"
            Case "7"
                Return "40"
            Case "10"
                Return "30"
            Case "14"
                Return "20"
            Case "18"
                Return "17"
            Case "21"
                Return "15"
            Case "24"
                Return "12"
            Case "28"
                Return "10"
            Case "50"
                Return "6"
            Case "144"
                Return "2"
            Case "222"
                Return "1.25"
            Case "420"
                Return "70"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Fetches a text file from the UpdateURL setting and reads its first line as the latest
    ''' version. It compares that with this application's version. If the fetched version is newer
    ''' and the user agrees twice, it opens the installer URL and closes the form.
    ''' </summary>
    Sub CheckforUpdate()
        Try
            Dim CurrentVersion As String
            Dim NewVersion As String
            Dim answer As Integer

            Dim UpdateUrl As String = GetSettings("UpdateURL", "http://www.updates.example/files") & "/N1MM_ClubLogGatewayVer.txt"


            CurrentVersion = Application.ProductVersion
            CurrentVersion = Trim(Replace(CurrentVersion, ".", ""))

            Dim wc As New System.Net.WebClient
            Dim sr As System.IO.StreamReader
            ' The reader and WebClient are closed in Finally, so they are released even if
            ' ReadLine throws.
            sr = New System.IO.StreamReader(wc.OpenRead(UpdateUrl))
            Try
                NewVersion = sr.ReadLine
            Finally
                sr.Close()
                wc.Dispose()
            End Try

            ' A first line that is not numeric after removing dots is treated as "no update".
            NewVersion = Trim(Replace(NewVersion, ".", ""))

            'Perform simple version check.
            If Val(NewVersion) <= Val(CurrentVersion) Or IsNumeric(NewVersion) = False Then
                Panel1.Text = "There is no Update available!"

            Else
                answer = MsgBox("      There is an UPDATE Available!" & vbCr & "Would you like to download the update now?", MsgBoxStyle.YesNo, "UPDATE AVAILABLE!")


                If answer = vbYes Then

                    answer = MsgBox("After this update downloads, This application" & vbCr & "will close so you can install the update..", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, "Download Update")


                    ' The prompt offers OK or Cancel, so any answer other than Cancel proceeds to
                    ' the download.
                    If answer <> vbCancel Then

                        SafeNativeMethods.ShellExecuteA(Me.Handle, "open", GetSettings("UpdateURL", "http://www.updates.example/files") & "/N1MM_ClubLogGateway.msi", "", "", 1)
                        Me.Close()

                    End If


                End If


            End If
      Catch ex As Exception
         ' Error number 5 is reported to the user as "no update" rather than written to the error
         ' log.
         If Err.Number = 5 Then
            MsgBox("There is no Update available!")
            Exit Sub
         End If
            ErrorLog("Error - About.CheckforUpdate", Err.Description)
        End Try

    End Sub

End Class


''' <summary>
''' One ring-buffer slot that pairs a received message string with a flag saying it has not yet been
''' consumed.
''' </summary>
Public Class BufferedMessage
   Public Sub New()
      Data = ""
      Valid = False
   End Sub

   Public Property Data As String
   Public Property Valid As Boolean

End Class
