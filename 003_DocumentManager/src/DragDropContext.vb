''' <summary>
''' A context menu that also carries a collection of file paths and a destination tree node, held in
''' two fields behind plain properties. The two-argument constructor fills both at once; the
''' parameterless one leaves both Nothing until the properties are set.
''' </summary>
Public Class DragDropContext
    Inherits System.Windows.Forms.ContextMenuStrip

    Dim tSC As System.Collections.Specialized.StringCollection
    Dim destNode As TreeNode

    Public Property destinationNode() As TreeNode
        Get
            Return destNode
        End Get
        Set(ByVal Value As TreeNode)
            destNode = Value
        End Set
    End Property

    Public Property files() As System.Collections.Specialized.StringCollection
        Get
            Return tSC
        End Get
        Set(ByVal Value As System.Collections.Specialized.StringCollection)
            tSC = Value
        End Set
    End Property

    Public Sub New()
        'nothing to do yet.
    End Sub

    Public Sub New(ByVal strColParam As System.Collections.Specialized.StringCollection, ByVal treeNodeParam As TreeNode)
        files = strColParam
        destinationNode = treeNodeParam

    End Sub

End Class
