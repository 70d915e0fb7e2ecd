''' <summary>
''' Holds one portal client's identity and login details as strings. A single constructor call fills
''' them, and afterwards plain pass-through properties read or replace each value with no
''' validation. The constructor sets every value through these properties, so whatever a setter
''' holds also applies at construction.
''' </summary>
Public Class PortalClient
    Private pID As String
    Private pFirst As String
    Private pLast As String
    Private pemail As String
    Private pLast4 As String
    ''' <summary>
    ''' The value is stored exactly as given; this class neither encrypts nor decrypts it.
    ''' </summary>
    Private pEncryptedSSN As String
    Private pLogin As String
    Private pPortalName As String

    ''' <summary>
    ''' The setter accepts any text, so an ID set later need not be the numeric form that the
    ''' constructor produces.
    ''' </summary>
    Public Property ID As String
        Get
            Return pID
        End Get
        Set(ByVal value As String)
            pID = value
        End Set
    End Property
    Public Property first As String
        Get
            Return pFirst
        End Get
        Set(ByVal value As String)
            pFirst = value
        End Set
    End Property
    Public Property last As String
        Get
            Return pLast
        End Get
        Set(ByVal value As String)
            pLast = value
        End Set
    End Property
    Public Property email As String
        Get
            Return pemail
        End Get
        Set(ByVal value As String)
            pemail = value
        End Set
    End Property
    Public Property last4 As String
        Get
            Return pLast4
        End Get
        Set(ByVal value As String)
            pLast4 = value
        End Set
    End Property
    Public Property encryptedSSN As String
        Get
            Return pEncryptedSSN
        End Get
        Set(ByVal value As String)
            pEncryptedSSN = value
        End Set
    End Property
    Public Property login As String
        Get
            Return pLogin
        End Get
        Set(ByVal value As String)
            pLogin = value
        End Set
    End Property
    Public Property portalName As String
        Get
            Return pPortalName
        End Get
        Set(ByVal value As String)
            pPortalName = value
        End Set
    End Property

    ''' <summary>
    ''' The ID arrives as a Long but is stored as its decimal text, so 42 becomes "42". The other
    ''' arguments are stored unchanged, including Nothing.
    ''' </summary>
    Public Sub New(ByVal inID As Long, ByVal inFirst As String, ByVal inLast As String, ByVal inEmail As String, _
                    ByVal inLast4 As String, ByVal inEncryptedSSN As String, ByVal inLogin As String, ByVal inPortalName As String)
        MyBase.New()
        ID = CStr(inID)
        first = inFirst
        last = inLast
        email = inEmail
        last4 = inLast4
        encryptedSSN = inEncryptedSSN
        login = inLogin
        portalName = inPortalName
    End Sub
End Class
