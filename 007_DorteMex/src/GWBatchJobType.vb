''' <summary>
''' Dialog that turns two check boxes into a job type from 0 to 3, with populate adding 2 and trades
''' adding 1. The constructor sets the boxes from a given type, and OK stores the type and closes.
''' If closed without OK, getJobType returns 0.
''' </summary>
Public Class GWBatchJobType

    Private jobType As Long
    Public ReadOnly Property getJobType() As Long
        Get
            Return jobType
        End Get
    End Property

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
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

    Public Sub New(jType As Long)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Select Case jType
            ' Types outside 0 to 3 leave both boxes clear, as 0 does.
            Case 0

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
