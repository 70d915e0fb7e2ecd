Friend Class MsgBoxCustom


#Region " Create MessageBox "

    ''' <summary>
    ''' Show custom MessageBox
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal title As String)
        Me.New(message, title, MessageBoxIcon.None)
    End Sub

    ''' <summary>
    ''' Show custom MessageBox
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal title As String, ByVal icon As System.Windows.Forms.MessageBoxIcon)
        ' MessageBoxIcon.None and any unmapped value become Nothing, which means no icon.
        Me.New(message, title, getMessageBoxIcon(icon))
    End Sub

    ''' <summary>
    ''' Show custom MessageBox
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal title As String, ByVal icon As Icon)
        InitializeComponent()

        ' Set message
        Me.messageLbl.Text = message

        ' Set DialogBox title
        Me.Text = title

        ' Set icon
        Me.m_sysIcon = icon

        ' Adjust message location
        If Me.m_sysIcon Is Nothing Then
            ' This moves the text into the spot where OnPaint would otherwise draw the icon.
            Me.messageLbl.Location = New Point(16, 10)
        End If

    End Sub


    Private Shared Function getMessageBoxIcon(ByVal icon As MessageBoxIcon) As Icon

        Select Case icon

            ' Asterisk shares this value, Hand and Stop share Error's, and Exclamation shares
            ' Warning's, so those are covered too.
            Case MessageBoxIcon.Information
                Return SystemIcons.Asterisk

            Case MessageBoxIcon.Error
                Return SystemIcons.Error

            Case MessageBoxIcon.Warning
                Return SystemIcons.Exclamation

            Case MessageBoxIcon.Question
                Return SystemIcons.Question

            Case Else
                Return Nothing

        End Select

    End Function

    ''' <summary>
    ''' Pixels taken off the computed client height; 0 leaves the height as computed.
    ''' </summary>
    Public Property ShrinkClientSize As Integer = 0

#End Region


#Region " Set methods "

    ''' <summary>
    ''' Set minimum size of MessageBox
    ''' </summary>
    Sub SetMinSize(ByVal width As Integer, ByVal height As Integer)

        ' Set minimum display width and height of dialog box
        Me.m_minWidth = width
        Me.m_minHeight = height

    End Sub


    ''' <summary>
    ''' Set text of buttons
    ''' </summary>
    ''' <param name="names">Text of buttons</param>
    Sub SetButtons(ByVal ParamArray names() As String)

        ' Get DialogResult values for no buttons
        Dim results(names.Length - 1) As DialogResult
        ' All results stay None, so these buttons never close the dialog through DialogResult;
        ' btn_Click closes it.
        For i As Integer = 0 To names.Length - 1
            results(i) = DialogResult.None
        Next

        ' Set buttons
        Me.SetButtons(names, results)

    End Sub


    ''' <summary>
    ''' Set text of buttons and return values
    ''' </summary>
    Sub SetButtons(ByVal names() As String, ByVal results() As DialogResult)

        ' The first button is the default when none is given.
        Me.SetButtons(names, results, 1)

    End Sub


    ''' <summary>
    ''' Set text of buttons, return values and default button using this syntax: SetButtons(New String () {text1, text2, ...}, New DialogResult () {result1, result2, ...}, key)
    ''' </summary>
    ''' <example>Example: 
    ''' <code>SetButtons(New String() {"OK", "Cancel", "Retry"}, New DialogResult() {DialogResult.OK, DialogResult.Cancel, DialogResult.Retry}, 3)</code>
    ''' </example>
    Sub SetButtons(ByVal names() As String, ByVal results() As DialogResult, ByVal def As Integer)

        ' Throw if names is null
        If names Is Nothing Then Throw New ArgumentNullException("btnText", "Button Text is null")

        ' Number of buttons
        Dim l As Integer = names.Length
        ' An empty names array also lands here, including SetButtons() with no arguments.
        If l < 1 OrElse l > 3 Then Throw New ArgumentException("Invalid number of buttons. Must be between 1 and 3.")

        ' Set button texts, return values and tab order
        Me.m_minButtonRowWidth += setButtonParams(Me.btn1, names(0), If(def = 1, 1, 2), results(0))

        If l > 1 Then
            Me.m_minButtonRowWidth += setButtonParams(Me.btn2, names(1), If(def = 2, 1, 3), results(1)) + 5
        End If

        If l > 2 Then
            Me.m_minButtonRowWidth += setButtonParams(Me.btn3, names(2), If(def = 3, 1, 4), results(2)) + 5
        End If

    End Sub


    ''' <summary>
    ''' Set parameters of each button
    ''' </summary>
    Private Shared Function setButtonParams(ByVal btn As Button, ByVal text As String, ByVal tab As Integer, ByVal dr As DialogResult) As Integer

        btn.Text = text
        btn.Visible = True
        btn.DialogResult = dr
        btn.TabIndex = tab
        ' The returned width feeds the minimum row width computed on Load.
        Return btn.Size.Width

    End Function


    ''' <summary>
    ''' Display a checkbox
    ''' </summary>
    ''' <param name="text">Checkbox text</param>
    Sub SetCheckbox(ByVal text As String)

        Me.SetCheckbox(text, False)

    End Sub


    ''' <summary>
    ''' Display a checkbox
    ''' </summary>
    ''' <param name="text">Checkbox text</param>
    ''' <param name="chcked">Checkbox default property</param>
    Sub SetCheckbox(ByVal text As String, ByVal chcked As Boolean)

        ' Set checkbox properties
        Me.chkBx.Visible = True
        Me.chkBx.Text = text
        Me.chkBx.Checked = chcked

        ' The 15 pixels keep the checkbox clear of the buttons in the row width.
        Me.m_minButtonRowWidth += Me.chkBx.Size.Width + 15

    End Sub


    ''' <summary>
    ''' Show RadioButton1
    ''' </summary>
    ''' <param name="text">Text of RadioButton1</param>
    ''' <param name="checked">Default value of RadioButton1</param>
    Public Sub SetRadio1(ByVal text As String, ByVal checked As Boolean)
        Me.RadioButton1.Visible = True
        Me.RadioButton1.Text = text
        Me.RadioButton1.Checked = checked

        ' Radio buttons in the same panel uncheck each other, so the last SetRadio call with
        ' checked True sets the starting choice.
        If checked = True Then
            m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton1
        End If
    End Sub

    ''' <summary>
    ''' Show RadioButton2
    ''' </summary>
    ''' <param name="text">Text of RadioButton2</param>
    ''' <param name="checked">Default value of RadioButton2</param>
    Public Sub SetRadio2(ByVal text As String, ByVal checked As Boolean)
        Me.RadioButton2.Visible = True
        Me.RadioButton2.Text = text
        Me.RadioButton2.Checked = checked

        If checked = True Then
            m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton2
        End If
    End Sub

    ''' <summary>
    ''' Show RadioButton3
    ''' </summary>
    ''' <param name="text">Text of RadioButton3</param>
    ''' <param name="checked">Default value of RadioButton3</param>
    Public Sub SetRadio3(ByVal text As String, ByVal checked As Boolean)
        Me.RadioButton3.Visible = True
        Me.RadioButton3.Text = text
        Me.RadioButton3.Checked = checked

        If checked = True Then
            m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton3
        End If
    End Sub

    ''' <summary>
    ''' Show RadioButton4
    ''' </summary>
    ''' <param name="text">Text of RadioButton4</param>
    ''' <param name="checked">Default value of RadioButton4</param>
    Public Sub SetRadio4(ByVal text As String, ByVal checked As Boolean)
        Me.RadioButton4.Visible = True
        Me.RadioButton4.Text = text
        Me.RadioButton4.Checked = checked

        If checked = True Then
            m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton4
        End If
    End Sub

#End Region


#Region " Form load and resize "

    Private Sub DialogBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' Set "OK" button if no buttons are set
        If Me.btn1.Visible = False Then
            Me.SetButtons(New String() {"OK"}, New DialogResult() {DialogResult.OK})
        End If

        ' Set minimum button row width
        Me.m_minButtonRowWidth += 32

        ' Set form size
        Me.setDialogSize()

        ' Set location of buttons
        Me.setButtonRowLocations()

    End Sub


    ''' <summary>
    ''' Set form size
    ''' </summary>
    Private Sub setDialogSize()

        ' Text width and height
        Dim messageWidth As Integer = Me.messageLbl.Location.X + Me.messageLbl.Size.Width + 16
        messageWidth = If(messageWidth > Me.m_minButtonRowWidth, messageWidth, Me.m_minButtonRowWidth)

        ' Text height
        Dim messageHeight As Integer = Me.messageLbl.Location.Y + Me.messageLbl.Size.Height - Me.btn2.Location.Y + Me.ClientSize.Height + 3

        ' Form width and height
        Dim formWidth As Integer = If(Me.ClientSize.Width <= Me.m_minWidth, Me.m_minWidth, Me.ClientSize.Width)
        Dim formHeight As Integer = If(Me.ClientSize.Height <= Me.m_minHeight, Me.m_minHeight, Me.ClientSize.Height)

        ' Set form size
        Dim size As New Size
        size.Width = If(messageWidth > formWidth, messageWidth, formWidth)
        size.Height = If(messageHeight > formHeight, messageHeight, formHeight)
        ' The shrink is applied after the minimum, so a nonzero ShrinkClientSize can make the
        ' dialog shorter than SetMinSize asked for.
        size.Height -= _ShrinkClientSize
        Me.ClientSize = size

    End Sub


    ''' <summary>
    ''' Place buttons
    ''' </summary>
    Private Sub setButtonRowLocations()

        ' Get x coordinate
        Dim totalWidth As Integer = Me.ClientRectangle.Width
        ' Buttons are laid out right to left from a 16-pixel right margin, with 5 pixels between
        ' them, so btn3 is rightmost.
        Dim currX As Integer = totalWidth - 16

        ' Get y coordinate
        Dim currY As Integer = Me.btn1.Location.Y

        If Me.btn3.Visible Then
            currX -= Me.btn3.Size.Width
            Me.btn3.Location = New Point(currX, currY)
            currX -= 5
        End If

        If Me.btn2.Visible Then
            currX -= Me.btn2.Size.Width
            Me.btn2.Location = New Point(currX, currY)
            currX -= 5
        End If

        currX -= Me.btn1.Size.Width
        Me.btn1.Location = New Point(currX, currY)

        If Me.chkBx.Visible Then
            Me.chkBx.Location = New Point(16, Me.chkBx.Location.Y)
        End If

    End Sub


    ''' <summary>
    ''' Draw icon
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        If Me.m_sysIcon IsNot Nothing Then
            ' The icon is drawn at its own size at (16, 10), left of the label's designer
            ' position.
            e.Graphics.DrawIconUnstretched(Me.m_sysIcon, New Rectangle(16, 10, Me.m_sysIcon.Width, Me.m_sysIcon.Height))
        End If

        MyBase.OnPaint(e)

    End Sub

#End Region


#Region " Result methods "

    ''' <summary>
    ''' Get checkbox state
    ''' </summary>
    Public ReadOnly Property CheckboxChecked() As Boolean
        Get
            Return Me.chkBx.Checked
        End Get
    End Property

    ''' <summary>
    ''' Get DialogBoxResult
    ''' </summary>
    Public ReadOnly Property DialogBoxResult() As DialogBoxResult
        Get
            Return Me.m_result
        End Get
    End Property


    ''' <summary>
    ''' Get DialogRadioResult
    ''' </summary>
    Public ReadOnly Property DialogRadioResult() As DialogBoxResult
        Get
            Return CType(Me.m_resultRadio, DialogBoxResult)
        End Get
    End Property


    ''' <summary>
    ''' Set custom return value
    ''' </summary>
    Private Sub btn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn1.Click, btn2.Click, btn3.Click

        ' Get clicked button
        Dim btnName As String = DirectCast(sender, Button).Text

        ' Set return value
        If btnName = Me.btn1.Text Then
            Me.m_result = DialogBoxResult.Button1
        ElseIf btnName = Me.btn2.Text Then
            Me.m_result = DialogBoxResult.Button2
        ElseIf btnName = Me.btn3.Text Then
            Me.m_result = DialogBoxResult.Button3
        End If

        ' Close MessageBox if no closing event is attached to it
        If DirectCast(sender, Button).DialogResult = Windows.Forms.DialogResult.None Then
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Set custom return value of RadioButton
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged

        ' Get clicked button
        Dim btnName As String = DirectCast(sender, RadioButton).Text

        ' Set return value
        If btnName = Me.RadioButton1.Text Then
            Me.m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton1
        ElseIf btnName = Me.RadioButton2.Text Then
            Me.m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton2
        ElseIf btnName = Me.RadioButton3.Text Then
            Me.m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton3
        ElseIf btnName = Me.RadioButton4.Text Then
            Me.m_resultRadio = Global.MibeRex.DialogRadioResult.RadioButton4
        End If
    End Sub

#End Region

    Private m_minWidth As Integer
    Private m_minHeight As Integer
    Private m_minButtonRowWidth As Integer
    Private Const FORM_Y_MARGIN As Integer = 10
    Private Const FORM_X_MARGIN As Integer = 16
    Private Const BUTTON_SPACE As Integer = 5
    Private Const CHECKBOX_SPACE As Integer = 15
    Private Const TEXT_Y_MARGIN As Integer = 3
    Private Const SHRINK_FACTOR As Integer = 25
    Private m_sysIcon As Icon
    Private m_result As DialogBoxResult
    Private m_resultRadio As DialogRadioResult

End Class
