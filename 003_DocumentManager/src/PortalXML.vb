' Wraps one XML reply whose root element is ServiceInfo and exposes its values as read-only
' properties. The text is parsed once in the constructor, and LoadXml throws on malformed input.
' Every property runs its XPath query again on each read. A missing node maps to a fixed fallback
' rather than an exception: "False", -3 or -1, an empty string, or Nothing for the list
' properties.
Imports System.Xml

Public Class PortalXML
    Dim xdoc As XmlDocument

    Public Sub New(ByVal xmlInput As String)
        xdoc = New XmlDocument
        xdoc.LoadXml(xmlInput)
    End Sub

    Public ReadOnly Property CreateClient() As String
        Get
            ' CStr(False) yields the text "False", so callers see the same string whether the
            ' element is missing or the service returned False.
            If xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return") Is Nothing = True Then Return CStr(False)
            Return xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return").InnerText

        End Get
    End Property

    ''' <summary>
    ''' The result has three outcomes: -3 when the PassFail attribute is absent, 1 only for the
    ''' exact, case-sensitive text "True", and -1 for anything else, such as "true" or "False".
    ''' </summary>
    Public ReadOnly Property AuthenPassed() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail") Is Nothing = True Then
                Return -3
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail").Value

            If strReturn = "True" Then
                Return 1
            End If
            Return -1

        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            ' Status, DomainName, PortalSize, PortalUsed and ClientListPath all return the raw
            ' attribute text, with "" standing for an absent attribute.
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status") Is Nothing = True Then
                Return ""
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status").Value

            Return strReturn

        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name") Is Nothing = True Then
                Return ""
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name").Value

            Return strReturn

        End Get
    End Property

    Public ReadOnly Property PortalSize() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total") Is Nothing = True Then
                Return ""
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total").Value

            Return strReturn

        End Get
    End Property

    Public ReadOnly Property PortalUsed() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used") Is Nothing = True Then
                Return ""
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used").Value

            Return strReturn

        End Get
    End Property

    Public ReadOnly Property PortalRemaining() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining") Is Nothing = True Then
                Return -1
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining").Value

            ' Val reads only a leading number, so "250MB" gives 250 and non-numeric text gives 0.
            ' That 0 cannot be told apart from a real zero, whereas -1 means the attribute is
            ' absent.
            Return Val(strReturn)

        End Get
    End Property

    Public ReadOnly Property MaxFileSize() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize") Is Nothing = True Then
                Return -1
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize").Value

            ' The attribute is scaled by 1024, so "10" becomes 10240. The -1 returned for a
            ' missing attribute is not scaled.
            Return 1024 * Val(strReturn)

        End Get
    End Property

    Public ReadOnly Property ClientListPath() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path") Is Nothing = True Then
                Return ""
            End If

            Dim strReturn As String = xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path").Value


            Return strReturn

        End Get
    End Property

    Public ReadOnly Property ClientList() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' This XPath matches the Folder attribute on any Client, so Nothing comes back only
            ' when no Client has one at all. Callers must handle Nothing, not an empty array.
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/Client/@Folder") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/ClientList/Client")
                ' An empty array has upper bound -1, so the first ReDim makes one slot at index 0.
                ' The array then grows by one per Client in document order.
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                ' If any single Client lacks Folder, the whole result is Nothing and entries
                ' collected so far are discarded.
                If clientNode.SelectSingleNode("@Folder") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Folder").Value
            Next
            Return response
        End Get
    End Property

    Public ReadOnly Property FolderList() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' Same pattern as ClientList, over UploadFolder elements and their Path attribute:
            ' Nothing when none has a Path, or when any one lacks it.
            If xdoc.SelectSingleNode("/ServiceInfo/UploadFolders/UploadFolder/@Path") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/UploadFolders/UploadFolder")
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                If clientNode.SelectSingleNode("@Path") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Path").Value
            Next
            Return response
        End Get
    End Property

    Public ReadOnly Property ExcludedExtensions() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' Extensions are returned exactly as written in the attribute, with no change of case
            ' or dot handling.
            If xdoc.SelectSingleNode("/ServiceInfo/NotAllowedExts/Type/@Extension") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/NotAllowedExts/Type")
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                If clientNode.SelectSingleNode("@Extension") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Extension").Value
            Next
            Return response
        End Get
    End Property

    Public ReadOnly Property PublicFolderList() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' Public folder paths are read in document order from the Path attribute of each
            ' Folder, with the same all-or-nothing rule on a missing Path.
            If xdoc.SelectSingleNode("/ServiceInfo/PublicFolders/Folder/@Path") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/PublicFolders/Folder")
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                If clientNode.SelectSingleNode("@Path") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Path").Value
            Next
            Return response
        End Get
    End Property

    Public ReadOnly Property PrivateFolderList() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' Same as PublicFolderList but under PrivateFolders, so the two lists come from
            ' separate elements.
            If xdoc.SelectSingleNode("/ServiceInfo/PrivateFolders/Folder/@Path") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/PrivateFolders/Folder")
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                If clientNode.SelectSingleNode("@Path") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Path").Value
            Next
            Return response
        End Get
    End Property

    Public ReadOnly Property DownloadFilesList() As String()
        Get
            Dim strReturn() As String
            Dim response() As String = {}

            ' Each File element must carry Path, otherwise the whole download list becomes
            ' Nothing.
            If xdoc.SelectSingleNode("/ServiceInfo/DownloadFiles/File/@Path") Is Nothing = True Then
                Return Nothing
            End If

            For Each clientNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/DownloadFiles/File")
                ReDim Preserve response(response.GetUpperBound(0) + 1)

                If clientNode.SelectSingleNode("@Path") Is Nothing Then
                    strReturn = Nothing
                    Return strReturn
                End If

                response(response.GetUpperBound(0)) = clientNode.SelectSingleNode("@Path").Value
            Next
            Return response
        End Get
    End Property

End Class
