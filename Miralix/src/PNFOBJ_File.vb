Option Strict Off

''' <summary>
''' An image, file or audio reference on the wire (OBJ_File): start and end position (8 bytes
''' each), the angle ×1000 as Int32, then the UTF-8 URL up to the end of the object.
''' </summary>
Public Class PNFOBJ_File
    Private m_File As OBJ_File

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' 16 bytes of positions and 4 of angle come before the URL; a 30-byte URL gives 50.
            Return 20 + m_File.url.Length
        End Get
    End Property

    Public ReadOnly Property GetUrl() As String
        Get
            Return System.Text.Encoding.UTF8.GetString(m_File.url).TrimEnd(ChrW(0))
        End Get
    End Property

    Public ReadOnly Property GetStartPoint() As Point
        Get
            Return m_File.posSt.GetPos
        End Get
    End Property

    Public ReadOnly Property GetEndPoint() As Point
        Get
            Return m_File.posEd.GetPos
        End Get
    End Property

    Public ReadOnly Property GetLastAngle() As Double
        Get
            ' The angle travels in thousandths: 12345 on the wire reads as 12.345.
            Return m_File.lastAngle / 1000.0
        End Get
    End Property

    Public WriteOnly Property SetStartPoint() As Point
        Set(ByVal value As Point)
            m_File.posSt = New PNFOBJ_Pos(value)
        End Set
    End Property

    Public WriteOnly Property SetEndPoint() As Point
        Set(ByVal value As Point)
            m_File.posEd = New PNFOBJ_Pos(value)
        End Set
    End Property

    Public Sub New(ByVal sUrl As String)
        ' Only the URL is set; both positions are empty and the angle is zero.
        Me.New(sUrl, PointF.Empty, PointF.Empty, 0)
    End Sub

    Public Sub New(ByVal sUrl As String, ByVal ptStart As PointF, ByVal ptEnd As PointF, ByVal dAngle As Double)
        ' Point.Round rounds each coordinate to the nearest integer, so fractional positions do
        ' not reach the wire.
        m_File.posSt = New PNFOBJ_Pos(Point.Round(ptStart))
        m_File.posEd = New PNFOBJ_Pos(Point.Round(ptEnd))
        ' CInt rounds to the nearest thousandth, half to even, and throws OverflowException for
        ' angles beyond about ±2147483.
        m_File.lastAngle = CInt(dAngle * 1000)
        m_File.url = System.Text.Encoding.UTF8.GetBytes(sUrl)
    End Sub

    Public Sub New(ByVal base As Byte())
        Dim idx As Integer = -1
        Dim buf(7) As Byte
        ' buf is reused for both positions; PNFOBJ_Pos reads its two Int32 values at once and
        ' keeps nothing of the array.
        Buffer.BlockCopy(base, nArr(idx, 1), buf, 0, 8)
        m_File.posSt = New PNFOBJ_Pos(buf)
        Buffer.BlockCopy(base, nArr(idx, 8), buf, 0, 8)
        m_File.posEd = New PNFOBJ_Pos(buf)
        m_File.lastAngle = BitConverter.ToInt32(base, nArr(idx, 8))
        ' Everything after the first 20 bytes is taken as the URL, so base must end where the
        ' object ends; exactly 20 bytes give an empty URL.
        m_File.url = New Byte(base.Length - 20 - 1) {}
        Buffer.BlockCopy(base, nArr(idx, 4), m_File.url, 0, m_File.url.Length)
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        m_File.posSt.GetBytes.CopyTo(data, nArr(idx, 1))
        m_File.posEd.GetBytes.CopyTo(data, nArr(idx, 8))
        BitConverter.GetBytes(m_File.lastAngle).CopyTo(data, nArr(idx, 8))
        ' The URL goes from offset 20, after posSt at 0, posEd at 8 and the angle at 16.
        m_File.url.CopyTo(data, nArr(idx, 4))
        Return data
    End Function
End Class
