''' <summary>
''' Holds the text shown in one cell and that cell's row and column.
''' </summary>
Public Class PrepTablePosition
    Public DisplayText As String
    Public Row As Integer
    Public Column As Integer
End Class
