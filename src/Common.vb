''' <summary>
''' Window placement calls used by SetonTop, and the reply text of the last multipart upload.
''' </summary>
Module Common

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public SetFormonTop As Boolean

    ''' <summary>
    ''' The HTTP status code, a space and the reply body, set by MultipartForm.sendFile.
    ''' </summary>
    Public ResponseStr As String

    Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Long, ByRef lpRect As RECT) As Integer
    Declare Function CopyRect Lib "user32" (ByRef lpDestRect As RECT, ByRef lpSourceRect As RECT) As Integer
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Long, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

End Module
