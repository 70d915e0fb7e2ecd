''' <summary>
''' Collects the result of one upload batch. The constructor records the first file, its reply, the
''' target location and a numeric result, and AddFile extends the batch. AddXMLData adds the storage
''' figures and domain afterwards. FreeSpace, TotalSpace and PercentAvailable read only the strings
''' that AddXMLData sets, so they should be read after it is called.
''' </summary>
Public Class UploadData
    Dim successOrNot, serverLocation, spaceRemaining, spaceTotal, domainName As String
    Dim resultStatus As Long
    Dim fileName As New ArrayList
    ''' <summary>
    ''' The first uploaded name seeds the file list; AddFile appends any further names, and the
    ''' first reply that is not "OK" becomes the result.
    ''' </summary>
    Public Sub New(ByVal SuccessMessage As String, ByVal FileUploadedName As String, ByVal locationOnServer As String, ByVal lResult As Long)
        successOrNot = SuccessMessage
        fileName.Add(FileUploadedName)
        serverLocation = locationOnServer
        resultStatus = lResult
    End Sub

    Public Sub AddXMLData(ByVal freeSpace As String, totalSpace As String, ByVal UsersDomain As String)
        spaceRemaining = freeSpace
        spaceTotal = totalSpace
        domainName = UsersDomain
    End Sub
    Public Sub AddFile(ByVal fname As String, ByVal reply As String)
        fileName.Add(fname)
        If successOrNot = "OK" Then successOrNot = reply
    End Sub
    Public ReadOnly Property Status() As String
        Get
            Return resultStatus
        End Get
    End Property
    Public ReadOnly Property Success() As String
        Get
            Return successOrNot
        End Get
    End Property
    Public ReadOnly Property FilesUploaded() As System.Collections.IList
        Get
            Return fileName
        End Get
    End Property
    Public ReadOnly Property UploadedTo() As String
        Get
            Return serverLocation
        End Get
    End Property
    ''' <summary>
    ''' Sizes arrive as megabyte counts and are shown with unit text, e.g. 1536 gives "1.5GB" and
    ''' 512 gives "512MB".
    ''' </summary>
    Public ReadOnly Property FreeSpace() As String
        Get
            Dim lFreeSpace As Double = Val(spaceRemaining)
            Dim shown As String
            ' The test is strictly greater than one, so exactly 1024 stays "1024MB", while 1025
            ' rounds 1.0009765625 to 1 and shows "1GB".
            If lFreeSpace / 1024 > 1 Then
                shown = Math.Round(lFreeSpace / 1024, 2).ToString & "GB"
            Else
                ' The stored text is returned, not the parsed number, so any trailing characters
                ' that Val ignored still appear.
                shown = spaceRemaining & "MB"
            End If
            Return shown
        End Get
    End Property
    Public ReadOnly Property PercentAvailable() As Long
        Get
            Dim retVal As Double
            ' For 256 free of 1024 total this gives 25; the Double is converted to Long on return,
            ' rounding to a whole number.
            retVal = 100 * Val(spaceRemaining) / Val(spaceTotal)
            Return retVal
        End Get
    End Property
    ''' <summary>
    ''' Same formatting as FreeSpace.
    ''' </summary>
    Public ReadOnly Property TotalSpace() As String
        Get
            Dim lTotalSpace As Double = Val(spaceTotal)
            Dim shown As String
            If lTotalSpace / 1024 > 1 Then
                shown = Math.Round(lTotalSpace / 1024, 2).ToString & "GB"
            Else
                shown = spaceTotal & "MB"
            End If
            Return shown
        End Get
    End Property
    Public ReadOnly Property Domain() As String
        Get
            Return domainName
        End Get
    End Property
End Class
