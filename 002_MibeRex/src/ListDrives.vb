Imports System.IO

''' <summary>
''' Finds the tax program's installations whose client index the client list can read: on each
''' drive (and beside the scheduler's own schedule folder), the current and prior year's folder
''' holding its name file.
''' </summary>
Public Class ListDrives
    Public BelritecPrevYear As String
    Public BelritecCurrentYear As String
    Public BelritecPrevYearFile As String
    Public BelritecCurrentYearFile As String

    Private baseFolder As String

    Public Class ClientFileList
        Public DrivePath As String
        Public DrivePathFile As String
        Public Index As Integer
    End Class

    ''' <summary>
    ''' The tax year of the schedule folder (&lt;drive&gt;\BELRITEC14\SCHEDULE\ gives 14), whose
    ''' drive is also searched.
    ''' </summary>
    Public Function GetDefaultYear(ByVal schedDir As String) As String
        Dim yearFolder = Path.GetDirectoryName(schedDir.TrimEnd("\"c, "/"c))
        If String.IsNullOrEmpty(yearFolder) Then Return ""
        baseFolder = Path.GetDirectoryName(Path.GetFullPath(yearFolder))
        Dim name = Path.GetFileName(yearFolder)
        Return If(name.Length > 2, name.Substring(name.Length - 2), "")
    End Function

    ' A path under folder, its parts matched without regard to case (as the Windows file system does).
    Private Shared Function Find(ByVal folder As String, ByVal relative As String) As String
        Dim current = folder
        For Each part In relative.Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            If Not Directory.Exists(current) Then Return Nothing
            Dim match = Directory.GetFileSystemEntries(current).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
            If match Is Nothing Then Return Nothing
            current = match
        Next
        Return current
    End Function

    ''' <summary>Each installation found: its year folder and its name file, the current year first.</summary>
    Public Function ListAllDrives() As List(Of ClientFileList)
        Dim list As New List(Of ClientFileList)
        Dim roots As New List(Of String)
        If baseFolder IsNot Nothing Then roots.Add(baseFolder)
        For Each drv In DriveInfo.GetDrives()
            If drv.IsReady AndAlso Not roots.Contains(drv.RootDirectory.FullName) Then roots.Add(drv.RootDirectory.FullName)
        Next
        For Each root In roots
            For Each pair In {Tuple.Create(BelritecCurrentYear, BelritecCurrentYearFile), Tuple.Create(BelritecPrevYear, BelritecPrevYearFile)}
                If String.IsNullOrEmpty(pair.Item1) Then Continue For
                Dim yearFolder = Find(root, pair.Item1)
                If yearFolder Is Nothing Then Continue For
                Dim nameFile = Find(yearFolder, pair.Item2)
                If nameFile Is Nothing OrElse Not File.Exists(nameFile) Then Continue For
                list.Add(New ClientFileList With {.DrivePath = yearFolder, .DrivePathFile = nameFile, .Index = list.Count})
            Next
        Next
        Return list
    End Function
End Class
