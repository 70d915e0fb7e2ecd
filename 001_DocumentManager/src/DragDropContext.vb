' A context menu that carries a list of dropped file paths and the tree node they were dropped on,
' so its menu handlers can act on that drop.
Imports System.ServiceModel
Imports DocumentManager.PortalService

Public Class DragDropContext
    Inherits ContextMenuStrip
    Private tSC As Specialized.StringCollection
    Private destNode As TreeNode

    Public Property destinationNode() As TreeNode
        Get
            Return destNode
        End Get
        Set(ByVal value As TreeNode)
            destNode = value
        End Set
    End Property

    Public Property files() As Specialized.StringCollection
        Get
            Return tSC
        End Get
        Set(ByVal value As Specialized.StringCollection)
            tSC = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets both values through the properties; with the parameterless constructor they stay
    ''' Nothing until assigned.
    ''' </summary>
    Public Sub New(ByVal strColParam As Specialized.StringCollection, ByVal treeNodeParam As TreeNode)
        files = strColParam
        destinationNode = treeNodeParam
    End Sub
End Class
