' Maps one pipe-delimited FileHelpers row onto string fields, in declaration order, and flattens
' the row into one text for search matching.
Imports FileHelpers

<Global.FileHelpers.DelimitedRecordAttribute("|")> _
Public Class BatchList
    Public RecordNumber As String
    Public ClientName As String
    Public Phone As String
    Public Email As String
    Public Preparer As String
    Public PriorApptDate As String
    Public CurrentApptDate As String
    Public ApptTime As String

    ''' <summary>
    ''' Joins the fields without separators, so ClientName "Ann" followed by Phone "555" yields
    ''' "Ann555", and a match can cross field boundaries.
    ''' </summary>
    Public Function ToSearchString() As String
        ToSearchString = ""

        ToSearchString += RecordNumber
        ToSearchString += ClientName
        ToSearchString += Phone
        ToSearchString += Email
        ToSearchString += Preparer
        ToSearchString += PriorApptDate
        ToSearchString += CurrentApptDate
        ToSearchString += ApptTime

        Return ToSearchString
    End Function

End Class
