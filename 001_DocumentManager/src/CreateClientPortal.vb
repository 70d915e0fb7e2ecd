' Shows a form that splits a client folder name into last name, first name and four ID digits and
' fills the text boxes with them. On OK, it checks the email and sends a pipe-joined client record
' to the portal web service to create the client's portal. The outcome is exposed through
' getResult, which a caller reads after the form closes: the folder name on success, or
' "\DONTCALL\" on cancel or failure.
Imports DocumentManager.PortalService
Imports DocumentManager.SharedFunctions
Imports DocumentManager.DDM
Imports System.Net.Mail

Public Class CreateClientPortal
    Dim cFolder As String
    Dim sResult As String
    Public Sub New(ByVal clientFolder As String)
        InitializeComponent()

        ' With no folder name, the boxes stay empty and cFolder stays Nothing, which
        ' CreateNewPortal later passes on as the folder name.
        If clientFolder Is Nothing Then 'It was null
            Exit Sub
        End If

        cFolder = clientFolder
        Dim lastName As String = ""
        Dim firstName As String = ""
        Dim idDigits As String = ""
        If InStr(clientFolder, ", ") Then
            lastName = clientFolder.Split(",")(0).Trim
            clientFolder = clientFolder.Replace(lastName & ",", "")
            firstName = clientFolder.Split("(")(0).Trim
            clientFolder = clientFolder.Replace(firstName, "")
            ' Example: "Doe, Jane (1234)" gives lastName "Doe", firstName "Jane", idDigits "1234". A name without "("
            ' or fewer than four characters after it throws here.
            idDigits = clientFolder.Split("(")(1).Substring(0, 4)
        Else
            ' Without a comma there is no last name: "Jane (1234)" gives firstName "Jane", the
            ' replace leaves "1234)", and the first four characters give "1234".
            firstName = clientFolder.Split("(")(0).Trim
            clientFolder = clientFolder.Replace(firstName & " (", "")
            idDigits = clientFolder.Substring(0, 4)
        End If
        LastTXT.Text = lastName
        FirstTXT.Text = firstName
        SSNTXT.Text = idDigits
    End Sub
    Public ReadOnly Property getResult() As String
        Get
            Return sResult
        End Get
    End Property

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        'check email
        If Not IsValidEmail(EmailTXT.Text) Then
            MsgBox("Email address is not in a valid format.", vbCritical, "Invalid Email")
            Exit Sub
        End If
        ' An empty address gets past IsValidEmail, so this asks the user to confirm creating the
        ' portal without one.
        If EmailTXT.Text = "" Then
            If MsgBox("No email address entered.  This user will not be able to access files until you log into clientportal.example and add their email.  Do you want to continue?", vbQuestion + vbYesNo, "Invalid Email") = vbNo Then
                Exit Sub
            End If
        End If


        ' The fields are trimmed except the email, and the last field comes from the node selected
        ' in DDM's tree, not from the folder name.
        Dim clientData As String = FirstTXT.Text.Trim & "|" & LastTXT.Text.Trim & "|" & SSNTXT.Text.Trim & "|" & EmailTXT.Text & "|" & DDM.DdmTree1.GetClientEncSSNFromNode(DDM.DdmTree1.SelectedNode)
        CreateNewPortal(cFolder, clientData)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Null or empty counts as valid, and any other text is valid if MailAddress parses it without
    ''' a FormatException.
    ''' </summary>
    Private Function IsValidEmail(ByVal inputEmail As String) As Boolean
        If Not String.IsNullOrEmpty(inputEmail) Then
            Try
                Dim test As New MailAddress(inputEmail)
            Catch ex As FormatException
                Return False
            End Try
        Else
            Return True
        End If
        Return True
    End Function
    Private Sub CreateNewPortal(ByVal folderName As String, ByVal clientData As String)
        Dim PSC As New PortalServiceSoapClient
        Dim action As String = "CreateClientA"

        Dim loadTo As New UploadToPortal(PortalCalledBy.UploadClient)
        Dim uploadResult As String
        Dim results As PortalXML 'results comes back in an xml file ;
        Try
            uploadResult = PSC.ServiceEntry(action, loadTo.GetAccountNumber, DDM.portalUserName, clientData, folderName)
            results = New PortalXML(uploadResult)
            ' "Exists" also counts as success, so a client who already has a portal still returns
            ' the folder name.
            If results.CreateClient = "Exists" Or results.CreateClient = "True" Then 'success
                sResult = folderName
            Else
                MsgBox("Unable to create portal.  " & results.CreateClient, vbCritical, "Error")
                sResult = "\DONTCALL\"
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            sResult = "\DONTCALL\"
        End Try
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub
End Class
