''' <summary>
''' Holds the outcome of an upload batch and turns stored size strings into display text, which
''' UploadResult then shows in a form. The constructor records the first file, the server location,
''' a reply message and a numeric status. AddFile appends later files, and AddXMLData stores free
''' space, total space (in MB, as text) and the domain. AddXMLData must run before FreeSpace,
''' TotalSpace, PercentAvailable or Domain are read, since those parse or trim the strings it sets.
''' </summary>
Public Class UploadData
    Dim successOrNot As String
    Dim fileName As ArrayList
    Dim serverLocation As String
    Dim spaceRemaining As String
    Dim spaceTotal As String
    Dim domainName As String
    Dim resultStatus As Int64
    Sub New(ByVal SuccessMessage As String, ByVal FileUploadedName As String, ByVal locationOnServer As String, ByVal lResult As Int64)
        fileName = New ArrayList
        successOrNot = SuccessMessage
        fileName.Add(FileUploadedName)
        serverLocation = locationOnServer
        resultStatus = lResult
    End Sub

    Public Sub AddXMLData(ByVal freeSpace As String, ByVal totalSpace As String, ByVal UsersDomain As String)
        spaceRemaining = freeSpace
        spaceTotal = totalSpace
        domainName = UsersDomain
    End Sub
    ' The first reply that is not "OK" becomes the result.
    Public Sub AddFile(ByVal fname As String, ByVal reply As String)
        fileName.Add(fname)
        If successOrNot = "OK" Then successOrNot = reply
    End Sub
    ReadOnly Property Status() As String
        Get
            ' The Int64 status is returned as its decimal text by implicit conversion.
            Return resultStatus
        End Get
    End Property
    ReadOnly Property Success() As String
        Get
            Return successOrNot
        End Get
    End Property
    ReadOnly Property FilesUploaded() As IList
        Get
            Return fileName
        End Get
    End Property
    ReadOnly Property UploadedTo() As String
        Get
            Return serverLocation
        End Get
    End Property
    ReadOnly Property FreeSpace() As String
        Get
            Dim sizey As Double = Val(spaceRemaining)
            Dim shown As String
            ' Only values above 1024 MB switch to GB: 2048 gives "2GB" and 1536 gives "1.5GB",
            ' while exactly 1024 gives a ratio of 1 and keeps the original text as "1024MB".
            If sizey / 1024 > 1 Then
                shown = Math.Round(sizey / 1024, 2).ToString & "GB"
            Else
                shown = spaceRemaining & "MB"
            End If
            Return shown
        End Get
    End Property
    ReadOnly Property PercentAvailable() As Int64
        Get
            Dim free As Double = 100 * Val(spaceRemaining)
            Dim total As Double = Val(spaceTotal)
            ' Scaling free space by 100 first yields a percentage; 50 free of 400 gives 12.5,
            ' which is rounded into the Int64 result as 12.
            PercentAvailable = free / total
        End Get
    End Property
    ReadOnly Property TotalSpace() As String
        Get
            Dim sizey As Double = Val(spaceTotal)
            Dim shown As String
            If sizey / 1024 > 1 Then
                shown = Math.Round(sizey / 1024, 2).ToString & "GB"
            Else
                shown = spaceTotal & "MB"
            End If
            Return shown
        End Get
    End Property
    ReadOnly Property Domain() As String
        Get
            Return domainName
        End Get
    End Property
End Class
Public Class UploadResult
    ''' <summary>
    ''' Expects an UploadData whose AddXMLData has already been called, because the space and domain
    ''' properties are read here.
    ''' </summary>
    Sub New(ByVal ud As UploadData)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        UpLoadResultLBL.Text = ud.Success()
        Dim item As String

        For Each item In ud.FilesUploaded
            UploadedFilesLVW.Items.Add(item)
        Next
        UploadedFilesLVW.AutoResizeColumns(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
        ' Autosizing can shrink the file column to its content, so it is widened back to at least
        ' 300 pixels.
        If UploadedFilesLVW.Columns(0).Width < 300 Then UploadedFilesLVW.Columns(0).Width = 300
        LocationLBL.Text = ud.UploadedTo
        SizeLBL.Text = ud.FreeSpace & " of " & ud.TotalSpace & " available."
        LoginLink.Text = "http://" & ud.Domain.Trim & ".uploadhub.example"
        ' Above 10 percent the warning is hidden, from 5 to 10 it keeps its default colour, and
        ' below 5 it turns red, so 7 shows a plain warning and 3 a red one.
        If ud.PercentAvailable > 10 Then
            SpaceWarningLBL.Visible = False
        ElseIf ud.PercentAvailable < 5 Then
            SpaceWarningLBL.ForeColor = System.Drawing.Color.Red
        End If

    End Sub
    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub LoginLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LoginLink.LinkClicked
        ' A '/' separator marks a Unix-like system, where the URL is passed to xdg-open instead of
        ' being started directly.
        If IO.Path.DirectorySeparatorChar = "/"c Then System.Diagnostics.Process.Start("xdg-open", LoginLink.Text) Else System.Diagnostics.Process.Start(LoginLink.Text) ' Mono: the desktop's opener
    End Sub
End Class
