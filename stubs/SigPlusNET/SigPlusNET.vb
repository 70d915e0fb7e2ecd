' Stand-in for the signature pad control Evrinex.SigPlusNET: there is no pad here, so the mouse
' draws on the control. It keeps the strokes, draws them for GetSigImage, and writes and reads them
' in its own text .sig format. Only the members that RUBSTAMP's Form1 calls are here.
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class SigPlusNET
    Inherits Control

    Private ReadOnly strokes As New List(Of List(Of Point))
    Private current As List(Of Point)
    Private tabletState As Integer
    Private tabletType As Integer
    Private comPort As Integer
    Private imageXSize As Integer = 300
    Private imageYSize As Integer = 90
    Private justifyMode As Integer
    Private compressionMode As Integer
    Private encryptionMode As Integer
    Private keyString As String = ""

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    ' 1 turns capture on, 0 off; strokes are only taken while it is on.
    Public Sub SetTabletState(ByVal state As Integer)
        tabletState = state
        If state = 0 Then current = Nothing
    End Sub

    ''' <summary>
    ''' The type is stored but never read; the real control uses it to choose how it talks to the
    ''' pad.
    ''' </summary>
    Public Sub SetTabletType(ByVal type As Integer)
        tabletType = type
    End Sub

    ''' <summary>
    ''' Stored only; no serial port is opened, unlike the real control.
    ''' </summary>
    Public Sub SetTabletComPort(ByVal port As Integer)
        comPort = port
    End Sub

    Public Sub ClearTablet()
        strokes.Clear()
        current = Nothing
        Invalidate()
    End Sub

    Public Function GetNumberOfStrokes() As Integer
        Return strokes.Count
    End Function

    Public Function NumberOfTabletPoints() As Integer
        Return strokes.Sum(Function(s) s.Count)
    End Function

    Public Sub SetImageXSize(ByVal size As Integer)
        imageXSize = size
    End Sub

    Public Sub SetImageYSize(ByVal size As Integer)
        imageYSize = size
    End Sub

    ' 0 maps the pad's area onto the image; any other mode fits the signature itself, centred.
    Public Sub SetJustifyMode(ByVal mode As Integer)
        justifyMode = mode
    End Sub

    ''' <summary>
    ''' The mode only goes into the file header that ImportSigFile checks; the strokes are never
    ''' compressed, as the real control would compress them.
    ''' </summary>
    Public Sub SetSigCompressionMode(ByVal mode As Integer)
        compressionMode = mode
    End Sub

    ''' <summary>
    ''' The mode only goes into the file header that ImportSigFile checks; the strokes are written
    ''' as plain text, whereas the real control encrypts the signature data.
    ''' </summary>
    Public Sub SetEncryptionMode(ByVal mode As Integer)
        encryptionMode = mode
    End Sub

    ''' <summary>
    ''' Stored but never read, so nothing here is encrypted with it.
    ''' </summary>
    Public Sub SetKeyString(ByVal key As String)
        keyString = key
    End Sub

    Public Function GetSigImage() As Image
        Dim bmp As New Bitmap(imageXSize, imageYSize)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            Dim area As New RectangleF(0, 0, Math.Max(Width, 1), Math.Max(Height, 1))
            Dim all = strokes.SelectMany(Function(s) s).ToList()
            If justifyMode <> 0 AndAlso all.Count > 0 Then
                Dim minX = all.Min(Function(p) p.X), minY = all.Min(Function(p) p.Y)
                area = New RectangleF(minX, minY, Math.Max(all.Max(Function(p) p.X) - minX, 1), Math.Max(all.Max(Function(p) p.Y) - minY, 1))
            End If
            Dim scale = Math.Min((imageXSize - 4) / area.Width, (imageYSize - 4) / area.Height)
            Dim offX = (imageXSize - area.Width * scale) / 2, offY = (imageYSize - area.Height * scale) / 2
            g.TranslateTransform(CSng(offX), CSng(offY))
            g.ScaleTransform(CSng(scale), CSng(scale))
            g.TranslateTransform(-area.X, -area.Y)
            DrawStrokes(g, CSng(2 / scale))
        End Using
        Return bmp
    End Function

    ' The file is text: a header with the modes it was written with, then one line of x,y points per
    ' stroke. A file written with other modes is refused, as the caller expects.
    Public Sub ExportSigFile(ByVal fileName As String)
        Using w As New StreamWriter(fileName)
            w.WriteLine("SIG {0} {1} {2} {3}", compressionMode, encryptionMode, Width, Height)
            For Each s In strokes
                w.WriteLine(String.Join(" ", s.Select(Function(p) p.X & "," & p.Y)))
            Next
        End Using
    End Sub

    Public Sub ImportSigFile(ByVal fileName As String)
        Dim lines = File.ReadAllLines(fileName)
        Dim head = If(lines.Length > 0, lines(0).Split(" "c), New String() {})
        If head.Length < 3 OrElse head(0) <> "SIG" OrElse CInt(head(1)) <> compressionMode OrElse CInt(head(2)) <> encryptionMode Then
            Throw New InvalidDataException("The file was not written with the current compression and encryption modes.")
        End If
        strokes.Clear()
        For Each line In lines.Skip(1).Where(Function(l) l.Trim <> "")
            strokes.Add(line.Split(" "c).Select(Function(xy) New Point(CInt(xy.Split(","c)(0)), CInt(xy.Split(","c)(1)))).ToList())
        Next
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If tabletState = 0 OrElse e.Button <> MouseButtons.Left Then Exit Sub
        current = New List(Of Point) From {e.Location}
        strokes.Add(current)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If current Is Nothing Then Exit Sub
        current.Add(e.Location)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        current = Nothing
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.Clear(BackColor)
        DrawStrokes(e.Graphics, 2)
    End Sub

    Private Sub DrawStrokes(ByVal g As Graphics, ByVal penWidth As Single)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Using pen As New Pen(ForeColor, penWidth)
            For Each s In strokes
                If s.Count = 1 Then
                    g.FillRectangle(pen.Brush, s(0).X, s(0).Y, penWidth, penWidth)
                Else
                    g.DrawLines(pen, s.ToArray())
                End If
            Next
        End Using
    End Sub
End Class
