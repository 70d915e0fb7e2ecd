''' <summary>
''' Splits a field label of the form signer@form=login into its signer, form and login parts, and
''' keeps the raw label, a signed-state text and a field number alongside them. The constructor
''' finds each separator and cuts the piece that starts at it and ends at the other separator or at
''' the end of the string. It then strips the separator off that piece. NonZeroMin chooses the
''' lengths of these cuts, and ToString joins the parts into one display line.
''' </summary>
Public Class ListBoxField
    Sub New(ByVal inText As String, ByVal inSignedState As String, ByVal inFieldNumber As Integer)
        fieldName = inText
        fieldNumber = inFieldNumber
        signedState = inSignedState

        '/// Try to get the elements:
        Dim atNum As Long
        Dim eqNum As Long
        atNum = fieldName.IndexOf("@")
        eqNum = fieldName.IndexOf("=")
        ' IndexOf returns -1 when a separator is missing, and the > 0 test also ignores a
        ' separator in the first position, so a label with neither separator is taken whole as the
        ' signer.
        If atNum > 0 Or eqNum > 0 Then
            If eqNum > 0 Then
                If atNum > 0 Then
                    ' For Smith@Loan=jdoe (15 characters), atNum is 5 and eqNum is 10, so atNum -
                    ' eqNum is negative and NonZeroMin falls back to 15 - 10 = 5. That cuts =jdoe,
                    ' which becomes jdoe. If = came before @, the positive difference would stop
                    ' the cut at @ instead.
                    login = fieldName.Substring(CInt(eqNum), CInt(NonZeroMin(atNum - eqNum, fieldName.Length - eqNum)))
                    login = login.Replace("=", "")
                Else
                    ' We have a field: something=something - probably loginID or something
                    login = fieldName.Substring(CInt(eqNum), CInt(fieldName.Length - eqNum))
                    login = login.Replace("=", "")
                End If
            End If

            If atNum > 0 Then
                If eqNum > 0 Then
                    ' For the same label, eqNum - atNum is 5 and the rest of the string from index
                    ' 5 is 10 characters, so the smaller value, 5, cuts @Loan, which becomes Loan.
                    formName = fieldName.Substring(CInt(atNum), CInt(NonZeroMin(eqNum - atNum, fieldName.Length - atNum)))
                    formName = formName.Replace("@", "")
                Else
                    formName = fieldName.Substring(CInt(atNum), CInt(fieldName.Length - atNum))
                    formName = formName.Replace("@", "")
                End If
            End If


            ' The signer ends at whichever separator comes first. If only one separator is
            ' present, the other's -1 is passed over, so Smith@Loan=jdoe yields Smith.
            SignerName = fieldName.Substring(0, CInt(NonZeroMin(atNum, eqNum)))
        Else
            SignerName = fieldName
        End If

    End Sub

    Private psignerName As String
    Public Property SignerName() As String
        Get
            Return psignerName
        End Get
        Set(ByVal value As String)
            psignerName = value
        End Set
    End Property

    Private pForm As String
    Public Property formName() As String
        Get
            Return pForm
        End Get
        Set(ByVal value As String)
            pForm = value
        End Set
    End Property

    Private pLogin As String
    Public Property login() As String
        Get
            Return pLogin
        End Get
        Set(ByVal value As String)
            pLogin = value
        End Set
    End Property

    Private pSignedState As String
    Public Property signedState() As String
        Get
            Return pSignedState
        End Get
        Set(ByVal value As String)
            pSignedState = value
        End Set
    End Property

    Private pText As String
    Public Property fieldName() As String
        Get
            Return pText
        End Get
        Set(ByVal value As String)
            pText = value
        End Set
    End Property

    Private pFieldNumber As Integer
    Public Property fieldNumber() As Integer
        Get
            Return pFieldNumber
        End Get
        Set(ByVal value As Integer)
            pFieldNumber = value
        End Set
    End Property

    Function NonZeroMin(ByVal firstLong As Long, ByVal secondLong As Long) As Long
        '/// Return 0 if bot are 0; return the minimum if both are non-zero,
        '/// and return the single non-zero if only one of them is non-zero.
        If firstLong < 1 Then
            Return secondLong
        End If
        If secondLong < 1 Then
            Return firstLong
        End If
        If firstLong < secondLong Then
            Return firstLong
        Else
            Return secondLong
        End If
    End Function

    Public Overrides Function ToString() As String
        ' formName stays Nothing when the label has no @, and & treats Nothing as empty text, so
        ' the line then ends with "on ".
        If SignerName.Trim <> "" Then
        Return signedState & " - " & SignerName.Trim & " on " & formName
        Else
            Return signedState
        End If
    End Function
End Class
