' Provides a transparent control base and a RichTextBox subclass whose text can be measured and
' rendered into a bitmap with a transparent background. DrawRTB copies the text and formatting
' into a temporary RichTextBox, sizes it from the line count, and calls Print. Print draws that
' box onto the bitmap's Graphics with EM_FORMATRANGE, or through PrintWithoutRichEdit when running
' on Mono; the near-white back colour is then keyed out. The measuring properties read text
' through GetText. The key overrides and WndProc share ctrlPressed so that Ctrl+mouse-wheel is
' dropped, and Ctrl+V sets m_bPaste.
Option Explicit On
Imports System.Windows.Forms
Imports Microsoft.Ink
Imports System.IO

''' <summary>
''' Bare control that accepts a semi-transparent BackColor by painting its parent's background
''' behind itself.
''' </summary>
Public Class TransparentControl
    Inherits Control

    ''' <summary>
    ''' OptimizedDoubleBuffer with AllPaintingInWmPaint paints background and foreground into one
    ''' buffer during WM_PAINT, and ResizeRedraw repaints the whole surface on every resize.
    ''' </summary>
    Public Sub New()
        ' The UserPaint flag must be set in addition to the SupportsTransparentBackColor
        ' flag in order to allow the given BackColor to be applied and to demonstrate transparency.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

End Class

''' <summary>
''' Class for the TRANSPARENT rich text box
''' </summary>
''' <remarks></remarks>
Public Class TransparentRichTextBox
    Inherits RichTextBox
    Public m_objId As UInt32
    ''' <summary>
    ''' Sequential layout keeps the fields in the order of the native rich edit structures, so
    ''' Marshal.StructureToPtr produces the layout the control reads.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
     Structure CHARRANGE
        Public cpMin As Integer 'First character.

        Public cpMax As Integer 'Last character.

    End Structure
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Filled by Print and passed by pointer with EM_FORMATRANGE; both rectangles are in twips,
    ''' which is why Print scales its pixel bounds first.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
     Structure FORMATRANGE

        Public hdc As IntPtr 'HDC. The rich TextBox control uses this DC to determine how the text appears.

        Public hdcTarget As IntPtr 'The target device HDC.

        Public rc As RECT

        Public rcPage As RECT

        Public chrg As CHARRANGE 'A character range value that defines the character range to print.

    End Structure

    ''' <summary>
    ''' Before marshaling, rgxTabs must hold exactly 32 elements and cbSize must equal
    ''' Marshal.SizeOf of this structure, or the rich edit rejects or misreads it.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Structure PARAFORMAT2
        Public cbSize As Int32
        Public dwMask As UInt32
        Public wNumbering As Int16
        Public wReserved As Int16
        Public dxStartIndent As Int32
        Public dxRightIndent As Int32
        Public dxOffset As Int32
        Public wAlignment As Int16
        Public cTabCount As Int16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> _
        Public rgxTabs() As Int32
        Public dySpaceBefore As Int32
        Public dySpaceAfter As Int32
        Public dyLineSpacing As Int32
        Public sStyle As Int16
        Public bLineSpacingRule As Byte
        Public bOutlineLevel As Byte
        Public wShadingWeight As Int16
        Public wNumberingStart As Int16
        Public wNumberingStyle As Int16
        Public wNumberingTab As Int16
        Public wBorderSpace As Int16
        Public wBorderWidth As Int16
        Public wBorders As Int16
    End Structure
    Private Const WM_USER As Integer = &H400&
    Private Const EM_FORMATRANGE As Integer = WM_USER + 57

    Private Const EM_SETPARAFORMAT As Integer = WM_USER + 61
    Private Const EM_GETPARAFORMAT As Integer = WM_USER + 71

    ''' <summary>
    ''' Mask bit telling the rich edit that only dyLineSpacing and bLineSpacingRule in a PARAFORMAT2
    ''' are to be applied.
    ''' </summary>
    Private PFM_LINESPACING As UInteger = &H100
    ''' <summary>
    ''' Set to True by OnKeyDown on Ctrl+V; nothing in this class clears it again.
    ''' </summary>
    Public m_bPaste As Boolean = False

    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True, EntryPoint:="GetWindowTextLength")> _
    Private Shared Function GetWindowTextLength( _
    ByVal hwnd As IntPtr) As Integer

    End Function

    ''' <summary>
    ''' CharSet Auto picks the wide-character entry point, and cch bounds how many characters,
    ''' including the terminator, are written into lpString.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True, EntryPoint:="GetWindowText")> _
    Private Shared Function GetWindowText( _
    ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, _
    ByVal cch As Integer) As Integer

    End Function

    <System.Runtime.InteropServices.DllImport("gdi32.dll")> _
    Public Shared Function BitBlt(ByVal hdcDest As IntPtr, _
          ByVal nXDest As Integer, ByVal nYDest As Integer, _
          ByVal nWidth As Integer, ByVal nHeight As Integer, _
          ByVal hdcSrc As IntPtr, _
          ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Every DC obtained from GetDC has to be handed back with ReleaseDC on the same window.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("User32.dll")> _
    Public Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("User32.dll")> _
    Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Public Shared Function HideCaret(ByVal hwnd As IntPtr) As Boolean

    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Public Shared Function ShowCaret(ByVal hwnd As IntPtr) As Boolean

    End Function

    ''' <summary>
    ''' Ansi entry point bound by exact name; Print passes an IntPtr as wp, and VB converts it to
    ''' the declared Boolean.
    ''' </summary>
    <System.Runtime.InteropServices.DllImportAttribute("USER32", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function SendMessageA(ByVal hWnd As System.IntPtr, ByVal msg As Integer, ByVal wp As Boolean, ByVal lp As IntPtr) As Integer
    End Function
    Const WM_MOUSEWHEEL = &H20A
    ' "default constructor"

    Sub New()
        ' Disable scrollbars
        Me.ScrollBars = RichTextBoxScrollBars.None
        ' EnableNotifyMessage makes the control raise OnNotifyMessage for the messages it
        ' receives.
        Me.SetStyle(ControlStyles.EnableNotifyMessage, True)
        Me.Multiline = True
        Me.ResizeRedraw = False
        ' This is a shared flag, so turning it off affects every control in the process and not
        ' just this one.
        Control.CheckForIllegalCrossThreadCalls = False
    End Sub

    ' CreateParams used by system libraries (when overriding this method)
    '   use MyBase.CreateParams and modify the return value from the
    '   base classes implementation of the property
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            'the required magic for transparency
            Dim Params As CreateParams = MyBase.CreateParams
            ' &H20 is WS_EX_TRANSPARENT, which makes the window paint after its siblings so they
            ' show through it.
            Params.ExStyle = Params.ExStyle Or &H20
            Return Params
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' MeasureText gets no proposed size, so the result is the unwrapped size of all lines,
    ''' independent of the control's width and WordWrap.
    ''' </summary>
    Public Function GetTextSize() As Size
        ' Retrieve the Text property of the TextBox.
        Dim text As String = GetText(Me.Handle)
        ' Measure the size of the text without actually drawing anything.
        Dim size As Size = TextRenderer.MeasureText(text, Me.Font)
        Return size
    End Function
    ''' <summary>
    ''' Measures each line split on vbLf, keeps the widest, and adds 4 px per character of that
    ''' line. For example, a widest line of 10 characters measuring 60 px gives 60 + 40 = 100. Empty
    ''' text splits into one empty line and gives its measured width.
    ''' </summary>
    Public ReadOnly Property TextWidth() As Integer
        Get
            Dim allText As String = LastText
            Dim TxtWidth As Integer
            Dim largestIndex As Integer
            Dim LargestString As String
            Dim strArray As String()
            Dim i As Integer

            strArray = allText.Split(vbLf)
            largestIndex = 0
            For i = 0 To strArray.Length - 1

                ' When two lines have equal width, the earlier one is kept because the comparison
                ' is strict.
                If TextRenderer.MeasureText(strArray(largestIndex), Me.Font).Width _
                   < TextRenderer.MeasureText(strArray(i), Me.Font).Width Then
                    largestIndex = i
                End If
            Next i

            LargestString = strArray(largestIndex)

            TxtWidth = 4 * LargestString.Length
            TxtWidth = TextRenderer.MeasureText(LargestString, _
                                        Me.Font).Width + TxtWidth
            Return TxtWidth
        End Get
    End Property

    ' Retrieve the height needed for the specified font, with some given text.

    Public ReadOnly Property TextHeight() As Integer
        Get
            ' The height covers every line, because MeasureText counts line breaks.
            Return TextRenderer.MeasureText(GetText(Me.Handle), Me.Font).Height
        End Get

    End Property

    ''' <summary>
    ''' Reads the live window text on every access; nothing is stored.
    ''' </summary>
    Public ReadOnly Property LastText() As String
        Get
            Dim currentText As String = GetText(Me.Handle)
            Return currentText
        End Get
    End Property

    Private Function GetText(ByVal WindowHandle As IntPtr) As String
        ' Mono's RichTextBox is a managed control: user32 holds no window text for its handle.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Return Control.FromHandle(WindowHandle).Text

        Dim TextLength As Integer = GetWindowTextLength(WindowHandle)
        ' One extra slot leaves room for the terminator; empty text gives capacity 1 and returns
        ' an empty string.
        Dim sb As New System.Text.StringBuilder("", TextLength + 1)
        GetWindowText(WindowHandle, sb, sb.Capacity)
        Return sb.ToString()
    End Function

    Private m_DrawHeight As Integer
    Private m_DrawWidth As Integer

    ''' <summary>
    ''' Attached by DrawRTB to its temporary box; it writes the content size into this instance's
    ''' fields, so the values stay for later DrawRTB calls.
    ''' </summary>
    Private Sub TransparentRichTextBox_ContextResized(ByVal sender As Object, ByVal e As System.Windows.Forms.ContentsResizedEventArgs)
        m_DrawHeight = e.NewRectangle.Height
        m_DrawWidth = e.NewRectangle.Width
        ConsoleWriteLine("Class TransparentRichTextBox_ContextResized Height={0} Width={1}", New Object() {m_DrawHeight, m_DrawWidth})

    End Sub

    ''' <summary>
    ''' Returns a new bitmap that the caller must dispose. When fromScreen is True, the temporary
    ''' box is resized for its line count and a trailing vbLf is appended; otherwise the text is
    ''' copied unchanged.
    ''' </summary>
    Friend Function DrawRTB(ByVal size As SizeF, fromScreen As Boolean) As System.Drawing.Bitmap

        Dim newrichtext As New RichTextBox
        Dim j As Integer = 0
        newrichtext.Font = Me.Font
        newrichtext.SelectionFont = Me.Font
        newrichtext.ForeColor = ForeColor
        newrichtext.SelectionAlignment = Me.SelectionAlignment
        With newrichtext
            .ScrollBars = RichTextBoxScrollBars.None
            .BorderStyle = BorderStyle.None
            .Multiline = True
            ' Sets ResizeRedraw on this control, not on the temporary box, even though it sits
            ' inside the With block.
            Me.ResizeRedraw = False
            .WordWrap = Me.WordWrap
            .ImeMode = Me.ImeMode
            .LanguageOption = Me.LanguageOption
            Control.CheckForIllegalCrossThreadCalls = False
            .Width = CType(size.Width, Integer)
            .Height = CType(size.Height, Integer)
        End With
        Dim ch As String
        Dim heighFt As Single = 0
        AddHandler newrichtext.ContentsResized, New System.Windows.Forms.ContentsResizedEventHandler(AddressOf Me.TransparentRichTextBox_ContextResized)
        ConsoleWriteLine("DrawRTB TEXT = [{0}]", New Object() {Me.Text})
        If fromScreen = True Then
            ConsoleWriteLine("DrawRTB FROM SCREEN ")
            ' Each character is converted to a one-character String, so j counts the vbLf
            ' characters, that is, the line count minus one.
            For Each ch In Me.Text

                If ch = vbLf Then
                    j = j + 1

                End If

            Next
            If j > 0 Then
                ' Average height per line, using the requested size. For example, a height of 90
                ' with j = 2 gives 30.
                heighFt = size.Height / (j + 1)
                ConsoleWriteLine("Me.FontHeight ={0} heighFt={1}", New Object() {Me.FontHeight, heighFt})
                If Me.FontHeight <= heighFt Then
                    ' Allows j lines plus a margin of 2 × (1 + j/25) lines, each heighFt + 1 high.
                    ' With j = 2 and heighFt = 30: (2 + 2.16) × 31 = 128.96, so the height becomes
                    ' 129.
                    newrichtext.Height = CInt((j + 2 * (1 + j / 25)) * (heighFt + 1))
                    newrichtext.Text = Me.Text & vbLf
                Else
                    With newrichtext
                        ' When the font is taller than the average line, one more average line is
                        ' added, scaled by 1 + j/25. Starting from a height of 90 with j = 2, this
                        ' gives 90 + 30 × 1.08 = 122.4, stored as 122.
                        .Height = CInt(.Height + heighFt * (1 + j / 25))
                        newrichtext.Text = Me.Text & vbLf
                    End With


                End If
            Else 'only one line
                newrichtext.Text = Me.Text & vbLf
            End If
            ConsoleWriteLine("DrawRTB TEXT Final= [{0}]", New Object() {newrichtext.Text})
        Else
            ConsoleWriteLine("DrawRTB NOT SCREEN ")
            newrichtext.Text = Me.Text
        End If

        ' The font is rebuilt in points with character set 0, so the rendered size follows
        ' Font.Size regardless of the source font's unit.
        Dim drawFont As New Font(Me.Font.FontFamily.Name, Font.Size, Font.Style, GraphicsUnit.Point, 0)
        newrichtext.Font = drawFont
        newrichtext.ForeColor = ForeColor
        ' The back colour is a near-white that differs from the text colour; MakeTransparent later
        ' turns every pixel of exactly that colour transparent, leaving only the glyphs.
        If ForeColor.ToArgb.Equals(Color.White.ToArgb) Then
            newrichtext.BackColor = Color.FromArgb(255, 240, 240, 240)
        Else
            newrichtext.BackColor = Color.FromArgb(255, 250, 250, 250)
        End If

        newrichtext.LanguageOption = RichTextBoxLanguageOptions.AutoFont
        newrichtext.SelectAll()
        newrichtext.SelectionAlignment = Me.SelectionAlignment
        ConsoleWriteLine("Before Rich bound={0} disBound={1} Me bound={2} disBound={3}", New Object() {newrichtext.Bounds, newrichtext.DisplayRectangle, Me.Bounds, Me.DisplayRectangle})
        ' Takes the largest of the last ContentsResized size (zero before any report), the size
        ' computed above, and this control's size, so the bitmap never comes out smaller than this
        ' control.
        newrichtext.Height = Math.Max(Math.Max(Me.m_DrawHeight, newrichtext.Height), Me.Bounds.Height)
        newrichtext.Width = Math.Max(Math.Max(Me.m_DrawWidth, newrichtext.Width), Me.Bounds.Width)
        Dim bmp As Bitmap = New Bitmap(newrichtext.Width, newrichtext.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim gr As Graphics = Graphics.FromImage(bmp) 'blank image
        gr.Clear(Color.Transparent)
        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ConsoleWriteLine("After Rich bound={0} disBound={1} Me bound={2} disBound={3}", New Object() {newrichtext.Bounds, newrichtext.DisplayRectangle, Me.Bounds, Me.DisplayRectangle})
        ' newrichtext.Bounds is passed as both margin and page. An unparented new control sits at
        ' (0,0), so drawing starts at the bitmap origin and covers all of the text. Reading Handle
        ' creates the window if it does not yet exist.
        Print(newrichtext.Handle, 0, newrichtext.Text.Length, newrichtext.Bounds, newrichtext.Bounds, 500, gr)
        gr.Dispose()
        Try
            bmp.MakeTransparent(newrichtext.BackColor)
        Catch ex As Exception
            ConsoleWriteLine("Draw Text Image setbmp error : {0}", New Object() {ex.Message})
        End Try
        newrichtext.Dispose()
        drawFont.Dispose()

        Return bmp

    End Function

    ''' <summary>
    ''' CopyFromScreen captures whatever is on screen over the box, so the box must be visible and
    ''' uncovered for the image to show its contents.
    ''' </summary>
    Private Sub saveAsImage(ByVal box As RichTextBox, ByVal filename As String, ByVal format As System.Drawing.Imaging.ImageFormat)
        ' create an empty Bitmap image
        Dim bmp As Bitmap = New Bitmap(box.DisplayRectangle.Width, box.DisplayRectangle.Height, Drawing.Imaging.PixelFormat.Format32bppArgb)
        ' create a Graphics component from the Bitmap image
        Dim gr As Graphics = Graphics.FromImage(bmp)
        ' copy the screen content of the RichTextBox control onto the Graphics component. 
        Dim pt As New Point
        gr.CopyFromScreen(box.PointToScreen(pt), pt, New System.Drawing.Size(box.DisplayRectangle.Width, box.DisplayRectangle.Height))
        gr.Dispose()
        ' save the Graphics content into image file
        bmp.Save(filename, format)
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the index of the first character that did not fit, as EM_FORMATRANGE reports it. The
    ''' HDC taken from g must be released before g is used or disposed again, which is why
    ''' ReleaseHdc follows the send.
    ''' </summary>
    Public Function Print(ByVal rHandle As IntPtr, ByVal charFrom As Integer, ByVal charTo As Integer, ByVal MarginBounds As RectangleF, ByVal PageBounds As RectangleF, ByVal spacing As Integer, g As System.Drawing.Graphics) As Int32
        ' Mono's RichTextBox is a managed control, with no native rich edit behind its handle to take
        ' EM_FORMATRANGE (Mono answers SendMessageA with a stub that draws nothing).
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Return PrintWithoutRichEdit(rHandle, charFrom, charTo, MarginBounds, PageBounds, g)

        ' Pixel bounds are multiplied by 1728 / GLOBAL_DPIX. For example, with GLOBAL_DPIX at 96
        ' the factor is 18, so a right edge of 200 px becomes 3600.
        Dim scaleFactor As Double = 1728 / GLOBAL_DPIX
        Dim cRange As CHARRANGE

        cRange.cpMin = charFrom
        cRange.cpMax = charTo

        Dim fRange As FORMATRANGE

        Dim hdc As IntPtr
        Dim wParam As IntPtr = IntPtr.Zero
        Dim lParam As IntPtr = IntPtr.Zero
        Dim res As IntPtr = IntPtr.Zero
        Dim rect As RECT
        Dim rect2 As RECT

        rect2.Top = CInt(MarginBounds.Top * scaleFactor)
        rect2.Bottom = CInt(MarginBounds.Bottom * scaleFactor)
        rect2.Left = CInt(MarginBounds.Left * scaleFactor)
        rect2.Right = CInt(MarginBounds.Right * scaleFactor)

        rect.Top = CInt(PageBounds.Top * scaleFactor)
        rect.Bottom = CInt(PageBounds.Bottom * scaleFactor)
        rect.Left = CInt(PageBounds.Left * scaleFactor)
        rect.Right = CInt(PageBounds.Right * scaleFactor)

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        hdc = g.GetHdc()

        fRange.chrg = cRange
        fRange.hdc = hdc
        fRange.hdcTarget = hdc
        fRange.rc = rect2
        fRange.rcPage = rect
        Dim lpfr As IntPtr
        ' A wParam of 1 makes the rich edit render the range instead of only measuring it.
        wParam = New IntPtr(1)

        ' The structure is copied into unmanaged memory because the rich edit reads it through a
        ' raw pointer; that memory is freed right after the synchronous send returns.
        lpfr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(fRange))

        System.Runtime.InteropServices.Marshal.StructureToPtr(fRange, lpfr, False)

        res = SendMessageA(rHandle, EM_FORMATRANGE, wParam, lpfr)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(lpfr)
        g.ReleaseHdc(hdc)

        Return res.ToInt32

    End Function

    ''' <summary>
    ''' Print where no native rich edit can be had (Mono): charFrom to charTo on the box's back
    ''' colour, in its font, colour and alignment, wrapped to MarginBounds. Returns the index after
    ''' the last character drawn.
    ''' </summary>
    Private Function PrintWithoutRichEdit(ByVal rHandle As IntPtr, ByVal charFrom As Integer, ByVal charTo As Integer, ByVal MarginBounds As RectangleF, ByVal PageBounds As RectangleF, g As System.Drawing.Graphics) As Int32
        ' Substring requires 0 ≤ charFrom ≤ charTo ≤ the text length, or it throws. Alignment
        ' follows the current selection, which DrawRTB sets for all of the text.
        Dim box As RichTextBox = CType(Control.FromHandle(rHandle), RichTextBox)
        Dim flags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding
        If box.SelectionAlignment = HorizontalAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
        If box.SelectionAlignment = HorizontalAlignment.Right Then flags = flags Or TextFormatFlags.Right
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.FillRectangle(New SolidBrush(box.BackColor), PageBounds)
        TextRenderer.DrawText(g, box.Text.Substring(charFrom, charTo - charFrom), box.Font, Rectangle.Round(MarginBounds), box.ForeColor, flags)
        ' Reports the whole range as drawn, even if the text overflowed MarginBounds.
        Return charTo
    End Function

#Region "Disable Mouse Wheel Scroll For RichTextBoxes"

    Private ctrlPressed As Boolean

    'WM_MOUSEWHEEL message is posted to the window with the focus.
    'so when the Control key is pressed, the RTB detects WMMW only
    'while Ctrl is down and zooming operation is performed
    'when Ctrl is up, WM_MOUSEWHEEL is not detected
    'so scrolling is not possible while Ctrl is down
    'also override OnKeyUp and OnKeyDown to track the Ctrl state

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' While Ctrl is held, wheel messages never reach the base rich edit, so Ctrl+wheel zoom
        ' and scroll do not happen; a wheel without Ctrl passes through.
        If m.Msg = WM_MOUSEWHEEL AndAlso ctrlPressed Then
            Return
        End If
        MyBase.WndProc(m)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Modifiers must equal Control alone, so Ctrl+Shift or Ctrl+Alt does not set ctrlPressed
        ' or m_bPaste.
        If e.Modifiers = Keys.Control Then
            ctrlPressed = True
            If e.KeyCode = Keys.V Then
                m_bPaste = True
                ConsoleWriteLine("Transparentcontrol paste")

            End If
        End If
        ' The base call raises KeyDown, so TransparentRichTextBox_KeyDown runs after the flags
        ' above are set.
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        ' Cleared by any key-up once Ctrl is no longer held.
        If Not e.Control Then ctrlPressed = False
        MyBase.OnKeyUp(e)
    End Sub

    Private Sub TransparentRichTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' e.Control is also true with other modifiers held. Marking the key handled stops the base
        ' control from processing it, so clipboard images, file lists and audio are not pasted,
        ' while text still is. m_bPaste stays set in either case.
        If e.KeyCode = Keys.V And e.Control Then ' Image is photo or drawing
            If Clipboard.ContainsImage() Or
                       Clipboard.ContainsFileDropList() Or
                       Clipboard.ContainsAudio() Then

                e.Handled = True
            End If
        End If
    End Sub

#End Region

End Class
