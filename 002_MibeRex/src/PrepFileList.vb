''' <summary>
''' Holds a prep name with its file name and an existence flag.
''' </summary>
Public Class PrepFileList
    Public Prep As String
    Public PrepFileName As String
    Public PrepFileExist As Boolean
End Class
