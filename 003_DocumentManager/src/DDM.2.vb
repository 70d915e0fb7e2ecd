' Wraps backing fields of the partial DDM form in three properties: a read-only data directory
' path and two read-write names passed straight through to their fields, with no checks on the
' values set.
Imports System.IO
Imports System.IO.Directory
Imports Ionic.Zip
Imports System.Web
Imports System.Xml.Serialization
Partial Public Class DDM
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
    'pdataPath replaces dataPath 
    'pdataPath - The directory used for the active
    Public ReadOnly Property dataPath() As String
        Get
            ' Callers cannot set the path here; it changes only where other code assigns
            ' pdataPath.
            Return pdataPath
        End Get
    End Property

    Public Property portalUserName As String
        Get
            Return portalLogin
        End Get
        Set(value As String)
            portalLogin = value
        End Set
    End Property

    Public Property preparerName As String
        Get
            Return pTSUserName
        End Get
        Set(value As String)
            pTSUserName = value
        End Set
    End Property
#End Region

End Class
