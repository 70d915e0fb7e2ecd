''' <summary>
''' Holds one upload job's values and can pack six of them into a single "!"-joined name and unpack
''' them again. The string constructor reads the parts in the same order toFilename writes them
''' (encSSN, jobType, emailAddress, userName, createdDate, readyToSend), so the two must change
''' together. The five-argument constructor and the ZipFile, clientName and downloadFolder
''' properties hold values that the packed name does not carry.
''' </summary>
Public Class GWJobToSend
    ''' <summary>
    ''' Separator shared by toFilename and the string constructor. None of the six joined values may
    ''' contain it, or the split moves later fields into the wrong slots.
    ''' </summary>
    Dim delim As String = "!"
    Dim clientID As String
    Dim folderPath As String
    Dim filetoSend As String
    Dim tokens As String

    Public Sub New(ByVal cID As String, ByVal fPath As String, _
                  ByVal jType As Long, ByVal fToSend As String, ByVal sTokens As String)
        clientID = cID
        folderPath = fPath
        ' The Long is stored as text in the String-typed jobType property, and GetJobType converts
        ' it back.
        jobType = jType
        filetoSend = fToSend
        tokens = sTokens

    End Sub
    Public Sub New()

    End Sub
    Public Sub New(ByVal savedFilename As String)
        'Get all of the values from the saved filename
        Dim values() As String

        ' Expects at least six parts; fewer make the indexing below throw
        ' IndexOutOfRangeException.
        values = Split(savedFilename, delim)
        encSSN = values(0)
        jobType = values(1)
        emailAddress = values(2)
        userName = values(3)
        createdDate = values(4)
        ' The sixth part is converted to Boolean, so it must be text such as "True" or "False",
        ' which is what toFilename writes.
        readyToSend = values(5)
    End Sub
    Public ReadOnly Property GetClientID As String
        Get
            Return clientID
        End Get
    End Property
    Public ReadOnly Property GetFolderPath As String
        Get
            Return folderPath
        End Get
    End Property
    ''' <summary>
    ''' Converts the stored jobType text to Long, so a non-numeric job type throws here.
    ''' </summary>
    Public ReadOnly Property GetJobType As Long
        Get
            Return jobType
        End Get
    End Property
    Public ReadOnly Property GetFileToSend As String
        Get
            Return filetoSend
        End Get
    End Property
    Public ReadOnly Property GetJobTokens As String
        Get
            Return tokens
        End Get
    End Property
    Dim pEncSSN As String
    Public Property encSSN() As String
        Get
            Return pEncSSN
        End Get
        Set(ByVal value As String)
            pEncSSN = value
        End Set
    End Property
    Dim pJobType As String
    Public Property jobType() As String
        Get
            Return pJobType
        End Get
        Set(ByVal value As String)
            pJobType = value
        End Set
    End Property
    Dim pemailAddress As String
    Public Property emailAddress() As String
        Get
            Return pemailAddress
        End Get
        Set(ByVal value As String)
            pemailAddress = value
        End Set
    End Property
    Dim pUser As String
    Public Property userName() As String
        Get
            Return pUser
        End Get
        Set(ByVal value As String)
            pUser = value
        End Set
    End Property
    Dim pDate As String
    Public Property createdDate() As String
        Get
            Return pDate
        End Get
        Set(ByVal value As String)
            pDate = value
        End Set
    End Property
    Dim pready As Boolean
    Public Property readyToSend() As Boolean
        Get
            Return pready
        End Get
        Set(ByVal value As Boolean)
            pready = value
        End Set
    End Property
    Dim pzipFile As String
    Public Property ZipFile() As String
        Get
            Return pzipFile
        End Get
        Set(ByVal value As String)
            pzipFile = value
        End Set
    End Property
    Dim pClientname As String
    Public Property clientName() As String
        Get
            Return pClientname
        End Get
        Set(ByVal value As String)
            pClientname = value
        End Set
    End Property
    Dim pDownloadFolder As String
    Public Property downloadFolder As String
        Get
            Return pDownloadFolder
        End Get
        Set(ByVal value As String)
            pDownloadFolder = value
        End Set
    End Property

    '**************
    'toFilename
    'Creates a name that can be used as a file (saved) name.
    Public Function toFilename() As String
        Dim temp As String

        temp = encSSN & delim & _
               jobType.ToString & delim & _
               emailAddress & delim & _
               userName & delim & _
               createdDate & delim & _
               readyToSend.ToString
        Return temp

    End Function

End Class
