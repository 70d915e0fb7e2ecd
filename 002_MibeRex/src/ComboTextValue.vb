''' <summary>
''' Pairs a Decimal value with a text name. The constructor sets both, and either can be changed
''' later through its read/write property.
''' </summary>
Public Class ComboTextValue
    Public Sub New(ValueText As Decimal, name As String)
        mValueText = ValueText
        mName = name
    End Sub
    Private mValueText As Decimal
    Public Property ValueText As Decimal
        Get
            Return mValueText
        End Get
        Set(value As Decimal)
            mValueText = value
        End Set
    End Property
    Private mName As String

    Public Property Name As String
        Get
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
End Class
