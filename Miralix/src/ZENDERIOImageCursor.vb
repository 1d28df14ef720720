Imports System.Runtime.InteropServices


Public Class ZENDERIOImageCursor

    ''' <summary>
    ''' Each field holds the most recent cursor of its kind; creating a new one destroys the
    ''' previous icon handle, so an older Cursor object must not be used after that.
    ''' </summary>
    Public Shared LastImageCursor, LineEraserCursor, EraserCursor As Cursor
    Public Shared w As Integer
    Public Shared cr As System.Drawing.Color
    Public Shared mode As Integer
    Public Shared wEraser As Single

    ''' <summary>
    ''' Mirrors the Win32 ICONINFO layout field for field, since it is marshaled as-is to
    ''' CreateIconIndirect.
    ''' </summary>
    Private Structure IconInfo
        Public fIcon As Boolean
        Public xHotspot As Integer
        Public yHotspot As Integer
        Public hbmMask As IntPtr
        Public hbmColor As IntPtr
    End Structure

    <DllImport("user32.dll")>
    Private Shared Function CreateIconIndirect(iconInfo As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function DestroyIcon(handle As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Builds an ICONINFO in unmanaged memory from two HBITMAPs of bmp, creates the icon, then
    ''' frees the bitmaps and the block once the handle exists.
    ''' </summary>
    Public Shared Function CreateCursor(bmp As Bitmap, xHotspot As Integer, yHotspot As Integer) As Cursor

        Dim ptr As IntPtr
        Dim tmp As New IconInfo
        Dim tmpPtr As IntPtr

        tmp.xHotspot = xHotspot
        tmp.yHotspot = yHotspot
        ' False marks the icon as a cursor, so the hotspot fields are used.
        tmp.fIcon = False
        tmp.hbmMask = bmp.GetHbitmap
        tmp.hbmColor = bmp.GetHbitmap

        tmpPtr = Marshal.AllocHGlobal(Marshal.SizeOf(tmp))
        Marshal.StructureToPtr(tmp, tmpPtr, True)
        ptr = CreateIconIndirect(tmpPtr)

        If LastImageCursor IsNot Nothing Then DestroyIcon(LastImageCursor.Handle)
        ' CreateIconIndirect copies the bitmaps, so both GDI handles from GetHbitmap can be
        ' deleted right after the call.
        DeleteObject(tmp.hbmMask)
        DeleteObject(tmp.hbmColor)

        LastImageCursor = New Cursor(ptr)
        ' The unmanaged block is only needed while CreateIconIndirect reads it.
        Marshal.FreeHGlobal(tmpPtr)

        CreateCursor = LastImageCursor

    End Function

    ''' <summary>
    ''' Same steps as CreateCursor, but replaces and destroys only LineEraserCursor, leaving the
    ''' other two cursors as they are.
    ''' </summary>
    Public Shared Function CreateLineEraserCursor(bmp As Bitmap, xHotspot As Integer, yHotspot As Integer) As Cursor

        Dim ptr As IntPtr
        Dim tmp As New IconInfo
        Dim tmpPtr As IntPtr

        tmp.xHotspot = xHotspot
        tmp.yHotspot = yHotspot
        tmp.fIcon = False
        tmp.hbmMask = bmp.GetHbitmap
        tmp.hbmColor = bmp.GetHbitmap

        tmpPtr = Marshal.AllocHGlobal(Marshal.SizeOf(tmp))
        Marshal.StructureToPtr(tmp, tmpPtr, True)
        ptr = CreateIconIndirect(tmpPtr)

        If LineEraserCursor IsNot Nothing Then DestroyIcon(LineEraserCursor.Handle)
        DeleteObject(tmp.hbmMask)
        DeleteObject(tmp.hbmColor)

        LineEraserCursor = New Cursor(ptr)
        Marshal.FreeHGlobal(tmpPtr)

        CreateLineEraserCursor = LineEraserCursor

    End Function


    ''' <summary>
    ''' Same steps as CreateCursor, tracking EraserCursor on its own.
    ''' </summary>
    Public Shared Function CreateEraserCursor(bmp As Bitmap, xHotspot As Integer, yHotspot As Integer) As Cursor

        Dim ptr As IntPtr
        Dim tmp As New IconInfo
        Dim tmpPtr As IntPtr

        tmp.xHotspot = xHotspot
        tmp.yHotspot = yHotspot
        tmp.fIcon = False
        tmp.hbmMask = bmp.GetHbitmap
        tmp.hbmColor = bmp.GetHbitmap

        tmpPtr = Marshal.AllocHGlobal(Marshal.SizeOf(tmp))
        Marshal.StructureToPtr(tmp, tmpPtr, True)

        ptr = CreateIconIndirect(tmpPtr)

        If EraserCursor IsNot Nothing Then DestroyIcon(EraserCursor.Handle)
        DeleteObject(tmp.hbmMask)
        DeleteObject(tmp.hbmColor)

        EraserCursor = New Cursor(ptr)
        Marshal.FreeHGlobal(tmpPtr)

        CreateEraserCursor = EraserCursor

    End Function

End Class
