''' <summary>
''' Holds one form field's name, page number, position and size, and whether it is signed, each
''' exposed through a plain read-write property. The constructor is the only code that does any
''' work. It copies its arguments into those properties and turns the floating-point coordinates
''' into whole numbers as it does so.
''' </summary>
Public Class FormField
    Sub New(ByVal pname As String, ByVal pPage As Integer, _
            ByVal px As Double, ByVal py As Double, _
            ByVal pxlen As Double, ByVal pylen As Double, _
            ByVal SignedOrNot As Boolean)
        FieldName = pname
        pageNumber = pPage
        ' CInt rounds to the nearest integer, and a value exactly halfway goes to the even
        ' neighbour, so 12.5 becomes 12 and 13.5 becomes 14. A value outside the Integer range
        ' throws an OverflowException.
        xLoc = CInt(px)
        yLoc = CInt(py)
        ' Sizes are rounded the same way, so a width of 0.4 is stored as 0.
        xSize = CInt(pxlen)
        ySize = CInt(pylen)
        Signed = SignedOrNot
    End Sub
    Private psigned As Boolean
    Private ppageNum As Integer
    Private pySize As Integer
    Private pxSize As Integer
    Private pFieldName As String
    Private pyLoc As Integer
    Private pxLoc As Integer
    Public Property Signed() As Boolean
        Get
            Return psigned
        End Get
        Set(ByVal value As Boolean)
            psigned = value
        End Set
    End Property
    Public Property pageNumber() As Integer
        Get
            Return ppageNum
        End Get
        Set(ByVal value As Integer)
            ppageNum = value
        End Set
    End Property
    Public Property ySize() As Integer
        Get
            Return pySize
        End Get
        Set(ByVal value As Integer)
            pySize = value
        End Set
    End Property
    Public Property xSize() As Integer
        Get
            Return pxSize
        End Get
        Set(ByVal value As Integer)
            pxSize = value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return pFieldName
        End Get
        Set(ByVal value As String)
            pFieldName = value
        End Set
    End Property
    Public Property yLoc() As Integer
        Get
            Return pyLoc
        End Get
        Set(ByVal value As Integer)
            pyLoc = value
        End Set
    End Property
    Public Property xLoc() As Integer
        Get
            Return pxLoc
        End Get
        Set(ByVal value As Integer)
            pxLoc = value
        End Set
    End Property
End Class
