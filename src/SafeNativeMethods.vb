Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Shared program state and the settings store. ReadIni and writeIni keep plain "Key=Value" lines
''' under "[Section]" headers, as the Windows profile calls do.
''' </summary>
Module SafeNativeMethods

    Public DebugEnabled As Boolean
    Public Done As Boolean
    Public UDPPort As Integer
    Public DebugLogFilename As String
    Public NonUploadedQsosLogFilename As String
    Public Const INT_PORT_MAX As Integer = 65536

    <StructLayout(LayoutKind.Sequential)>
    Public Structure FLASHWINFO
        Public cbSize As Integer
        Public hwnd As IntPtr
        Public dwFlags As Integer
        Public uCount As Integer
        Public dwTimeout As Integer
    End Structure

    ''' <summary>
    ''' Returns the value of Key in Section, or Default when the file, section or key is missing.
    ''' </summary>
    Public Function ReadIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal [Default] As String) As String
        If Len(FileName) = 0 OrElse Not File.Exists(FileName) Then Return [Default]
        Dim Lines() As String = File.ReadAllLines(FileName)
        Dim KeyLine As Integer = FindKey(Lines, Section, Key, 0)
        If KeyLine < 0 Then Return [Default]
        Return Trim(Mid(Lines(KeyLine), InStr(Lines(KeyLine), "=") + 1))
    End Function

    ''' <summary>
    ''' Sets Key in Section to Value: an existing key is replaced in place, a missing key, section or
    ''' file is created, other lines are kept. With no file name nothing is written.
    ''' </summary>
    Public Sub writeIni(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Value As String)
        If Len(FileName) = 0 Then Exit Sub
        Dim Lines As New List(Of String)
        If File.Exists(FileName) Then Lines.AddRange(File.ReadAllLines(FileName))
        Dim SectionEnd As Integer
        Dim KeyLine As Integer = FindKey(Lines.ToArray, Section, Key, SectionEnd)
        If KeyLine >= 0 Then
            Lines(KeyLine) = Key & "=" & Value
        ElseIf SectionEnd >= 0 Then
            Lines.Insert(SectionEnd, Key & "=" & Value)
        Else
            Lines.Add("[" & Section & "]")
            Lines.Add(Key & "=" & Value)
        End If
        File.WriteAllText(FileName, String.Join(vbCrLf, Lines) & vbCrLf)
    End Sub

    ''' <summary>
    ''' Returns the line of Key in Section, or -1. SectionEnd is set to the line after the section's
    ''' last entry, or -1 when the section is missing.
    ''' </summary>
    Private Function FindKey(ByVal Lines() As String, ByVal Section As String, ByVal Key As String, ByRef SectionEnd As Integer) As Integer
        Dim InSection As Boolean = False
        SectionEnd = -1
        For i As Integer = 0 To Lines.Length - 1
            Dim TmpStr As String = Trim(Lines(i))
            If TmpStr.StartsWith("[") Then
                InSection = String.Equals(TmpStr, "[" & Section & "]", StringComparison.OrdinalIgnoreCase)
                If InSection Then SectionEnd = i + 1
            ElseIf InSection AndAlso Len(TmpStr) > 0 Then
                SectionEnd = i + 1
                If InStr(TmpStr, "=") > 0 AndAlso String.Equals(Trim(Split(TmpStr, "=")(0)), Key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function

End Module
