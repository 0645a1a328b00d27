' Declares the main window's menus, timer, background worker, status bar and tab page controls as
' WithEvents fields of a partial form class. Because they are WithEvents, any procedure with a
' Handles clause naming one of them receives its events. The class holds no logic of its own.
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning a new object to a WithEvents field detaches Handles-bound handlers from the old
    ''' instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenErrorLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearErrorLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewNonUploaded As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugOff As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers may touch controls
    ''' directly but block the window while they run.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' DoWork runs on a thread-pool thread and must not touch controls. ProgressChanged and
    ''' RunWorkerCompleted come back through the synchronization context of the thread that called
    ''' RunWorkerAsync.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As BackgroundWorker
    ''' <summary>
    ''' These two status bar items are Public while the other fields are Friend, so code outside the
    ''' assembly can reach them.
    ''' </summary>
    Public WithEvents UploadProgressBar As ToolStripProgressBar
    Public WithEvents UploadProgressbartext As ToolStripStatusLabel
    Friend WithEvents SettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UploadTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuSingleUploadMethod As ToolStripMenuItem
    Friend WithEvents mnuBatchUploadMethod As ToolStripMenuItem
    Friend WithEvents mnuBatchUpload25 As ToolStripMenuItem
    Friend WithEvents mnuBatchUpload50 As ToolStripMenuItem
    Friend WithEvents mnuBatchUpload100 As ToolStripMenuItem
    Friend WithEvents mnuShowResults As ToolStripMenuItem
    Friend WithEvents ClubLog As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdProcessandUpload As Button
    Friend WithEvents cmdBrowseforUploadADIF As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents txtUploadADIFPathClubLog As TextBox
    Friend WithEvents fraClubLog As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtClubLogPassword As TextBox
    Friend WithEvents txtClubLogCallsign As TextBox
    Friend WithEvents txtClubLogEmailAddress As TextBox
    Friend WithEvents WebsiteUpload As TabPage
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents txtResult As TextBox
    Friend WithEvents Button_start As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents txtIPAddress As TextBox
    Friend WithEvents txtPort As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cmdReset As Button
    Friend WithEvents txtTotalQSOUploaded As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtBundlesUploaded As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtQsosBundled As TextBox
    Friend WithEvents Label8 As Label
    ''' <summary>
    ''' CheckedChanged fires whenever Checked changes, including when code sets it.
    ''' </summary>
    Friend WithEvents chkEnableClublogAuto As CheckBox
End Class
