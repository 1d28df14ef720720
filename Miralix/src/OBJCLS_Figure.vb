Public Class PNFOBJ_FigureBase
    ''' <summary>
    ''' The single record behind this wrapper: every Get property reads it, SetValue and SetByte
    ''' replace its members, and StructureToArray turns it into the byte form returned by GetBytes.
    ''' </summary>
    Dim m_figBase As OBJ_FigureBase
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get

    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' The sum covers two positions, two colours, the 4-byte fill alpha and 4 single bytes
            ' (thickness, line type, fill flag, reserved1). With 8-byte positions and colours, as
            ' the 8-byte copies in SetByte assume, this is 16 + 16 + 4 + 4 = 40.
            Return m_figBase.posSt.TotalSize * 2 + m_figBase.l_color.TotalSize * 2 + 4 + 4
        End Get
    End Property
    Public ReadOnly Property GetStartPoint() As Point
        Get
            Return m_figBase.posSt.GetPos
        End Get
    End Property
    Public ReadOnly Property GetEndPoint() As Point
        Get
            Return m_figBase.posEd.GetPos
        End Get
    End Property
    Public ReadOnly Property GetLIneColor() As Color
        Get
            Return m_figBase.l_color.GetColor
        End Get
    End Property
    Public ReadOnly Property GetFillColor() As Color
        Get
            Return m_figBase.f_color.GetColor
        End Get
    End Property
    Public ReadOnly Property GetReserved1() As Byte
        Get
            Return m_figBase.reserved1
        End Get
    End Property
    Public ReadOnly Property GetThick() As Byte
        Get
            Return m_figBase.l_thick
        End Get
    End Property
    Public ReadOnly Property GetLineType() As Byte
        Get
            Return m_figBase.l_Type
        End Get
    End Property
    Public ReadOnly Property GetFillAlpha() As UInt32
        Get
            Return m_figBase.f_alpha
        End Get
    End Property
    Public ReadOnly Property GetFillType() As SByte
        Get
            ' f_Fill only ever holds 1 (filled) or 0 from SetValue, so this conversion cannot
            ' overflow for values that SetValue stores.
            Return CSByte(m_figBase.f_Fill)
        End Get
    End Property

    Public WriteOnly Property SetValue() As CFigure
        Set(ByVal value As CFigure)
            ' Coordinates are stored multiplied by 1000, so a figure starting at (3, 5) is stored
            ' as (3000, 5000). GetStartPoint and GetEndPoint return these scaled values and do not
            ' divide back.
            m_figBase.posSt = New PNFOBJ_Pos(New Point(value.m_ptStart.X * 1000, value.m_ptStart.Y * 1000))
            m_figBase.posEd = New PNFOBJ_Pos(New Point(value.m_ptEnd.X * 1000, value.m_ptEnd.Y * 1000))
            ' Line and fill colour both come from the figure's single m_Color, so the two colour
            ' blocks in the output are always identical when built from a CFigure.
            m_figBase.l_color = New PNFColor(value.m_Color)
            m_figBase.f_color = New PNFColor(value.m_Color)
            ' Alpha is rescaled from 0–255 to 0–1000 using floating-point division: 255 gives
            ' 1000, and 128 gives 501.96, which Convert.ToUInt32 rounds to 502.
            m_figBase.f_alpha = Convert.ToUInt32((value.m_nAlpha / 255) * 1000)
            ' Convert.ToByte raises OverflowException for a thickness below 0 or above 255. The
            ' same applies to the line shape on the next line.
            m_figBase.l_thick = Convert.ToByte(value.m_nThick)
            m_figBase.l_Type = Convert.ToByte(value.m_nLineShape)
            m_figBase.f_Fill = If(value.m_bFillYN, CByte(1), CByte(0))
            ' reserved1 is fixed at 1 whenever the record is built from a CFigure.
            m_figBase.reserved1 = 1
        End Set
    End Property

    ''' <summary>
    ''' Only the object members are created here. Alpha, thickness, line type, fill flag and
    ''' reserved1 keep their zero defaults until SetValue or SetByte runs.
    ''' </summary>
    Sub New()
        m_figBase.posSt = New PNFOBJ_Pos
        m_figBase.posEd = New PNFOBJ_Pos
        m_figBase.l_color = New PNFColor
        m_figBase.f_color = New PNFColor
    End Sub

    Sub New(ByVal tfig As CFigure)
        SetValue = tfig
    End Sub

    ''' <summary>
    ''' base must hold at least the 40-byte layout that StructureToArray writes. Otherwise
    ''' Buffer.BlockCopy or BitConverter throws.
    ''' </summary>
    Sub New(ByVal base As Byte())
        SetByte(base)
    End Sub

    ''' <summary>
    ''' Return object info to Byte Array
    ''' </summary>
    ''' <returns>binary array data</returns>
    ''' <remarks></remarks>
    Function StructureToArray() As Byte()
        ' The buffer is sized from TotalSize, so the offsets below must add up to exactly that
        ' length.
        Dim m_nByteArray As Byte() = New Byte(TotalSize - 1) {}

        Dim tNum As New Integer
        ' tNum starts at -1. Each nArr call here is passed the width of the field written just
        ' before it: 1 for the first call, 8 after a position or colour, 4 after the alpha, and 1
        ' after a single byte. The first call therefore lands on offset 0.
        tNum = -1
        ' Resulting layout: posSt 0–7, posEd 8–15, line colour 16–23, fill colour 24–31, alpha
        ' 32–35, thickness 36, line type 37, fill flag 38, reserved1 39.
        m_figBase.posSt.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 1))
        m_figBase.posEd.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 8))
        m_figBase.l_color.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 8))
        m_figBase.f_color.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 8))
        BitConverter.GetBytes(m_figBase.f_alpha).CopyTo(m_nByteArray, nArr(tNum, 8))
        m_nByteArray(nArr(tNum, 4)) = m_figBase.l_thick
        m_nByteArray(nArr(tNum, 1)) = m_figBase.l_Type
        m_nByteArray(nArr(tNum, 1)) = m_figBase.f_Fill
        m_nByteArray(nArr(tNum, 1)) = m_figBase.reserved1

        Return m_nByteArray
    End Function

    ''' <summary>
    ''' Set value to object
    ''' </summary>
    ''' <param name="base">byte array which Want to copy</param>
    ''' <remarks></remarks>
    Sub SetByte(ByVal base As Byte())
        ' A fresh 8-byte array is allocated before each block copy, so each PNFOBJ_Pos and
        ' PNFColor constructor receives its own array rather than one shared buffer.
        Dim m_nTemp As Byte() = New Byte(7) {}
        Dim tNum As New Integer
        tNum = -1
        ' Offsets follow the same nArr steps as StructureToArray, so bytes produced there read
        ' back into the same fields.
        Buffer.BlockCopy(base, nArr(tNum, 1), m_nTemp, 0, 8)
        m_figBase.posSt = New PNFOBJ_Pos(m_nTemp)
        m_nTemp = New Byte(7) {}
        Buffer.BlockCopy(base, nArr(tNum, 8), m_nTemp, 0, 8)
        m_figBase.posEd = New PNFOBJ_Pos(m_nTemp)
        m_nTemp = New Byte(7) {}
        Buffer.BlockCopy(base, nArr(tNum, 8), m_nTemp, 0, 8)
        m_figBase.l_color = New PNFColor(m_nTemp)
        m_nTemp = New Byte(7) {}
        Buffer.BlockCopy(base, nArr(tNum, 8), m_nTemp, 0, 8)
        m_figBase.f_color = New PNFColor(m_nTemp)
        ' BitConverter uses the machine's byte order on both the writing and the reading side, so
        ' this round trip matches only between machines with the same endianness.
        m_figBase.f_alpha = BitConverter.ToUInt32(base, nArr(tNum, 8))
        m_figBase.l_thick = base(nArr(tNum, 4))
        m_figBase.l_Type = base(nArr(tNum, 1))
        m_figBase.f_Fill = base(nArr(tNum, 1))
        m_figBase.reserved1 = base(nArr(tNum, 1))
    End Sub

End Class

Public Class PNFOBJ_ActionBase
    ''' <summary>
    ''' Six UInt32 fields (background index, calibration index and the calibration rectangle's X, Y,
    ''' width and height) are serialized in that order.
    ''' </summary>
    Private m_ActionBase As OBJ_ActionBase

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Fixed size: six 4-byte unsigned integers.
            Return 24
        End Get
    End Property
    Public ReadOnly Property GetBgIndex() As UInt32
        Get
            Return m_ActionBase.bgIndex
        End Get
    End Property
    Public ReadOnly Property GetCalibrationIndex() As UInt32
        Get
            Return m_ActionBase.calibrationIdx
        End Get
    End Property
    Public ReadOnly Property GetCalibrationRect() As Rectangle
        Get
            ' CInt raises OverflowException for any stored field above Int32.MaxValue.
            Dim m_rect As New Rectangle(CInt(m_ActionBase.calibrationRectX), CInt(m_ActionBase.calibrationRectY), CInt(m_ActionBase.calibrationRectW), CInt(m_ActionBase.calibrationRectH))
            Return m_rect
        End Get
    End Property

    Public WriteOnly Property SetBgIndex() As UInt32
        Set(ByVal value As UInt32)
            m_ActionBase.bgIndex = value
        End Set
    End Property
    Public WriteOnly Property SetCalibrationIndex() As UInt32
        Set(ByVal value As UInt32)
            m_ActionBase.calibrationIdx = value
        End Set
    End Property

    Public WriteOnly Property SetCalibrationRect() As Rectangle
        Set(ByVal value As Rectangle)
            ' Setting the rectangle also overwrites the calibration index with a value derived
            ' from it. An index set earlier through SetCalibrationIndex is therefore lost, so to
            ' keep a specific index, set it after the rectangle.
            SetCalibrationIndex = CUInt(CInt(GetCaliSizeFromWorkToStream(value)))
            ' CUInt raises OverflowException for a negative X, Y, width or height.
            m_ActionBase.calibrationRectX = CUInt(value.X)
            m_ActionBase.calibrationRectY = CUInt(value.Y)
            m_ActionBase.calibrationRectW = CUInt(value.Width)
            m_ActionBase.calibrationRectH = CUInt(value.Height)
        End Set
    End Property
    Public WriteOnly Property SetByte() As Byte()
        Set(ByVal value As Byte())
            Dim tNum As Integer = -1
            Dim m_nByteArray As Byte() = New Byte(TotalSize - 1) {}
            ' Fields are read at offsets 0, 4, 8, 12, 16 and 20, mirroring StructureToArray, so
            ' value needs at least 24 bytes.
            m_ActionBase.bgIndex = BitConverter.ToUInt32(value, nArr(tNum, 1))
            m_ActionBase.calibrationIdx = BitConverter.ToUInt32(value, nArr(tNum, 4))
            m_ActionBase.calibrationRectX = BitConverter.ToUInt32(value, nArr(tNum, 4))
            m_ActionBase.calibrationRectY = BitConverter.ToUInt32(value, nArr(tNum, 4))
            m_ActionBase.calibrationRectW = BitConverter.ToUInt32(value, nArr(tNum, 4))
            m_ActionBase.calibrationRectH = BitConverter.ToUInt32(value, nArr(tNum, 4))
        End Set

    End Property
    Sub New()
    End Sub
    ''' <summary>
    ''' bgIndex is set first and the rectangle second, so the calibration index ends up as the one
    ''' derived from caliRect.
    ''' </summary>
    Sub New(ByVal bgIndex As UInt32, ByVal caliRect As Rectangle)
        SetBgIndex = bgIndex
        SetCalibrationRect = caliRect
    End Sub
    Sub New(ByVal base As Byte())
        SetByte = base
    End Sub


    Function StructureToArray() As Byte()

        Dim m_nByteArray As Byte() = New Byte(TotalSize - 1) {}
        Dim tNum As Integer = -1

        BitConverter.GetBytes(m_ActionBase.bgIndex).CopyTo(m_nByteArray, nArr(tNum, 1))
        BitConverter.GetBytes(m_ActionBase.calibrationIdx).CopyTo(m_nByteArray, nArr(tNum, 4))
        BitConverter.GetBytes(m_ActionBase.calibrationRectX).CopyTo(m_nByteArray, nArr(tNum, 4))
        BitConverter.GetBytes(m_ActionBase.calibrationRectY).CopyTo(m_nByteArray, nArr(tNum, 4))
        BitConverter.GetBytes(m_ActionBase.calibrationRectW).CopyTo(m_nByteArray, nArr(tNum, 4))
        BitConverter.GetBytes(m_ActionBase.calibrationRectH).CopyTo(m_nByteArray, nArr(tNum, 4))
        Return m_nByteArray


    End Function
End Class

Public Class PNFOBJ_TextSelect
    ''' <summary>
    ''' Must be set before SetValue is assigned. The byte-array constructor calls SetValue
    ''' immediately, so with it the flag is still False when the bytes are parsed.
    ''' </summary>
    Public m_TextHtml As Boolean
    Private m_textSelect As OBJ_TextSelect
    ''' <summary>
    ''' Raw UTF-8 text bytes, sized exactly to the encoded text with no terminator. The serialized
    ''' text block takes its length from this array.
    ''' </summary>
    Private m_szInput As Byte()


    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Total record size is the fixed header from Length plus the variable text bytes.
            Return Length + m_szInput.Length
        End Get
    End Property
    Public ReadOnly Property Length() As Integer
        Get
            ' Fixed header: two positions, 8 bytes for the font size Double, 8 single bytes
            ' (style, align, reserved2–7), the colour block and a 128-byte font name. With 8-byte
            ' positions and colour this is 16 + 8 + 8 + 8 + 128 = 168.
            Return m_textSelect.posSt.TotalSize * 2 + 8 + 8 + m_textSelect.fontColor.TotalSize + 128
        End Get
    End Property
    Public ReadOnly Property GetStartPoint() As Point
        Get
            Return m_textSelect.posSt.GetPos
        End Get
    End Property
    Public ReadOnly Property GetEndPoint() As Point
        Get
            Return m_textSelect.posEd.GetPos
        End Get
    End Property
    Public ReadOnly Property GetStyle() As Integer
        Get
            Return Convert.ToInt32(m_textSelect.style)
        End Get
    End Property
    Public ReadOnly Property GetAlign() As Byte
        Get
            Return m_textSelect.align
        End Get
    End Property

    Public ReadOnly Property GetReserved2() As Byte
        Get
            Return m_textSelect.reserved2
        End Get
    End Property

    Public ReadOnly Property GetReserved3() As Byte
        Get
            Return m_textSelect.reserved3
        End Get
    End Property

    Public ReadOnly Property GetFontName() As String
        Get
            ' The 128-byte name field is zero-padded, so the padding is trimmed off. A 5-byte name
            ' yields 5 characters, not 128.
            Return System.Text.Encoding.UTF8.GetString(m_textSelect.fontName).Trim(Chr(0))
        End Get
    End Property
    Public ReadOnly Property GetFont() As Font
        Get
            ' Each read builds a new Font measured in points from the stored name and size. The
            ' caller owns the returned object.
            Return New Font(GetFontName, Convert.ToSingle(m_textSelect.fontSize), GraphicsUnit.Point)
        End Get
    End Property
    Public ReadOnly Property GetFontSize() As Double
        Get
            Return m_textSelect.fontSize
        End Get
    End Property
    Public ReadOnly Property GetFontColor() As Color
        Get
            Return m_textSelect.fontColor.GetColor
        End Get
    End Property

    Public ReadOnly Property GetTextLength() As Integer
        Get
            Return m_szInput.Length
        End Get
    End Property
    Public ReadOnly Property GetText() As String
        Get
            ' NUL characters at either end are trimmed. This also strips the zero tail left in
            ' m_szInput by the HTML branch of SetValue.
            Return System.Text.Encoding.UTF8.GetString(m_szInput).Trim(Chr(0))
        End Get
    End Property


    Public WriteOnly Property SetStartPoint() As Point
        Set(ByVal value As Point)
            m_textSelect.posSt = New PNFOBJ_Pos(value)
        End Set
    End Property
    Public WriteOnly Property SetEndPoint() As Point
        Set(ByVal value As Point)
            m_textSelect.posEd = New PNFOBJ_Pos(value)
        End Set
    End Property
    Public WriteOnly Property SetStyle() As Integer
        Set(ByVal value As Integer)
            m_textSelect.style = Convert.ToByte(value)
        End Set
    End Property
    Public WriteOnly Property SetFontName() As String
        Set(ByVal value As String)
            ' The field is reset to 128 zero bytes before the UTF-8 name is copied in. A name
            ' encoding to more than 128 bytes makes CopyTo throw, for example 43 three-byte
            ' characters (129 bytes).
            m_textSelect.fontName = New Byte(127) {}
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_textSelect.fontName, 0)
        End Set

    End Property
    Public WriteOnly Property SetFontSize() As Double
        Set(ByVal value As Double)
            m_textSelect.fontSize = value
        End Set
    End Property
    Public WriteOnly Property SetAlign() As Integer
        Set(ByVal value As Integer)
            m_textSelect.align = Convert.ToByte(value)
        End Set
    End Property
    Public WriteOnly Property SetFontColor() As Color
        Set(ByVal value As Color)
            m_textSelect.fontColor = New PNFColor(value)
        End Set
    End Property
    Public WriteOnly Property SetText() As String
        Set(ByVal value As String)
            ' The buffer length is the UTF-8 byte count, not the character count: "héllo" becomes
            ' 6 bytes.
            Dim m_ByteValue = System.Text.Encoding.UTF8.GetBytes(value)
            m_szInput = New Byte(m_ByteValue.Length - 1) {}
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_szInput, 0)
        End Set
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim nNum As Integer = -1
            Dim tColor As Color
            Dim m_nTemp As Byte() = New Byte(7) {}
            Dim m_Arrtemp As Byte()
            ' Parsing walks the same offsets as StructureToArray: positions at 0 and 8, font size
            ' at 16, style at 24, then align and reserved2–7 one byte each.
            Buffer.BlockCopy(value, nArr(nNum, 1), m_nTemp, 0, 8)
            m_textSelect.posSt = New PNFOBJ_Pos(m_nTemp)
            m_nTemp = New Byte(7) {}
            Buffer.BlockCopy(value, nArr(nNum, 8), m_nTemp, 0, 8)
            m_textSelect.posEd = New PNFOBJ_Pos(m_nTemp)
            m_textSelect.fontSize = BitConverter.ToDouble(value, nArr(nNum, 8))
            m_textSelect.style = value(nArr(nNum, 8))
            m_textSelect.align = value(nArr(nNum, 1))
            m_textSelect.reserved2 = value(nArr(nNum, 1))
            m_textSelect.reserved3 = value(nArr(nNum, 1))
            m_textSelect.reserved4 = value(nArr(nNum, 1))
            m_textSelect.reserved5 = value(nArr(nNum, 1))
            m_textSelect.reserved6 = value(nArr(nNum, 1))
            m_textSelect.reserved7 = value(nArr(nNum, 1))
            ' A new PNFColor is created first so that its TotalSize gives the width of the colour
            ' block to copy, starting right after reserved7.
            m_textSelect.fontColor = New PNFColor
            m_Arrtemp = New Byte(m_textSelect.fontColor.TotalSize - 1) {}
            Buffer.BlockCopy(value, nArr(nNum, 1), m_Arrtemp, 0, m_textSelect.fontColor.TotalSize)
            m_textSelect.fontColor.SetValueWithByte = m_Arrtemp
            tColor = m_textSelect.fontColor.GetColor
            ' A stored alpha of 0 or 1 is treated as a 0–1 fraction and scaled: 1 becomes 255 and
            ' 0 stays 0. Any alpha of 2 or more is kept unchanged.
            If tColor.A <= 1 Then
                m_textSelect.fontColor.SetValue = Color.FromArgb(tColor.A * 255, tColor.R, tColor.G, tColor.B)
            End If

            m_textSelect.fontName = New Byte(127) {}
            Buffer.BlockCopy(value, nArr(nNum, 8), m_textSelect.fontName, 0, 128)
            ' Everything past the fixed header is treated as text. For a 180-byte record with a
            ' 168-byte header, 12 text bytes are read.
            m_szInput = New Byte(value.Length - Length - 1) {}
            If (m_TextHtml) Then
                ' In HTML mode the text starts 16 bytes later and is 16 bytes shorter. The array
                ' keeps its full size, so its last 16 bytes stay zero.
                Buffer.BlockCopy(value, nArr(nNum, 128) + 16, m_szInput, 0, value.Length - Length - 16)
            Else
                Buffer.BlockCopy(value, nArr(nNum, 128), m_szInput, 0, value.Length - Length)
            End If
            ' The format fills {0} with the decoded text, {1} with the start point and {2} with
            ' the end point.
            ConsoleWriteLine("SetValue Initial start={1} end={2} GetText={0}", GetText, m_textSelect.posSt.GetPos, m_textSelect.posEd.GetPos)
        End Set
    End Property

    Sub New()
        m_textSelect.posSt = New PNFOBJ_Pos
        m_textSelect.posEd = New PNFOBJ_Pos
        m_textSelect.fontColor = New PNFColor
        m_textSelect.fontName = New Byte(127) {}
    End Sub

    Sub New(ByVal _base As Byte())
        SetValue = _base
    End Sub

    ''' <summary>
    ''' The points are stored as given, without the ×1000 scaling PNFOBJ_FigureBase applies. Style
    ''' and the reserved bytes are left at zero.
    ''' </summary>
    Sub New(ByVal tfig As CFigure, ByVal ptStart As Point, ByVal ptEnd As Point)
        SetStartPoint = ptStart
        SetEndPoint = ptEnd
        SetFontName = tfig.m_FontName
        SetFontSize = tfig.m_FontSize
        SetFontColor = tfig.m_Color
        SetText = tfig.m_text
        SetAlign = tfig.m_Align
    End Sub

    Sub New(ByVal sFontName As String, ByVal nFontSize As Double, ByVal _fontColor As Color, ByVal sText As String, _
            ByVal ptStart As Point, ByVal ptEnd As Point, ByVal align As Integer)
        SetStartPoint = ptStart
        SetEndPoint = ptEnd
        SetFontName = sFontName
        SetFontSize = nFontSize
        SetFontColor = _fontColor
        SetText = sText
        SetAlign = align
    End Sub

    ''' <summary>
    ''' Object to Array
    ''' </summary>
    ''' <returns>Byte array</returns>
    ''' <remarks></remarks>
    Function StructureToArray() As Byte()
        ' Writing mirrors the offsets read by SetValue in its non-HTML branch. m_szInput must
        ' already be set, because TotalSize includes its length.
        Dim m_nByteArray As Byte() = New Byte(TotalSize - 1) {}
        Dim tNum As Integer = -1
        m_textSelect.posSt.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 1))
        m_textSelect.posEd.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 8))
        BitConverter.GetBytes(m_textSelect.fontSize).CopyTo(m_nByteArray, nArr(tNum, 8))
        m_nByteArray(nArr(tNum, 8)) = m_textSelect.style
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.align
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved2
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved3
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved4
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved5
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved6
        m_nByteArray(nArr(tNum, 1)) = m_textSelect.reserved7
        m_textSelect.fontColor.GetBytes.CopyTo(m_nByteArray, nArr(tNum, 1))
        ' The font name begins right after the colour block, whose width comes from its TotalSize.
        Buffer.BlockCopy(m_textSelect.fontName, 0, m_nByteArray, nArr(tNum, m_textSelect.fontColor.TotalSize), 128)
        ' The text follows the 128-byte font name directly, with no 16-byte gap, so output matches
        ' what SetValue expects when m_TextHtml is False.
        Buffer.BlockCopy(m_szInput, 0, m_nByteArray, nArr(tNum, 128), m_szInput.Length)
        Return m_nByteArray
    End Function


End Class
