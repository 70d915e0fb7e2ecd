''' <summary>
''' Holds a decimal value and a name, both set together by the constructor and both readable and
''' writable through properties; the shown code adds no behavior beyond storing them.
''' </summary>
Public Class ComboTextValue
    Private mValueText As Decimal
    Private mName As String

    Public Sub New(ByVal ValueText As Decimal, ByVal name As String)
        Me.mValueText = ValueText
        Me.mName = name
    End Sub
    Public Property ValueText() As Decimal
        Get
            Return Me.mValueText
        End Get
        Set(ByVal value As Decimal)
            Me.mValueText = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property
End Class
