''' <summary>
''' Carries the same eight string fields as BatchList plus PrepYearMonthDay, without a delimiter
''' attribute; ToSearchString concatenates only those eight fields, without separators, so
''' PrepYearMonthDay never takes part in search matching.
''' </summary>
Public Class BatchReportData
    Public RecordNumber As String
    Public ClientName As String
    Public Phone As String
    Public Email As String
    Public Preparer As String
    Public PriorApptDate As String
    Public CurrentApptDate As String
    Public ApptTime As String
    Public PrepYearMonthDay As String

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
