' Wraps one ServiceInfo XML response that is parsed once in the constructor. Read-only properties
' run XPath queries against the shared XmlDocument on every access. A missing node becomes a
' sentinel value: "" for most strings, -1 or -3 for numbers, and Nothing for arrays and the client
' list. Each array property first checks that the first matching element has the needed attribute.
' It then grows an array by one slot per element and gives up with Nothing if any element lacks
' that attribute.
Imports System.Xml.XPath
Imports System.Xml
Imports System.Xml.Linq
Imports System.Collections.Generic
Imports System.Xml.Serialization

Public Class PortalXML
    Private xdoc As XmlDocument

    ''' <summary>
    ''' LoadXml throws on malformed input, so a bad response fails here instead of yielding an empty
    ''' wrapper.
    ''' </summary>
    Public Sub New(ByVal xmlInput As String)
        xdoc = New XmlDocument
        xdoc.LoadXml(xmlInput)
    End Sub

    Public ReadOnly Property CreateClient As String
        Get
            ' The Boolean False is converted to the String "False" because the property returns
            ' String.
            If xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return") Is Nothing Then Return False
            Return xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return").InnerText
        End Get
    End Property

    Public ReadOnly Property AuthenPassed() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail") Is Nothing Then Return -3
            Dim s As String = xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail").Value
            If s = "True" Then Return 1
            Return -1
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status") Is Nothing Then Return ""
            Return xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status").Value
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name") Is Nothing Then Return ""
            Return xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name").Value
        End Get
    End Property

    Public ReadOnly Property PortalSize() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total") Is Nothing Then Return ""
            Return xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total").Value
        End Get
    End Property

    Public ReadOnly Property PortalUsed() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used") Is Nothing Then Return ""
            Return xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used").Value
        End Get
    End Property

    Public ReadOnly Property PortalRemaining() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining") Is Nothing Then Return -1
            ' Val parses only the leading number and returns 0 for non-numeric text, e.g. "250MB"
            ' becomes 250.
            Return Val(xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining").Value)
        End Get
    End Property

    Public ReadOnly Property MaxFileSize() As Long
        Get
            ' The -1 sentinel is returned before scaling. A present value is multiplied by 1024,
            ' e.g. "500" becomes 512000.
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize") Is Nothing Then Return -1
            Return (1024 * Val(xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize").Value))
        End Get
    End Property


    Public ReadOnly Property ClientListPath() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path") Is Nothing Then Return ""
            Return xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path").Value
        End Get
    End Property

    Public ReadOnly Property ClientList() As String()
        Get
            Dim s() As String = New String() {}
            ' This pre-check looks only at the first Client. Later Clients are checked inside the
            ' loop.
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/Client/@Folder") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/ClientList/Client")
                ' The array starts empty with upper bound -1, so the first pass creates s(0), the
                ' next s(1), and so on.
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Folder") Is Nothing Then
                    ' A single Client without @Folder discards the entries already collected and
                    ' makes the whole result Nothing.
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Folder").Value
            Next

            Return s

        End Get
    End Property

    Public ReadOnly Property FolderList() As String()
        Get
            Dim s() As String = New String() {}
            If xdoc.SelectSingleNode("/ServiceInfo/UploadFolders/UploadFolder/@Path") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/UploadFolders/UploadFolder")
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Path").Value
            Next
            Return s
        End Get
    End Property

    Public ReadOnly Property ExcludedExtensions() As String()
        Get
            Dim s() As String = New String() {}
            If xdoc.SelectSingleNode("/ServiceInfo/NotAllowedExts/Type/@Extension") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/NotAllowedExts/Type")
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Extension") Is Nothing Then
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Extension").Value
            Next
            Return s
        End Get
    End Property

    Public ReadOnly Property PublicFolderList() As String()
        Get
            Dim s() As String = New String() {}
            If xdoc.SelectSingleNode("/ServiceInfo/PublicFolders/Folder/@Path") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/PublicFolders/Folder")
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Path").Value
            Next
            Return s
        End Get
    End Property

    Public ReadOnly Property PrivateFolderList() As String()
        Get
            Dim s() As String = New String() {}
            If xdoc.SelectSingleNode("/ServiceInfo/PrivateFolders/Folder/@Path") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/PrivateFolders/Folder")
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Path").Value
            Next

            Return s
        End Get
    End Property

    Public ReadOnly Property DownloadFilesList() As String()
        Get
            Dim s() As String = New String() {}

            If xdoc.SelectSingleNode("/ServiceInfo/DownloadFiles/File/@Path") Is Nothing Then Return Nothing
            For Each n As XmlNode In xdoc.SelectNodes("/ServiceInfo/DownloadFiles/File")
                ReDim Preserve s(s.GetUpperBound(0) + 1)
                If n.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                s(s.GetUpperBound(0)) = n.SelectSingleNode("@Path").Value
            Next
            Return s
        End Get
    End Property

    Public ReadOnly Property GetClientList() As List(Of PortalClient)
        Get
            ' Only the first Client's @ID is checked. Every Client must carry all eight
            ' attributes, or .Value on a missing one throws. A non-numeric ID makes CLng throw.
            ' ToList runs the query at once, so any such exception surfaces here.
            If xdoc.SelectSingleNode("/ServiceInfo/ClientInfoList/Client/@ID") Is Nothing Then Return Nothing
            Dim lClientList As List(Of PortalClient) = (From XNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/ClientInfoList/Client") Select New PortalClient(CLng(XNode.SelectSingleNode("@ID").Value), XNode.SelectSingleNode("@First").Value, XNode.SelectSingleNode("@Last").Value, XNode.SelectSingleNode("@Email").Value, XNode.SelectSingleNode("@Last4").Value, XNode.SelectSingleNode("@EncryptedSSN").Value, XNode.SelectSingleNode("@Login").Value, XNode.SelectSingleNode("@Portal").Value)).ToList
            Return lClientList
        End Get
    End Property

End Class
