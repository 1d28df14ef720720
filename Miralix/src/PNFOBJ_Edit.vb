''' <summary>
''' Converts an edit command to a byte buffer and back. The buffer holds a fixed header of five
''' 4-byte values, a color block, opacity and z-order, a text-size block, a figure count and a text
''' length, and then one payload chosen by the low four bits of nextStep. A low nibble of 5 carries
''' a PNFOBJ_TextSelect, 6 carries a PNFOBJ_Edit_Line_Item, and any other value carries figureCnt
''' PNFOBJ_Edit_Item records of 16 bytes each. TotalSize, SetValue and StructureToArray all branch
''' on that same nibble, so the step must be set before the payload is attached or the object is
''' packed. Setters scale fractional inputs by 1000 into whole numbers, and SetFigCount adds rather
''' than assigns, which AddEditItem uses to keep figureCnt equal to the item list count.
''' </summary>
Public Class PNFOBJ_Edit
    Private m_edit As OBJ_Edit
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Only the low nibble counts here, so a step of &H25 is sized as text (5) just as &H05
            ' is. SetValue and StructureToArray use the same mask, so the three stay consistent.
            If (m_edit.nextStep And &HF) = 5 Then
                Return Length() + txtSelect.TotalSize()
            ElseIf (m_edit.nextStep And &HF) = 6 Then
                Return Length() + editLine.TotalSize()
            Else
                Dim editItem As New PNFOBJ_Edit_Item
                ' A throwaway item is built only to read the fixed record size (16). With a
                ' 48-byte header and figureCnt 3 the total is 48 + 3 * 16 = 96.
                Return Length() + m_edit.figureCnt * editItem.TotalSize()
            End If
        End Get
    End Property

    Public ReadOnly Property GetStartPoint() As System.Drawing.Point
        Get
            ' Reads from txtSelect, which is set only by SetText or by SetValue when the step
            ' nibble is 5, so these text accessors need a text edit loaded first.
            Return txtSelect.GetStartPoint
        End Get
    End Property
    Public ReadOnly Property GetEndPoint() As System.Drawing.Point
        Get
            Return txtSelect.GetEndPoint
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            ' Header size is five 4-byte values (20), the color block, opacity and z-order (8),
            ' the text-size block, then figure count and text length (8). With a 4-byte color and
            ' an 8-byte text size, as the field comments give, this is 20 + 4 + 8 + 8 + 8 = 48.
            Return 20 + m_edit.color.TotalSize + 8 + m_edit.textSize.TotalSize + 8
        End Get
    End Property

    ''' <summary>
    ''' Tells SetValue whether a text payload carries 16 extra bytes, so the byte constructors set
    ''' it before parsing.
    ''' </summary>
    Public m_TextHtml As Boolean
    ''' <summary>
    ''' Builds an empty figure edit with no payload attached. Scales and opacity are stored as 1000,
    ''' which is what the scaling setters produce for an input of 1.0.
    ''' </summary>
    Public Sub New()
        m_edit.figureSize = 0
        m_edit.nextStep = &H0
        m_edit.lastScaleW = 1000
        m_edit.lastScaleH = 1000
        m_edit.lastAngle = 0
        m_edit.color = New PNFColor
        m_edit.opacity = 1000
        m_edit.zOrder = 0
        m_edit.textSize = New PNFOBJ_Pos()
        m_edit.figureCnt = 0
        m_edit.textLength = 0

        editFig.Clear()
    End Sub

    Public Sub New(ByVal value As Byte())
        ' Must be set before SetValue, which reads it when the step nibble is 5.
        m_TextHtml = False
        ' SetValue uses color.TotalSize and textSize.TotalSize to size and offset its reads, so
        ' both blocks must exist before parsing.
        m_edit.color = New PNFColor
        m_edit.textSize = New PNFOBJ_Pos
        editFig.Clear()
        SetValue() = value
    End Sub
    Public Sub New(ByVal value As Byte(), ByVal bHtml As Boolean)
        m_TextHtml = bHtml
        m_edit.color = New PNFColor
        m_edit.textSize = New PNFOBJ_Pos
        editFig.Clear()
        SetValue() = value
    End Sub

    Public Sub New(ByVal figSize As Integer, ByVal _step As Integer, ByVal _scaleW As Double, ByVal _scaleH As Double, ByVal _angle As Double, _
                   ByVal _color As System.Drawing.Color, ByVal _opacity As Integer, ByVal _zOrder As Integer, ByVal _textSize As System.Drawing.Point, ByVal _textLength As Integer)
        ' Each setter applies its own scaling, so figSize 2 is stored as 2000 and an angle of 90.5
        ' as 90500.
        SetFigureSize() = figSize
        SetNextStep() = _step
        SetLastScaleWidth() = _scaleW
        SetLastScaleHeight() = _scaleH
        SetLastAngle() = _angle
        ' SetColor and SetTextSize create their blocks when missing, and this constructor relies
        ' on that because it creates neither.
        SetColor() = _color
        SetOpacity() = _opacity
        SetZOrder() = _zOrder
        SetTextSize() = _textSize
        ' SetFigCount adds its argument, so passing 0 leaves the count at its starting value, and
        ' items are counted later as AddEditItem adds them.
        SetFigCount() = 0
        SetTextLength() = _textLength

        editFig.Clear()
    End Sub
    Public ReadOnly Property GetChangedText() As String
        Get
            Return txtSelect.GetText
        End Get
    End Property
    Public ReadOnly Property GetChangedTextFont() As String
        Get
            Return txtSelect.GetFontName
        End Get
    End Property

    Public ReadOnly Property GetChangedTextSize() As Double
        Get
            Return txtSelect.GetFontSize
        End Get
    End Property
    Public ReadOnly Property GetChangedTextColor() As System.Drawing.Color
        Get
            Return txtSelect.GetFontColor
        End Get
    End Property

    Public ReadOnly Property GetChangedTextAlign() As Integer
        Get
            Return txtSelect.GetAlign
        End Get
    End Property
    Public ReadOnly Property GetLineEdit() As PNFOBJ_Edit_Line_Item
        Get
            Return editLine
        End Get
    End Property
    Public WriteOnly Property SetText() As PNFOBJ_TextSelect
        Set(ByVal value As PNFOBJ_TextSelect)
            txtSelect = value
            txtSelect.SetText = value.GetText
        End Set
    End Property
    Public WriteOnly Property SetEditLine() As PNFOBJ_Edit_Line_Item
        Set(ByVal value As PNFOBJ_Edit_Line_Item)
            editLine = value
        End Set
    End Property

    Public WriteOnly Property SetFigureSize() As Integer
        Set(ByVal value As Integer)
            ' Stored in thousandths, so 3 becomes 3000, and GetFigureSize returns the stored value
            ' rather than the original.
            m_edit.figureSize = value * 1000
        End Set
    End Property
    Public WriteOnly Property SetNextStep() As Integer
        Set(ByVal value As Integer)
            m_edit.nextStep = value
        End Set
    End Property
    Public WriteOnly Property SetLastScaleWidth() As Double
        Set(ByVal value As Double)
            ' A width scale of 1.5 is stored as 1500, and the matching getter hands back the
            ' scaled number.
            m_edit.lastScaleW = value * 1000
        End Set
    End Property
    Public WriteOnly Property SetLastScaleHeight() As Double
        Set(ByVal value As Double)
            m_edit.lastScaleH = value * 1000
        End Set
    End Property
    Public WriteOnly Property SetLastAngle() As Double
        Set(ByVal value As Double)
            m_edit.lastAngle = value * 1000
        End Set
    End Property
    Public WriteOnly Property SetColor() As Drawing.Color
        Set(ByVal value As Drawing.Color)
            If m_edit.color Is Nothing Then
                m_edit.color = New PNFColor
            End If
            ' Writes through SetValue into the existing PNFColor instead of replacing the object.
            m_edit.color.SetValue() = value
        End Set
    End Property
    Public WriteOnly Property SetOpacity() As Double
        Set(ByVal value As Double)
            m_edit.opacity = value * 1000
        End Set
    End Property
    Public WriteOnly Property SetZOrder() As Integer
        Set(ByVal value As Integer)
            m_edit.zOrder = value
        End Set
    End Property

    Public WriteOnly Property SetTextSize() As Drawing.Point
        Set(ByVal value As Drawing.Point)
            If m_edit.textSize Is Nothing Then
                m_edit.textSize = New PNFOBJ_Pos
            End If
            m_edit.textSize.SetValue() = value
        End Set
    End Property
    Public WriteOnly Property SetFigCount() As Integer
        Set(ByVal value As Integer)
            ' Adds rather than assigns. AddEditItem passes 1 per item, which keeps figureCnt equal
            ' to the number of entries in editFig when every item arrives that way.
            m_edit.figureCnt += value
        End Set
    End Property
    Public WriteOnly Property SetTextLength() As Integer
        Set(ByVal value As Integer)
            m_edit.textLength = value
        End Set
    End Property
    Public WriteOnly Property AddEditItemWithFigure() As CFigure
        Set(ByVal value As CFigure)
            ' The figure's center is scaled by 1000 into whole numbers, so a center at (12.5,
            ' 3.25) becomes (12500, 3250).
            Dim ptFigure As PointF = value.GetCenterPoint
            AddEditItem() = New PNFOBJ_Edit_Item(value.m_ObjSeq, ptFigure.X * 1000, ptFigure.Y * 1000)
        End Set
    End Property
    Public WriteOnly Property AddEditItem() As PNFOBJ_Edit_Item
        Set(ByVal value As PNFOBJ_Edit_Item)
            ' Adding to the list and raising the count together is what lets StructureToArray
            ' index editFig up to figureCnt - 1.
            editFig.Add(value)
            SetFigCount() = 1
        End Set
    End Property

    Public ReadOnly Property GetFigureSize() As Integer
        Get
            Return m_edit.figureSize
        End Get
    End Property
    Public ReadOnly Property GetNextStep() As Integer
        Get
            Return m_edit.nextStep
        End Get
    End Property
    Public ReadOnly Property GetLastScaleWidth() As Integer
        Get
            Return m_edit.lastScaleW
        End Get
    End Property
    Public ReadOnly Property GetLastScaleHeight() As Integer
        Get
            Return m_edit.lastScaleH
        End Get
    End Property
    Public ReadOnly Property GetLastAngle() As Integer
        Get
            Return m_edit.lastAngle
        End Get
    End Property
    Public ReadOnly Property GetColor() As System.Drawing.Color
        Get
            ' Relies on color existing, which each constructor ensures either directly or through
            ' SetColor.
            Return m_edit.color.GetColor
        End Get
    End Property
    Public ReadOnly Property GetOpacity() As Integer
        Get
            Return m_edit.opacity
        End Get
    End Property
    Public ReadOnly Property GetZOrder() As Integer
        Get
            Return m_edit.zOrder
        End Get
    End Property

    Public ReadOnly Property GetTextSize() As System.Drawing.Point
        Get
            Return m_edit.textSize.GetPos
        End Get
    End Property
    Public ReadOnly Property GetFigCount() As Integer
        Get
            Return m_edit.figureCnt
        End Get
    End Property

    Public ReadOnly Property GetTextLength() As Integer
        Get
            Return m_edit.textLength
        End Get
    End Property

    ''' <summary>
    ''' Figure records for the default step. AddEditItem or SetValue fills it, and StructureToArray
    ''' writes it out in list order.
    ''' </summary>
    Private editFig As Generic.List(Of PNFOBJ_Edit_Item) = New Generic.List(Of PNFOBJ_Edit_Item)
    Private txtSelect As PNFOBJ_TextSelect
    Private editLine As PNFOBJ_Edit_Line_Item

    ''' <summary>
    ''' Returns Nothing rather than throwing when nIndex is past the end. A negative index still
    ''' reaches the list indexer, which throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property GetEditItem(ByVal nIndex As Integer) As PNFOBJ_Edit_Item
        Get
            If editFig Is Nothing Then
                ConsoleWriteLine("GetEditItem  editFig Is Nothing ")
                Return Nothing
            End If
            If editFig.Count - 1 < nIndex Then
                ConsoleWriteLine("GetEditItem editFig.Count - 1 < nIndex ")
                Return Nothing
            End If
            Return editFig(nIndex)
        End Get
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim buIndex As New Integer
            ' Read cursor: the second argument of each nArr call is the width of the field just
            ' before it, with 1 for the very first field while the cursor starts at -1.
            buIndex = -1
            '--------------------------------
            m_edit.figureSize = BitConverter.ToInt32(value, nArr(buIndex, 1))                                                                   '4바이트  : 도형,텍스트,손글씨 정보 크기 
            m_edit.nextStep = BitConverter.ToInt32(value, nArr(buIndex, 4))
            m_edit.lastScaleW = BitConverter.ToInt32(value, nArr(buIndex, 4))
            m_edit.lastScaleH = BitConverter.ToInt32(value, nArr(buIndex, 4))
            m_edit.lastAngle = BitConverter.ToInt32(value, nArr(buIndex, 4))
            ' The color block size comes from the PNFColor created by the constructor, which is
            ' why it must exist before this runs.
            Dim basedata() As Byte = New Byte(m_edit.color.TotalSize - 1) {}
            System.Buffer.BlockCopy(value,             nArr(buIndex, 4),         basedata,          0,           m_edit.color.TotalSize)
            m_edit.color.SetValueWithByte() = basedata                                                                                          '4바이트  : 색 정보
            ' The step to opacity is color.TotalSize because the color block is the field just
            ' read.
            m_edit.opacity = BitConverter.ToInt32(value, nArr(buIndex, m_edit.color.TotalSize))                                                 '4바이트  : 불투명도 정보 
            m_edit.zOrder = BitConverter.ToInt32(value, nArr(buIndex, 4))                                                                       '4바이트  : 겹친 순서 정보
            basedata = New Byte((m_edit.textSize.TotalSize - 1)) {}
            System.Buffer.BlockCopy(value,             nArr(buIndex, 4),         basedata,          0,           m_edit.textSize.TotalSize)
            m_edit.textSize.SetValueWithByte() = basedata                                                                                       '8바이트  : text 크기 정보 
            m_edit.figureCnt = BitConverter.ToInt32(value, nArr(buIndex, m_edit.textSize.TotalSize))                                            '4바이트  : 도형 개수 정보 
            m_edit.textLength = BitConverter.ToInt32(value, nArr(buIndex, 4))                                                                   '4바이트  : text 길이 정보 
            ConsoleWriteLine("Edit Recv - [Step : {0}]", m_edit.nextStep)
            If (m_edit.nextStep And &HF) = 5 Then
                txtSelect = New PNFOBJ_TextSelect()
                ' textLength comes from the buffer, so it is checked against the whole input
                ' length before it sizes an allocation. A negative or oversized value throws.
                If m_edit.textLength < 0 OrElse m_edit.textLength > value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                If m_TextHtml = True Then
                    ' HTML text carries 16 more bytes than plain text, so the copy length is
                    ' txtSelect.Length + textLength + 16. For example, Length 20 and textLength 10
                    ' copy 46 bytes.
                    basedata = New Byte((txtSelect.Length + m_edit.textLength + 16) - 1) {}
                    System.Buffer.BlockCopy(value, nArr(buIndex, 4), basedata, 0, txtSelect.Length + m_edit.textLength + 16)
                    txtSelect.m_TextHtml = m_TextHtml
                    txtSelect.SetValue = basedata
                Else
                    basedata = New Byte((txtSelect.Length + m_edit.textLength) - 1) {}
                    System.Buffer.BlockCopy(value, nArr(buIndex, 4), basedata, 0, txtSelect.Length + m_edit.textLength)
                    txtSelect.m_TextHtml = m_TextHtml
                    txtSelect.SetValue = basedata
                End If
            ElseIf (m_edit.nextStep And &HF) = 6 Then
                editLine = New PNFOBJ_Edit_Line_Item
                ' The line payload is a fixed 16 bytes, two 8-byte positions.
                basedata = New Byte((editLine.TotalSize - 1)) {}
                System.Buffer.BlockCopy(value, nArr(buIndex, 4), basedata, 0, editLine.TotalSize)
                editLine.SetValue = basedata
            Else
                Dim editItem As New PNFOBJ_Edit_Item()
                Dim editItemTotalSize As Integer = editItem.TotalSize()
                basedata = New Byte(editItemTotalSize - 1) {}
                ' No records are read when figureCnt is zero or negative. For steps 5 and 6,
                ' figure records are never read, whatever figureCnt says.
                For i = 0 To m_edit.figureCnt - 1
                    ' The first record follows textLength, so its step is 4, and each later record
                    ' follows a full record, so its step is the record size.
                    If i = 0 Then
                        System.Buffer.BlockCopy(value,             nArr(buIndex, 4),         basedata,          0,           editItemTotalSize)
                    Else
                        System.Buffer.BlockCopy(value,            nArr(buIndex, editItemTotalSize),         basedata,          0,           editItemTotalSize)
                    End If
                    ' The item constructor parses the bytes into its own fields at once, so
                    ' clearing the shared buffer afterwards leaves items already added unchanged.
                    editFig.Add(New PNFOBJ_Edit_Item(basedata))
                    Array.Clear(basedata, 0, editItemTotalSize)
                Next
            End If
        End Set
    End Property

    Public Function StructureToArray() As Byte()
        ' The buffer size comes from TotalSize, which branches on the same step nibble as the
        ' writes below, so the payload fills exactly the remainder.
        Dim gbuf As Byte() = New Byte(TotalSize() - 1) {}
        Dim buIndex As New Integer
        buIndex = -1
        BitConverter.GetBytes(m_edit.figureSize).CopyTo(gbuf, nArr(buIndex, 1))                                        '4바이트  : 도형,텍스트,손글씨 정보 크기 
        BitConverter.GetBytes(m_edit.nextStep).CopyTo(gbuf, nArr(buIndex, 4))
        BitConverter.GetBytes(m_edit.lastScaleW).CopyTo(gbuf, nArr(buIndex, 4))
        BitConverter.GetBytes(m_edit.lastScaleH).CopyTo(gbuf, nArr(buIndex, 4))
        BitConverter.GetBytes(m_edit.lastAngle).CopyTo(gbuf, nArr(buIndex, 4))
        Buffer.BlockCopy(m_edit.color.GetBytes(), 0, gbuf, nArr(buIndex, 4), m_edit.color.TotalSize)                 '4바이트  : 색 정보 
        BitConverter.GetBytes(m_edit.opacity).CopyTo(gbuf, nArr(buIndex, m_edit.color.TotalSize))                    '4바이트  : 불투명도 정보 
        BitConverter.GetBytes(m_edit.zOrder).CopyTo(gbuf, nArr(buIndex, 4))                                          '4바이트  : 겹친 순서 정보
        Buffer.BlockCopy(m_edit.textSize.GetBytes(), 0, gbuf, nArr(buIndex, 4), m_edit.textSize.TotalSize)            '8바이트  : text 크기 정보 
        BitConverter.GetBytes(m_edit.figureCnt).CopyTo(gbuf, nArr(buIndex, m_edit.textSize.TotalSize))               '4바이트  : 도형 개수 정보 
        BitConverter.GetBytes(m_edit.textLength).CopyTo(gbuf, nArr(buIndex, 4))                                      '4바이트  : text 길이 정보 
        ' The chosen payload must be present: txtSelect for 5, editLine for 6, and otherwise at
        ' least figureCnt entries in editFig, or the indexing throws.
        If (m_edit.nextStep And &HF) = 5 Then
            Buffer.BlockCopy(txtSelect.GetBytes(), 0, gbuf, nArr(buIndex, 4), txtSelect.TotalSize)
        ElseIf (m_edit.nextStep And &HF) = 6 Then
            Buffer.BlockCopy(editLine.GetBytes(), 0, gbuf, nArr(buIndex, 4), editLine.TotalSize)
        Else
            Dim editItem As New PNFOBJ_Edit_Item()
            Dim editItemTotalSize As Integer = editItem.TotalSize()
            For i = 0 To Me.m_edit.figureCnt - 1
                If i = 0 Then
                    Buffer.BlockCopy(Me.editFig(i).GetBytes(), 0, gbuf, nArr(buIndex, 4), editItemTotalSize)
                Else
                    Buffer.BlockCopy(Me.editFig(i).GetBytes(), 0, gbuf, nArr(buIndex, editItemTotalSize), editItemTotalSize)
                End If
            Next
        End If
        Return gbuf
    End Function

    Public ReadOnly Property GetBytes() As Byte()
        Get
            ' Builds a fresh buffer on every read.
            Return StructureToArray()
        End Get
    End Property

End Class
