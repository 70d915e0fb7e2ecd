Imports FileHelpers

<FixedLengthRecord()> Public Class BatchSettings

    <FieldFixedLength(1)> Public MasterCode As String
    <FieldFixedLength(1)> Public RunBefore As String
    ''' <summary>
    ''' Right-trimmed, so "C " reads back as "C".
    ''' </summary>
    <FieldFixedLength(2), FieldTrim(TrimMode.Right)> Public drive As String

    ''' <summary>
    ''' Must match MM/dd/yyyy exactly, which fills all ten columns.
    ''' </summary>
    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")> Public startDate As Date
    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")> Public endDate As Date

    <FieldFixedLength(1)> Public Monday As String
    <FieldFixedLength(1)> Public Tuesday As String
    <FieldFixedLength(1)> Public Wednesday As String
    <FieldFixedLength(1)> Public Thursday As String
    <FieldFixedLength(1)> Public Friday As String
    <FieldFixedLength(1)> Public Saturday As String
    <FieldFixedLength(1)> Public Sunday As String
    <FieldFixedLength(1)> Public RollForward As String
    <FieldFixedLength(1)> Public RollBack As String
    <FieldFixedLength(1)> Public KeepDay As String

    <FieldFixedLength(1)> Public KeepDates As String

    ''' <summary>
    ''' Stores decimals as whole hundredths in text.
    ''' </summary>
    Friend Class TwoDecimalConverter
        Inherits ConverterBase

        'String to Field
        Public Overrides Function StringToField(ByVal from As String) As Object
            Dim val As Decimal = Convert.ToDecimal(from)
            ' "1234" becomes 12.34.
            Return val / 100
        End Function

        'Field to String
        Public Overrides Function FieldToString(ByVal from As Object) As String
            Dim val As Decimal = CType(from, Decimal)
            ' 12.34 becomes "1234"; extra digits are rounded away.
            Return (Math.Round(val * 100)).ToString()
        End Function

    End Class
End Class

<FixedLengthRecord()>
Public Class ExclusionList

    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")> Public theDate As Date
    ''' <summary>
    ''' Right-trimmed, so "Monday    " reads back as "Monday".
    ''' </summary>
    <FieldFixedLength(10), FieldTrim(TrimMode.Right)> Public DayOfWeek As String
    <FieldFixedLength(100), FieldTrim(TrimMode.Right)> Public Description As String

End Class
