' Stand-in for the Windows shell calls (user32 FlashWindowEx, shell32 ShellExecuteA), which are
' not to be had outside Windows. FlashWindowEx does nothing and reports success; ShellExecuteA
' hands the file or address to xdg-open.

Partial Module SafeNativeMethods

    Public Function FlashWindowEx(ByRef pwfi As FLASHWINFO) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Opens lpFile with xdg-open and returns 33: ShellExecute returns a value above 32 on success.
    ''' </summary>
    Public Function ShellExecuteA(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Dim StartInfo As New ProcessStartInfo("xdg-open", """" & lpFile & """")
        StartInfo.UseShellExecute = False
        Process.Start(StartInfo)
        Return 33
    End Function

End Module
