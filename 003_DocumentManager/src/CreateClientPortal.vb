Public Class CreateClientPortal
    Dim cFolder As String
#Region "Global Variables"
    Dim sResult As String
#End Region
    Public Sub New(ByVal clientFolder As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not clientFolder Is Nothing Then
            'Show the last name in LastTxt
            'Show the first name in FirstTXT
            'Show the ssn last four in ssnTxt
            cFolder = clientFolder
            Dim lastName As String = ""
            Dim firstname As String = ""
            Dim ssnLastFour As String = ""
            If InStr(clientFolder, ", ") <> 0 Then
                lastName = clientFolder.Split(",")(0).Trim
                clientFolder = clientFolder.Replace(lastName & ",", "")
                firstname = clientFolder.Split("(")(0).Trim
                clientFolder = clientFolder.Replace(firstname, "")
                ssnLastFour = clientFolder.Split("(")(1).Substring(0, 4)
            Else
                firstname = clientFolder.Split("(")(0).Trim
                clientFolder = clientFolder.Replace(firstname & " (", "")
                ssnLastFour = clientFolder.Substring(0, 4)
            End If
            LastTXT.Text = lastName
            FirstTXT.Text = firstname
            SSNTXT.Text = ssnLastFour
        End If

    End Sub

#Region "Properties"
    ReadOnly Property getResult() As String
        Get
            Return sResult
        End Get
    End Property
#End Region


    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        'Make sure the email is valid
        'Create a portal for the user with the selected name (username)
        If Not IsValidEmail(EmailTXT.Text) Then
            MsgBox("Email address is not in a valid format.", +MsgBoxStyle.Critical, "Invalid Email")
            Exit Sub
        End If
        If EmailTXT.Text = "" Then
            If MsgBox("No email address entered.  This user will not be able to access files until you log into clientportal.example and add their email.  Do you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Invalid Email") = vbNo Then
                Exit Sub
            End If
        End If
        Dim cData As String = FirstTXT.Text.Trim & "|" & LastTXT.Text.Trim & "|" & SSNTXT.Text.Trim & "|" & EmailTXT.Text & "|" & DDM.portalUserName
        CreateNewPortal(cFolder, cData)
        Me.Close()

    End Sub
    Private Function IsValidEmail(ByVal inputEmail As String) As Boolean
        If String.IsNullOrEmpty(inputEmail) = False Then
            Try
                Dim validEmail As New System.Net.Mail.MailAddress(inputEmail)
            Catch FEx As FormatException
                Return False
            End Try
            Return True
        Else
            Return True
        End If
    End Function
#Region "CloudSubroutines"
    Private Sub CreateNewPortal(ByVal folderName As String, ByVal clientData As String)
        'Create a new user in the portal by calling the cloud
        'and passing the folder and user name
        'if the username already exists, return an error
        Dim psc As New PortalService.PortalServiceSoapClient
        Dim aType As String = "CreateClient"
        Dim rData As String = ""
        Dim upLoads As New UploadToPortal(DDM.PortalCalledBy.UploadClient)
        Try
            rData = psc.ServiceEntry(aType, upLoads.GetAccountNumber, "", clientData, folderName)
            Dim px As New PortalXML(rData)
            If px.CreateClient = "Exists" Or px.CreateClient = "True" Then
                sResult = folderName
            Else
                MsgBox("Unable to create portal.  " & px.CreateClient, +MsgBoxStyle.Critical, "Error")
                sResult = "\DONTCALL\"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            sResult = "\DONTCALL\"
        End Try
    End Sub
#End Region

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub
End Class
