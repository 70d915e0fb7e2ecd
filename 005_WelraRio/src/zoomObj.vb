''' <summary>
''' Pairs a piece of text with a floating-point zoom factor, both set by the constructor and kept as
''' given in read-write properties.
''' </summary>
Public Class zoomObj
    Sub New(ByVal inText As String, ByVal inFactor As Double)
        Text = inText
        Factor = inFactor
    End Sub

    Private pText As String
    Public Property Text() As String
        Get
            Return pText
        End Get
        Set(ByVal value As String)
            pText = value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made, so a zero or negative factor is stored unchanged.
    ''' </summary>
    Private pFactor As Double
    Public Property Factor() As Double
        Get
            Return pFactor
        End Get
        Set(ByVal value As Double)
            pFactor = value
        End Set
    End Property

End Class
