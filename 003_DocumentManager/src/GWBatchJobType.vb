''' <summary>
''' Dialog that turns two check boxes into a job type code, with trades adding 1 and pop adding 2,
''' so checking both gives 3. The constructor checks the boxes from a starting code, and after OK
''' closes the dialog, callers read getJobType.
''' </summary>
Public Class GWBatchJobType
    Private jobType As Long

    ''' <summary>
    ''' Stays 0 unless OK was clicked, because only OKBTN_Click assigns jobType.
    ''' </summary>
    Public ReadOnly Property getJobType() As Long
        Get
            Return jobType
        End Get
    End Property

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        If PopCHK.Checked Then
            If TradesCHK.Checked Then
                jobType = 3
            Else
                jobType = 2
            End If
        Else
            If TradesCHK.Checked Then
                jobType = 1
            Else
                jobType = 0
            End If
        End If
        Me.Close()
    End Sub

    Public Sub New(ByVal jType As Long)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Select Case jType
            ' Codes outside 1 to 3, such as 0, leave both boxes unchecked.
            Case 1
                TradesCHK.Checked = True
            Case 2
                PopCHK.Checked = True
            Case 3
                PopCHK.Checked = True
                TradesCHK.Checked = True
        End Select

    End Sub
End Class
