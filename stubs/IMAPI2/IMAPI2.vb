' Stand-in for the IMAPI2 and IMAPI2FS interop types the Document Managers call for Copy to CD,
' and for IMAPI2.Interop.FileEncryption, which they keep their portal logins with. There is no CD
' writer here: the one "recorder" is a folder (IMAPI2_DISC_FOLDER, else DDMDisc in the user's
' temporary folder) and writing the image copies the image's files into it.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace IMAPI2.Interop

    Public Interface MsftDiscMaster2
        Default ReadOnly Property Item(ByVal index As Integer) As String
        ReadOnly Property Count As Integer
    End Interface

    Public Class MsftDiscMaster2Class
        Implements MsftDiscMaster2
        Public Const RecorderId As String = "DDMDISC"
        Default Public ReadOnly Property Item(ByVal index As Integer) As String Implements MsftDiscMaster2.Item
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
                Return RecorderId
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements MsftDiscMaster2.Count
            Get
                Return 1
            End Get
        End Property
    End Class

    Public Interface MsftDiscRecorder2
        Sub InitializeDiscRecorder(ByVal recorderUniqueId As String)
        ReadOnly Property DiscFolder As String
    End Interface

    Public Class MsftDiscRecorder2Class
        Implements MsftDiscRecorder2
        Private folder As String
        Public Sub InitializeDiscRecorder(ByVal recorderUniqueId As String) Implements MsftDiscRecorder2.InitializeDiscRecorder
            ' Only the stub's one fixed ID is accepted, and the folder need not exist yet, since
            ' Write creates the folders it copies into.
            If recorderUniqueId <> MsftDiscMaster2Class.RecorderId Then Throw New COMException("No such recorder: " & recorderUniqueId)
            folder = Environment.GetEnvironmentVariable("IMAPI2_DISC_FOLDER")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Path.GetTempPath(), "DDMDisc")
        End Sub
        Public ReadOnly Property DiscFolder As String Implements MsftDiscRecorder2.DiscFolder
            Get
                Return folder
            End Get
        End Property
    End Class

    Public Interface MsftDiscFormat2Data
        Property Recorder As MsftDiscRecorder2
        Property ClientName As String
        Property ForceMediaToBeClosed As Boolean
        Function IsCurrentMediaSupported(ByVal recorder As MsftDiscRecorder2) As Boolean
        Function IsRecorderSupported(ByVal recorder As MsftDiscRecorder2) As Boolean
        Sub Write(ByVal data As System.Runtime.InteropServices.ComTypes.IStream)
    End Interface

    Public Class MsftDiscFormat2DataClass
        Implements MsftDiscFormat2Data
        Public Property Recorder As MsftDiscRecorder2 Implements MsftDiscFormat2Data.Recorder
        Public Property ClientName As String Implements MsftDiscFormat2Data.ClientName
        Public Property ForceMediaToBeClosed As Boolean Implements MsftDiscFormat2Data.ForceMediaToBeClosed
        ' The "media" is blank while the disc folder is missing or empty.
        Public Function IsCurrentMediaSupported(ByVal recorder As MsftDiscRecorder2) As Boolean Implements MsftDiscFormat2Data.IsCurrentMediaSupported
            ' Real IMAPI2 asks the drive about the inserted disc; here a missing or empty folder
            ' counts as blank media, and any file left in it makes the media unsupported.
            Return Not Directory.Exists(recorder.DiscFolder) OrElse Directory.GetFileSystemEntries(recorder.DiscFolder).Length = 0
        End Function
        Public Function IsRecorderSupported(ByVal recorder As MsftDiscRecorder2) As Boolean Implements MsftDiscFormat2Data.IsRecorderSupported
            Return recorder.DiscFolder IsNot Nothing
        End Function
        ''' <summary>
        ''' Unlike IMAPI2, which burns the bytes of any image stream, this takes only the stub's own
        ''' image stream, copies its files over any of the same name, and ignores
        ''' ForceMediaToBeClosed and ClientName.
        ''' </summary>
        Public Sub Write(ByVal data As System.Runtime.InteropServices.ComTypes.IStream) Implements MsftDiscFormat2Data.Write
            Dim image = TryCast(data, IMAPI2FS.FileSystemImageStream)
            If image Is Nothing Then Throw New COMException("The stream is not a file system image.")
            For Each entry In image.Files
                Dim target = Path.Combine(Recorder.DiscFolder, entry.Key)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.Copy(entry.Value, target, True)
            Next
        End Sub
    End Class

    ''' <summary>Encrypts and decrypts a small file with Rijndael, the key serving as key and IV.</summary>
    Public NotInheritable Class FileEncryption
        Private Shared Function Crypt(ByVal input As Byte(), ByVal key As String, ByVal encrypt As Boolean) As Byte()
            Dim bKey As Byte() = New System.Text.UnicodeEncoding().GetBytes(key)
            Using rm As New System.Security.Cryptography.RijndaelManaged(), output As New MemoryStream()
                Dim t = If(encrypt, rm.CreateEncryptor(bKey, bKey), rm.CreateDecryptor(bKey, bKey))
                Using cs As New System.Security.Cryptography.CryptoStream(output, t, System.Security.Cryptography.CryptoStreamMode.Write)
                    cs.Write(input, 0, input.Length)
                End Using
                Return output.ToArray()
            End Using
        End Function

        Public Shared Function EncryptMemoryStream(ByVal msInput As MemoryStream, ByVal fileOutput As String, ByVal key As String) As Boolean
            Dim bOutput = Crypt(msInput.ToArray(), key, True)
            msInput.Close()
            File.WriteAllBytes(fileOutput, bOutput)
            Return True
        End Function

        Public Shared Sub DecryptMemoryStream(ByVal fsInput As FileStream, ByRef msOutput As MemoryStream, ByVal key As String)
            Dim bInput As Byte()
            Using br As New BinaryReader(fsInput)
                bInput = br.ReadBytes(CInt(fsInput.Length))
            End Using
            Dim bOutput = Crypt(bInput, key, False)
            msOutput.Write(bOutput, 0, bOutput.Length)
        End Sub
    End Class
End Namespace

Namespace IMAPI2FS

    <Flags>
    Public Enum FsiFileSystems
        FsiFileSystemNone = 0
        FsiFileSystemISO9660 = 1
        FsiFileSystemJoliet = 2
        FsiFileSystemUDF = 4
    End Enum

    Public Interface IFsiDirectoryItem
        Sub AddTree(ByVal sourceDirectory As String, ByVal includeBaseDirectory As Boolean)
    End Interface

    Public Interface MsftFileSystemImage
        Property FileSystemsToCreate As FsiFileSystems
        ReadOnly Property Root As IFsiDirectoryItem
        Sub ChooseImageDefaults(ByVal discRecorder As IMAPI2.Interop.MsftDiscRecorder2)
        Function CreateResultImage() As FileSystemImageResult
    End Interface

    ''' <summary>The image under construction: the disc paths of its files and where each comes from.</summary>
    <Guid("2C941FC5-975B-59BE-A960-9A2A262853A5"), ComVisible(True), ProgId("IMAPI2FS.MsftFileSystemImage")>
    Public Class MsftFileSystemImageClass
        Implements MsftFileSystemImage, IFsiDirectoryItem
        Private ReadOnly files As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Property FileSystemsToCreate As FsiFileSystems = FsiFileSystems.FsiFileSystemISO9660 Or FsiFileSystems.FsiFileSystemJoliet Implements MsftFileSystemImage.FileSystemsToCreate
        Public ReadOnly Property Root As IFsiDirectoryItem Implements MsftFileSystemImage.Root
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Empty here, while IMAPI2 sets the image's limits from the recorder's media.
        ''' </summary>
        Public Sub ChooseImageDefaults(ByVal discRecorder As IMAPI2.Interop.MsftDiscRecorder2) Implements MsftFileSystemImage.ChooseImageDefaults
        End Sub
        Public Sub AddTree(ByVal sourceDirectory As String, ByVal includeBaseDirectory As Boolean) Implements IFsiDirectoryItem.AddTree
            Dim baseDir = sourceDirectory.TrimEnd(Path.DirectorySeparatorChar, "\"c)
            Dim prefix = If(includeBaseDirectory, Path.GetFileName(baseDir), "")
            For Each f In Directory.GetFiles(baseDir, "*", SearchOption.AllDirectories)
                files(Path.Combine(prefix, f.Substring(baseDir.Length + 1))) = f
            Next
        End Sub
        ''' <summary>
        ''' The result holds only a copy of the file list taken at this call, and
        ''' FileSystemsToCreate has no effect, unlike IMAPI2, which builds a readable image in those
        ''' file systems.
        ''' </summary>
        Public Function CreateResultImage() As FileSystemImageResult Implements MsftFileSystemImage.CreateResultImage
            Return New FileSystemImageResult(New FileSystemImageStream(files))
        End Function
    End Class

    Public Class FileSystemImageResult
        Public ReadOnly Property ImageStream As System.Runtime.InteropServices.ComTypes.IStream
        Public Sub New(ByVal stream As System.Runtime.InteropServices.ComTypes.IStream)
            ImageStream = stream
        End Sub
    End Class

    ''' <summary>The image as the recorder takes it: the list of its files (not an ISO byte stream).</summary>
    Public Class FileSystemImageStream
        Implements System.Runtime.InteropServices.ComTypes.IStream
        Public ReadOnly Files As IDictionary(Of String, String)
        Public Sub New(ByVal files As IDictionary(Of String, String))
            Me.Files = New Dictionary(Of String, String)(files)
        End Sub
        ''' <summary>
        ''' Unlike the readable stream IMAPI2 returns, the data calls here throw
        ''' NotSupportedException and Stat gives an empty STATSTG, so only this stub's Write can use
        ''' the image.
        ''' </summary>
        Public Sub Read(pv() As Byte, cb As Integer, pcbRead As IntPtr) Implements ComTypes.IStream.Read
            Throw New NotSupportedException()
        End Sub
        Public Sub Write(pv() As Byte, cb As Integer, pcbWritten As IntPtr) Implements ComTypes.IStream.Write
            Throw New NotSupportedException()
        End Sub
        Public Sub Seek(dlibMove As Long, dwOrigin As Integer, plibNewPosition As IntPtr) Implements ComTypes.IStream.Seek
            Throw New NotSupportedException()
        End Sub
        Public Sub SetSize(libNewSize As Long) Implements ComTypes.IStream.SetSize
            Throw New NotSupportedException()
        End Sub
        Public Sub CopyTo(pstm As ComTypes.IStream, cb As Long, pcbRead As IntPtr, pcbWritten As IntPtr) Implements ComTypes.IStream.CopyTo
            Throw New NotSupportedException()
        End Sub
        Public Sub Commit(grfCommitFlags As Integer) Implements ComTypes.IStream.Commit
        End Sub
        Public Sub Revert() Implements ComTypes.IStream.Revert
        End Sub
        Public Sub LockRegion(libOffset As Long, cb As Long, dwLockType As Integer) Implements ComTypes.IStream.LockRegion
        End Sub
        Public Sub UnlockRegion(libOffset As Long, cb As Long, dwLockType As Integer) Implements ComTypes.IStream.UnlockRegion
        End Sub
        Public Sub Stat(ByRef pstatstg As ComTypes.STATSTG, grfStatFlag As Integer) Implements ComTypes.IStream.Stat
            pstatstg = New ComTypes.STATSTG()
        End Sub
        Public Sub Clone(ByRef ppstm As ComTypes.IStream) Implements ComTypes.IStream.Clone
            ppstm = New FileSystemImageStream(Files)
        End Sub
    End Class
End Namespace
