''' <summary>
''' Holds a display name, a path and an encSSN value for one selectable entry, all three set by the
''' constructor through the properties. ToString returns only Text, so any control that shows items
''' through ToString displays the name while Path and encSSN stay on the selected object.
''' </summary>
Public Class WhichClientCMBItem
    Private pText As String
    Private pPath As String
    Private pEncSSN As String

    Property Text As String
        Get
            Return pText
        End Get
        Set(value As String)
            pText = value
        End Set
    End Property

    Property Path As String
        Get
            Return pPath
        End Get
        Set(value As String)
            pPath = value
        End Set
    End Property

    Property encSSN As String
        Get
            Return pEncSSN
        End Get
        Set(value As String)
            pEncSSN = value
        End Set
    End Property

    Overrides Function toString() As String
        Return Text
    End Function

    Sub New(cFName As String, cFPath As String, cEncSSN As String)
        Me.Text = cFName
        Me.Path = cFPath
        Me.encSSN = cEncSSN
    End Sub
End Class
