''' <summary>
''' Holds a display text, a path and an encSSN string, set by the constructor in that order.
''' ToString returns only Text, so a list control or string conversion shows that text while Path
''' and encSSN travel with the item unseen; if Text is Nothing, ToString returns Nothing.
''' </summary>
Public Class WhichClientCMBItem
    Private pText As String
    Private pPath As String
    Private pEncSSN As String

    Public Property Text As String
        Get
            Return pText
        End Get
        Set(ByVal value As String)
            pText = value
        End Set
    End Property

    Public Property Path As String
        Get
            Return pPath
        End Get
        Set(ByVal value As String)
            pPath = value
        End Set
    End Property

    Public Property encSSN As String
        Get
            Return pEncSSN
        End Get
        Set(ByVal value As String)
            pEncSSN = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Sub New(ByVal cFName As String, ByVal cFPath As String, ByVal cEncSSN As String)
        Text = cFName
        Path = cFPath
        encSSN = cEncSSN
    End Sub
End Class
