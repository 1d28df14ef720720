' Static helpers for a Windows Forms program: screen DPI, registry lookups (processor description,
' file associations, association icons, the documents folder), an OS name, time formatting, and
' many 2-D geometry routines, plus Win32 and native-library declarations. The Shared methods read
' or write no class fields, so each call stands alone and no call order is required. Most geometry
' methods come in Point and PointF pairs that mirror each other; the Point forms round their
' results through VB's implicit Double-to-Integer conversion, which rounds half to even. A few
' methods chain: GetAngle builds on GetLenBetPoints, RotatePoints and RotateRect on RotatePoint
' and GetRectFromPts, ClipLineByPolygon on CrossLinePoint, and the icon helpers on ExtractIcon and
' SHGetFileInfo.
Imports Microsoft.Win32
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Every method is Shared, so callers use CUtil.Method directly without creating an instance.
''' </summary>
Public Class CUtil
    ''' <summary>
    ''' Managed mirror of the shell's file-info record that SHGetFileInfo fills in. Field order and
    ''' the fixed string sizes set its unmanaged layout, so reordering fields or changing SizeConst
    ''' changes what Marshal.SizeOf reports and where the shell writes.
    ''' </summary>
    Public Structure SHFILEINFO
        ''' <summary>
        ''' Icon handle written when SHGFI_ICON is requested. GetFileIcon2 wraps it with
        ''' Icon.FromHandle, which does not take ownership, so disposing that Icon does not release
        ''' the handle.
        ''' </summary>
        Public hIcon As IntPtr ' : icon 

        Public iIcon As Integer ' : icoIndex 

        Public dwAttributes As Integer ' : SFGAO_ flags 

        ''' <summary>
        ''' ByValTStr stores the text as a fixed inline buffer of 260 characters rather than as a
        ''' pointer, so the shell can copy the display name straight into the struct.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String ' : 256 

        ''' <summary>
        ''' Inline buffer of 80 characters that receives the type description when SHGFI_TYPENAME is
        ''' requested.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String ' : 32 

    End Structure

    ''' <summary>
    ''' Bit flags for SHGetFileInfo's uFlags, combined with Or. In this class only GetFileIcon2 uses
    ''' them, and it uses SHGFI_ICON, SHGFI_SMALLICON and SHGFI_TYPENAME.
    ''' </summary>
    Const SHGFI_ADDOVERLAYS As UInteger = &H20 ' apply overlay icons 

    Const SHGFI_ATTR_SPECIFIED As UInteger = &H20000 ' get only specified attributes 

    Const SHGFI_ATTRIBUTES As UInteger = &H800 ' get attributes 

    Const SHGFI_DISPLAYNAME As UInteger = &H200 ' get display name 

    Const SHGFI_EXETYPE As UInteger = &H2000 ' return exe type 

    Const SHGFI_ICON As UInteger = &H100 ' get icon 

    Const SHGFI_ICONLOCATION As UInteger = &H1000 ' get location of icon 

    ''' <summary>
    ''' This value is zero, so it adds no bit. The shell returns the large icon whenever
    ''' SHGFI_SMALLICON is absent, as in the non-zero branch of GetFileIcon2.
    ''' </summary>
    Const SHGFI_LARGEICON As UInteger = 0 ' get large icon 

    Const SHGFI_LINKOVERLAY As UInteger = &H8000 ' place link overlay 

    Const SHGFI_OPENICON As UInteger = &H2 ' get open icon 

    Const SHGFI_OVERLAYINDEX As UInteger = &H40 ' get overlay icon indices 

    Const SHGFI_PIDL As UInteger = &H8 ' pszPath is the pidl 

    Const SHGFI_SELECTED As UInteger = &H10000 ' show icon in selected state 

    Const SHGFI_SHELLICONSIZE As UInteger = &H4 ' get shell size icon 

    Const SHGFI_SMALLICON As UInteger = &H1 ' get small icon 

    Const SHGFI_SYSICONINDEX As UInteger = &H4000 ' get system icon index 

    Const SHGFI_TYPENAME As UInteger = &H400 ' get string name

    Const SHGFI_USEFILEATTRIBUTES As UInteger = &H10 ' use passed file attributes 

    ''' <summary>
    ''' Special hWndInsertAfter values for SetWindowPos: -1 puts the window above all non-topmost
    ''' windows, and -2 moves it back among normal windows.
    ''' </summary>
    Const HWND_TOPMOST As Integer = -1
    Const HWND_NOTOPMOST As Integer = -2
    ''' <summary>
    ''' SWP_ flags for SetWindowPos. When none are set, as in SetTopMostWindow, the x, y, cx and cy
    ''' arguments are applied together with the Z order.
    ''' </summary>
    Const SWP_NOMOVE As Integer = &H2
    Const SWP_NOSIZE As Integer = &H1
    Const SWP_NOACTIVATE As Integer = &H10
    Const SWP_SHOWWINDOW As Integer = &H40
    ''' <summary>
    ''' NOMOVE plus NOSIZE (value 3) makes SetWindowPos ignore position and size and change only the
    ''' Z order.
    ''' </summary>
    Const FLAGS As Integer = (SWP_NOMOVE Or SWP_NOSIZE)

    ''' <summary>
    ''' Marks the process as DPI-aware. Without this call made early, a scaled display can be
    ''' reported to the process as 96 DPI, which is what DPIX and DPIY would then return.
    ''' </summary>
    <DllImport("user32.dll")> _
   Friend Shared Function SetProcessDPIAware() As Boolean
    End Function

    Dim nIndex = 0

    ''' <summary>
    ''' GetDeviceCaps index values. Here they only choose which axis DPI reads; DPI does not pass
    ''' them to GetDeviceCaps.
    ''' </summary>
    Const LOGPIXELSX As Integer = 88
    Const LOGPIXELSY As Integer = 90
    Public Shared Function DPIX() As Integer
        Dim RetVal = DPI(LOGPIXELSX)
        Return RetVal
    End Function
    Public Shared Function DPIY() As Integer
        Dim RetVal = DPI(LOGPIXELSY)
        Return RetVal
    End Function
    ''' <summary>
    ''' Reads the screen DPI through a Graphics object created for the desktop (handle zero) and
    ''' disposed right away. Any argument other than LOGPIXELSX returns the vertical value. The
    ''' function has no declared return type, so the result comes back as Object holding the Integer
    ''' from CInt, which rounds half to even: 119.5 gives 120.
    ''' </summary>
    Public Shared Function DPI(ByVal logPixelOrientation As Integer)
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim Retval = CInt(If(logPixelOrientation = LOGPIXELSX, g.DpiX, g.DpiY))
            Return Retval
        End Using
    End Function

    ''' <summary>
    ''' Fills the four ByRef strings from the first processor's key under
    ''' HKLM\HARDWARE\DESCRIPTION\System\CentralProcessor\0 and returns True. It returns False, with
    ''' the arguments untouched, only when HARDWARE can't be opened; a missing deeper key throws
    ''' NullReferenceException. With no declared return type, the Boolean comes back as Object.
    ''' </summary>
    Public Shared Function GetCpuModel(ByRef Vendor As String, ByRef Processor As String, ByRef Identifi As String, ByRef Mhz As String)
        Dim hLM As RegistryKey
        Dim hHW As RegistryKey
        Dim hDR As RegistryKey
        Dim hSM As RegistryKey
        Dim hCP As RegistryKey

        hLM = Microsoft.Win32.Registry.LocalMachine
        hHW = hLM.OpenSubKey("HARDWARE")
        ' Only Windows keeps a hardware description in the registry.
        If hHW Is Nothing Then Return False
        hDR = hHW.OpenSubKey("DESCRIPTION")
        hSM = hDR.OpenSubKey("SYSTEM")
        hCP = hSM.OpenSubKey("CentralProcessor")
        hLM = hCP.OpenSubKey("0")

        ' GetValue returns Nothing for an absent value, which leaves the matching argument Nothing
        ' rather than an empty string.
        Vendor = hLM.GetValue("VendorIdentifier")
        Processor = hLM.GetValue("ProcessorNameString")
        Identifi = hLM.GetValue("Identifier")
        Mhz = hLM.GetValue("~Mhz")

        Return True
    End Function

    ''' <summary>
    ''' Returns everything after the last backslash: "C:\docs\a.txt" gives "a.txt". With no
    ''' backslash, LastIndexOf returns -1 and the +1 makes the whole string come back. A trailing
    ''' backslash gives an empty string, and forward slashes are not treated as separators.
    ''' </summary>
    Public Shared Function GetFileName(ByVal fileName As String) As String
        Return fileName.Substring(fileName.LastIndexOf("\") + 1)
    End Function

    ''   
    '  <summary>   
    '  获取文件的后缀名   
    '  </summary>   
    '  <param   name="fileName">文件名</param>   
    '  <returns>   
    '  扩展名。   
    '  </returns>   
    '  <remarks>   
    '  无。   
    '  </remarks>   
    Public Shared Function GetFileExt(ByVal fileName As String) As String
        ' Returns the text after the last dot, without the dot: "a.tar.gz" gives "gz". A name with
        ' no dot comes back whole. A dot in a folder name also counts, so "C:\v1.2\readme" gives
        ' "2\readme".
        Return fileName.Substring(fileName.LastIndexOf(".") + 1)
    End Function

    ''   
    '  <summary>   
    '  获取文件的图标类   
    '  </summary>   
    '  <param   name="fName">文件名</param>   
    '  <returns>   
    '  返回一个Icon类。   
    '  </returns>   
    Public Shared Function GetFileIcon2(ByVal fName As String, ByVal s As Integer) As System.Drawing.Icon
        Dim hImgSmall As IntPtr
        'The icons handle   
        Dim shinfo As New SHFILEINFO()

        ' s = 0 requests the small icon; any other value leaves out SHGFI_SMALLICON and so gets
        ' the large one. dwFileAttributes is 0 and SHGFI_USEFILEATTRIBUTES is not set, so the
        ' shell looks fName up on disk and it must name an existing file or folder. SHGFI_TYPENAME
        ' also fills szTypeName, which this method does not return.
        If s = 0 Then
            hImgSmall = SHGetFileInfo(fName, 0, shinfo, Marshal.SizeOf(shinfo), SHGFI_ICON Or SHGFI_SMALLICON Or SHGFI_TYPENAME)
        Else
            hImgSmall = SHGetFileInfo(fName, 0, shinfo, Marshal.SizeOf(shinfo), SHGFI_ICON Or SHGFI_TYPENAME)
        End If
        'Icon.FromHandle生成Icon类 
        Dim myIcon As Icon = System.Drawing.Icon.FromHandle(shinfo.hIcon)
        Return myIcon
    End Function

    ''' <summary>检测是否有关联的应用程序打开此文件 </summary>
    ''' <param name="ext">文件的后缀名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileExeLink(ByVal ext As String) As Boolean
        ' ext is passed without the dot. The method returns False when HKCR has no key for "." +
        ' ext. For every extension except PDF, the existence of that key alone leads to the final
        ' True.
        Dim rkLocalRoot As RegistryKey = Registry.ClassesRoot
        Dim rkExt As RegistryKey = rkLocalRoot.OpenSubKey("." + ext)
        If rkExt Is Nothing Then
            Return False
        Else
            ' ToUpper lets "pdf", "Pdf" and "PDF" all take this branch. For PDF the HKCR key is
            ' not enough: the per-user Explorer FileExts\.pdf entry must point to a program id
            ' starting with "Acro". Each OpenSubKey in this chain is dereferenced directly, so a
            ' missing intermediate key throws instead of returning False.
            If ext.ToUpper = "PDF" Then
                'win7
                Dim rk As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("Microsoft").OpenSubKey("Windows").OpenSubKey("CurrentVersion").OpenSubKey("Explorer").OpenSubKey("FileExts").OpenSubKey(".pdf")
                If rk Is Nothing Then
                    Return False
                Else
                    ' When UserChoice exists, its program id value decides the result. Without it,
                    ' the code scans the open-with lists below.
                    Dim rId As RegistryKey = rk.OpenSubKey("UserChoice")

                    If rId Is Nothing Then
                        rId = rk.OpenSubKey("OpenWithProgids")
                        If rId Is Nothing Then
                            rId = rk.OpenSubKey("OpenWithProgIds")
                            If rId Is Nothing Then
                                Return False
                            End If
                            ' Both subkey names and value names are scanned, because a program id
                            ' can appear as either. The first name that starts with "Acro" (a
                            ' case-sensitive test) returns True.
                            For Each k In rId.GetSubKeyNames
                                If k.StartsWith("Acro") Then
                                    Return True
                                End If
                            Next
                            For Each k In rId.GetValueNames
                                If k.StartsWith("Acro") Then
                                    Return True
                                End If
                            Next
                        Else
                            For Each k In rId.GetSubKeyNames
                                If k.StartsWith("Acro") Then
                                    Return True
                                End If
                            Next
                            For Each k In rId.GetValueNames
                                If k.StartsWith("Acro") Then
                                    Return True
                                End If
                            Next
                        End If
                        ' Reached only when an open-with list exists but none of its entries
                        ' starts with "Acro".
                        Return False
                    End If
                    Dim sPrgId As String
                    ' GetValue yields Nothing for an absent value, so the second spelling is
                    ' tried. If the id is still missing, or doesn't match, the result is False.
                    sPrgId = rId.GetValue("Progid")
                    If sPrgId Is Nothing Then
                        sPrgId = rId.GetValue("ProgId")
                        If sPrgId IsNot Nothing AndAlso sPrgId.StartsWith("Acro") Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                    'win7
                    If sPrgId.StartsWith("Acro") Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function


    '''   
    '''   <summary>   
    '''   取与该扩展名关联的应用程序的图标   
    '''   </summary>   
    '''   <param   name="ext">文件的后缀名</param>   
    '''   <returns>   
    '''   位图   
    '''   </returns>   
    '''   <remarks>   
    '''   pt1.Image=FileFun.GetFileIcon(".pdf");   
    '''   </remarks>   
    Public Shared Function GetFileIcon(ByVal ext As String) As System.Drawing.Bitmap
        ' ext is used as the HKCR key name exactly as given, so it must include the dot, e.g.
        ' ".pdf". The function returns Nothing when the extension has no key, because it ends
        ' without a Return, and also when its file type has no DefaultIcon key.
        Dim rkLocalRoot As RegistryKey = Registry.ClassesRoot
        Dim rkExt As RegistryKey = rkLocalRoot.OpenSubKey(ext)
        Dim rkFileType As String
        If (rkExt Is Nothing) Then
            rkFileType = ""
        Else
            ' The key's default value names the file type. That name is looked up again under HKCR
            ' to reach its DefaultIcon subkey.
            rkFileType = rkExt.GetValue("")
            Dim rkIcon As RegistryKey = Registry.ClassesRoot
            Dim rkDefaultIcon As RegistryKey = rkIcon.OpenSubKey(rkFileType + "\DefaultIcon")
            If (Not rkDefaultIcon Is Nothing) Then
                ' The first DefaultIcon value is in the form "file,index" or a plain "file", which
                ' takes the first icon. A non-numeric index throws.
                Dim defaultIcon As String = CStr(rkDefaultIcon.GetValue(rkDefaultIcon.GetValueNames(0)))
                ' A DefaultIcon key with no values makes GetValueNames(0) throw
                ' IndexOutOfRangeException. The split is on every comma: the text before the first
                ' comma is the file, and the text between the first and second comma is the index.
                Dim tmp() As String = defaultIcon.Split(",")
                Dim ic As System.IntPtr = ExtractIcon(System.Diagnostics.Process.GetCurrentProcess.Handle, tmp(0), If(tmp.Length > 1, CInt(tmp(1)), 0))
                ' The Icon wraps the handle from ExtractIcon without owning it. ToBitmap copies
                ' the image, so the returned Bitmap does not depend on that handle.
                Dim myIcon As Icon = System.Drawing.Icon.FromHandle(ic)
                rkIcon.Close()
                rkExt.Close()
                Return myIcon.ToBitmap
            Else
                rkExt.Close()
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    '''   获取我的文档路径 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserDefaultDir() As String
        ' Reads the current user's "Personal" value under Explorer's Shell Folders key, which
        ' holds the documents folder path. Returns "" when the key itself can't be opened.
        Dim rkCurrentUser As RegistryKey = Registry.CurrentUser
        Dim rkDefaultPath As RegistryKey = rkCurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
        Dim rkPath As String
        If rkDefaultPath Is Nothing Then
            rkPath = ""
        Else
            rkPath = CStr(rkDefaultPath.GetValue("Personal"))
            rkDefaultPath.Close()
        End If
        Return rkPath
    End Function

    ''' <summary>
    ''' Maps Environment.OSVersion's platform and version numbers to a short name. Win9x systems are
    ''' told apart by minor version (0, 10, 90) and NT systems by major version. Majors above 6 give
    ''' "Unknown".
    ''' </summary>
    Public Shared Function GetOSVersion() As String
        With System.Environment.OSVersion
            Select Case .Platform
                Case PlatformID.Win32S
                    Return "Win 3.1"
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            Return "Win95"
                        Case 10
                            Return "Win98"
                        Case 90
                            Return "WinME"
                        Case Else
                            Return "Unknown"
                    End Select
                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3
                            Return "NT 3.51"
                        Case 4
                            Return "NT 4.0"
                        ' A 5.x minor other than 0, 1 or 2 matches no case, so control leaves the
                        ' inner Select and reaches the final "Unknown".
                        Case 5
                            Select Case .Version.Minor
                                Case 0
                                    Return "Win2000"
                                Case 1
                                    Return "WinXP"
                                Case 2
                                    Return "Win2003"
                            End Select
                        ' Every 6.x version lands here, whatever its minor number.
                        Case 6
                            Return "Vista/Win2008Server"
                        Case Else
                            Return "Unknown"
                    End Select
                Case PlatformID.WinCE
                    Return "Win CE"
            End Select
            Return "Unknown"
        End With
    End Function

    ''' <summary>
    ''' Formats a count of seconds as hh:mm:ss, with each part truncated toward zero by Fix. For
    ''' 3725.9: h=1, m=Fix(125.9/60)=2, s=Fix(5.9)=5, giving "01:02:05". Hours don't wrap, so 90000
    ''' gives "25:00:00". A negative t gives negative parts: -65 gives "00:-01:-05".
    ''' </summary>
    Public Shared Function GetTimeStr(ByVal t As Double) As String
        Dim h As Integer
        h = Fix(t / 3600)
        Dim m As Integer
        m = Fix((t - 3600 * h) / 60)
        Dim s As Integer
        s = Fix(t - 3600 * h - m * 60)

        GetTimeStr = h.ToString("D2") + ":" + m.ToString("D2") + ":" + s.ToString("D2")
    End Function
    ''' <summary>
    ''' Works like GetFileName: "C:\data\run1" gives "run1", and "C:\data\" gives an empty string.
    ''' </summary>
    Public Shared Function GetLastPath(ByVal path As String) As String
        Return path.Substring(path.LastIndexOf("\") + 1)
    End Function
    ''' <summary>
    ''' Bounding rectangle of two to four points, found by nested Math.Min and Math.Max on each
    ''' axis. For (5,1),(2,8),(7,3) it gives X=2, Y=1, Width=5, Height=7. Any other count, including
    ''' 1, computes nothing and returns an empty rectangle at the origin. A Nothing array throws on
    ''' Length.
    ''' </summary>
    Public Shared Function GetRectFromPts(ByVal srcPts() As Point) As Rectangle
        Dim retRt As Rectangle
        Dim tmpX, tmpY As Integer
        Select Case srcPts.Length
            Case 4
                retRt.X = Math.Min(Math.Min(Math.Min(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X)
                retRt.Y = Math.Min(Math.Min(Math.Min(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y)
                tmpX = Math.Max(Math.Max(Math.Max(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X)
                tmpY = Math.Max(Math.Max(Math.Max(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y)
            Case 3
                retRt.X = Math.Min(Math.Min(srcPts(0).X, srcPts(1).X), srcPts(2).X)
                retRt.Y = Math.Min(Math.Min(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y)
                tmpX = Math.Max(Math.Max(srcPts(0).X, srcPts(1).X), srcPts(2).X)
                tmpY = Math.Max(Math.Max(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y)
            Case 2
                retRt.X = Math.Min(srcPts(0).X, srcPts(1).X)
                retRt.Y = Math.Min(srcPts(0).Y, srcPts(1).Y)
                tmpX = Math.Max(srcPts(0).X, srcPts(1).X)
                tmpY = Math.Max(srcPts(0).Y, srcPts(1).Y)
            Case 1
        End Select
        ' Width and height are max minus min, so points lined up along one axis give a zero width
        ' or zero height.
        retRt.Width = tmpX - retRt.X
        retRt.Height = tmpY - retRt.Y
        Return retRt
    End Function
    ''' <summary>
    ''' 获取由两个点决定的矩形(规则矩形)
    ''' </summary>
    ''' <param name="ptStart"></param>
    ''' <param name="ptEnd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegularRectFromPoint(ByVal ptStart As Point, ByVal ptEnd As Point) As Rectangle
        ' Normalises a drag in any direction: (30,40) to (10,5) gives X=10, Y=5, Width=20,
        ' Height=35, the same as dragging the other way.
        Dim retRt As New Rectangle
        retRt.X = Math.Min(ptStart.X, ptEnd.X)
        retRt.Y = Math.Min(ptStart.Y, ptEnd.Y)
        retRt.Width = Math.Abs(ptEnd.X - ptStart.X)
        retRt.Height = Math.Abs(ptEnd.Y - ptStart.Y)
        Return retRt
    End Function

    ''' <summary>
    ''' 获取由两点决定的矩形
    ''' </summary>
    ''' <param name="ptStart">起始点</param>
    ''' <param name="ptEnd">终止点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRectFromPoint(ByVal ptStart As Point, ByVal ptEnd As Point) As Rectangle
        ' Keeps ptStart as the corner and takes signed differences, so a drag up or to the left
        ' gives a negative size: (30,40) to (10,5) gives Width=-20, Height=-35.
        ' GetRegularRectFromPoint gives the positive form.
        Dim retRt As New Rectangle
        retRt.X = ptStart.X
        retRt.Y = ptStart.Y
        retRt.Width = ptEnd.X - ptStart.X
        retRt.Height = ptEnd.Y - ptStart.Y
        Return retRt
    End Function

    ''' <summary>
    ''' 由点和半径决定的矩形
    ''' </summary>
    ''' <param name="center">中心点</param>
    ''' <param name="r">半径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRectFromPoint(ByVal center As Point, ByVal r As Integer) As Rectangle
        ' Square that bounds a circle of radius r: center (50,50) with r=10 gives (40,40,20,20). A
        ' negative r gives a negative size.
        Dim retRt As Rectangle
        retRt.X = center.X - r
        retRt.Y = center.Y - r
        retRt.Width = r * 2
        retRt.Height = r * 2
        Return retRt
    End Function
    ''' <summary>
    ''' Double products are stored into Integer fields with round-half-to-even: (3,5) scaled by 0.5
    ''' gives (2,2), because both 1.5 and 2.5 round to 2. Results beyond the Integer range throw
    ''' OverflowException.
    ''' </summary>
    Public Shared Sub ScaleTransPoint(ByVal srcPt As Point, ByRef destPt As Point, ByVal xRate As Double, ByVal yRate As Double)
        destPt.X = srcPt.X * xRate
        destPt.Y = srcPt.Y * yRate
    End Sub
    ''' <summary>
    ''' destPt is replaced by a clone of srcPt, so writing into it never changes the caller's source
    ''' array. Each point is then scaled with the same rounding as ScaleTransPoint. An empty srcPt
    ''' gives an empty destPt.
    ''' </summary>
    Public Shared Sub ScaleTransPoints(ByVal srcPt() As Point, ByRef destPt() As Point, ByVal xRate As Double, ByVal yRate As Double)
        ReDim destPt(srcPt.Length - 1)
        destPt = srcPt.Clone()
        For i As Integer = 0 To srcPt.Length - 1
            destPt(i).X = srcPt(i).X * xRate
            destPt(i).Y = srcPt(i).Y * yRate
        Next
    End Sub
    ''' <summary>
    ''' Rectangle bounding an ellipse with radii rx and ry around center. The function has no
    ''' declared return type, so the Rectangle comes back boxed as Object.
    ''' </summary>
    Public Shared Function GetRectFromPoint(ByVal center As Point, ByVal rx As Integer, ByVal ry As Integer)
        Dim retRt As Rectangle
        retRt.X = center.X - rx
        retRt.Y = center.Y - ry
        retRt.Width = rx * 2
        retRt.Height = ry * 2
        Return retRt
    End Function
    ''' <summary>
    ''' Moves the corner up-left by margin, then calls Rectangle.Inflate, which itself pushes each
    ''' side out by its argument. (10,10,20,20) with margin 2 becomes (4,4,28,28): the left and top
    ''' edges move out by 6, the right and bottom by 2.
    ''' </summary>
    Public Shared Sub IsoInfrate(ByRef rt As Rectangle, ByVal margin As Integer)
        rt.X = rt.X - margin
        rt.Y = rt.Y - margin
        rt.Inflate(margin * 2, margin * 2)
    End Sub
    ''' <summary>
    ''' The left and top edges move out by margin and the right and bottom edges by size:
    ''' (10,10,20,20) with margin 2 and size 3 becomes (8,8,25,25).
    ''' </summary>
    Public Shared Sub IsoInfrate(ByRef rt As Rectangle, ByVal margin As Integer, ByVal size As Integer)
        rt.X = rt.X - margin
        rt.Y = rt.Y - margin
        rt.Width = rt.Width + margin + size
        rt.Height = rt.Height + margin + size
    End Sub
    ''' <summary>
    ''' Multiplies position and size by the rates, which scales the rectangle about the origin
    ''' (0,0), not about its centre. Integer fields round half to even, so (3,3,5,5) at 0.5 becomes
    ''' (2,2,2,2).
    ''' </summary>
    Public Shared Sub ShrinkRect(ByRef rt As Rectangle, ByVal xRate As Double, ByVal yRate As Double)
        rt.X = rt.X * xRate
        rt.Y = rt.Y * yRate
        rt.Width = rt.Width * xRate
        rt.Height = rt.Height * yRate
    End Sub
    ''' <summary>
    ''' Finds the angle at ptCenter between the rays to ptStart and ptEnd, in radians, and reports
    ''' it through retAngle. Returns False, leaving retAngle unchanged, when any two points coincide
    ''' or Acos gives NaN. The sign comes from the 2-D cross product of centre-to-end with
    ''' centre-to-start.
    ''' </summary>
    Public Shared Function GetAngle(ByVal ptEnd As Point, ByVal ptStart As Point, ByVal ptCenter As Point, ByRef retAngle As Double) As Boolean
        Dim angle As Double
        Dim a As Double = GetLenBetPoints(ptEnd, ptStart)
        Dim b As Double = GetLenBetPoints(ptEnd, ptCenter)
        Dim c As Double = GetLenBetPoints(ptStart, ptCenter)
        If (a > 0 And b > 0 And c > 0) Then
            ' Law of cosines, with a as the side opposite the centre. Centre (0,0), start (10,0),
            ' end (0,10) gives π/2.
            angle = Math.Acos((c * c + b * b - a * a) / (2 * c * b))
            ' Rounding can push the cosine ratio just outside [-1, 1], where Math.Acos returns
            ' NaN; that case is reported as failure.
            If Double.IsNaN(angle) Then
                Return False
            Else
                Dim vectCE As Point = GetVector(ptCenter, ptEnd)
                Dim vectCS As Point = GetVector(ptCenter, ptStart)
                Dim vectSE As Point = GetVector(vectCS, vectCE)
                Dim cross As Double = vectCE.X * vectCS.Y - vectCE.Y * vectCS.X
                ' A positive cross product makes the angle negative. With centre (0,0) and start
                ' (10,0), end (0,-10) gives cross 0*0 - (-10)*10 = 100 and so -π/2. Collinear
                ' points give cross 0 and keep the positive value, e.g. π when end is opposite
                ' start.
                If cross > 0 Then
                    retAngle = angle * -1.0
                Else
                    retAngle = angle
                End If
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Passes the form's current Left, Top, Width and Height with flags 0, so position and size are
    ''' applied again unchanged while the window joins the topmost layer.
    ''' </summary>
    Public Shared Sub SetTopMostWindow(ByVal inForm As Form)
        SetWindowPos(inForm.Handle, HWND_TOPMOST, inForm.Left, inForm.Top, inForm.Width, inForm.Height, 0)
    End Sub

    ''' <summary>
    ''' Euclidean length, e.g. (3,4) gives 5. The squares are Integer products, so components whose
    ''' squares add up past the Integer range overflow before Sqrt is reached.
    ''' </summary>
    Public Shared Function GetVectorSize(ByVal vt As Point) As Double
        Return Math.Sqrt(vt.X * vt.X + vt.Y * vt.Y)
    End Function
    ''' <summary>
    ''' VB's / operator always divides as Double, so a vertical pair gives ±Infinity and identical
    ''' points give NaN instead of throwing.
    ''' </summary>
    Public Shared Function GetSlopeBetPt(ByVal pt1 As Point, ByVal pt2 As Point) As Double
        Return (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
    End Function
    ''' <summary>
    ''' Vector from pt1 to pt2: (2,3) to (5,1) gives (3,-2).
    ''' </summary>
    Public Shared Function GetVector(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        Dim retPt As New Point(pt2.X - pt1.X, pt2.Y - pt1.Y)
        Return retPt
    End Function
    ''' <summary>
    ''' Euclidean distance. As in GetVectorSize, the Integer products overflow when the squared
    ''' differences add up past the Integer range, e.g. for points 40000 apart on both axes.
    ''' </summary>
    Public Shared Function GetLenBetPoints(ByVal pt1 As Point, ByVal pt2 As Point) As Double
        Return Math.Sqrt((pt1.X - pt2.X) * (pt1.X - pt2.X) + (pt1.Y - pt2.Y) * (pt1.Y - pt2.Y))
    End Function
    ''' <summary>
    ''' Returns PointF so halves are kept: (1,2) and (2,3) give (1.5,2.5). GetCenterPoint rounds the
    ''' same midpoint to a Point.
    ''' </summary>
    Public Shared Function GetMidPoint(ByVal pt1 As Point, ByVal pt2 As Point) As PointF
        Dim retPt As New PointF((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        Return retPt
    End Function
    ''' <summary>
    ''' Moves srcPt by vect as an offset: (1,1) plus (3,-2) gives (4,-1).
    ''' </summary>
    Public Shared Function ParaPoint(ByVal srcPt As Point, ByVal vect As Point) As Point
        Return srcPt + vect
    End Function
    ''' <summary>
    ''' Uses 3.14 as the value of pi, so 180 gives 3.14 and 90 gives 1.57. RadianToDegree uses the
    ''' same constant, so a round trip returns the input.
    ''' </summary>
    Public Shared Function DegreeToRadian(ByVal d As Double) As Double
        Return d / 360 * 2 * 3.14
    End Function
    Public Shared Function RadianToDegree(ByVal d As Double) As Double
        Return 360 * d / (2 * 3.14)
    End Function
    ''' <summary>
    ''' Even-odd point-in-polygon test. Each edge from prevPt to C is checked for a crossing, and
    ''' every crossing toggles isInRegion. Starting prevPt at the last vertex closes the polygon.
    ''' Nothing, or fewer than three vertices, gives False.
    ''' </summary>
    Public Shared Function IsRegion(ByVal tP As Point, ByVal pts() As Point) As Boolean
        Dim isInRegion As Boolean = False
        Dim i As Integer
        Dim A, B, C, prevPt As Point 'virtual point

        If pts Is Nothing Then
            Return False
        End If

        Dim C_len As Integer = pts.Length
        If C_len < 3 Then
            Return False ' Can't form region
        End If

        prevPt = pts(C_len - 1)
        For i = 0 To C_len - 1
            C = pts(i)
            ' A is the edge's left end and B its right end, so B.X - A.X below is never negative
            ' and the comparison keeps one orientation.
            If C.X > prevPt.X Then
                A = prevPt
                B = C
            Else
                A = C
                B = prevPt
            End If
            ' The first test holds when tP.X lies in the edge's x-span with the left end excluded,
            ' so vertical edges never count. The second holds when the edge's y at tP.X is greater
            ' than tP.Y. For the square (0,0),(10,0),(10,10),(0,10) and tP (5,5), only the edge
            ' from (10,10) to (0,10) passes both tests (-50 < 0), giving one toggle and True.
            If ((C.X < tP.X) = (tP.X <= prevPt.X)) And ((tP.Y - A.Y) * (B.X - A.X) < (B.Y - A.Y) * (tP.X - A.X)) Then

                isInRegion = Not isInRegion
            End If
            prevPt = C
        Next
        Return isInRegion
    End Function
    ''' <summary>
    ''' The Double halves are rounded half to even into Integer fields, so (1,1) and (2,4) give
    ''' (2,2).
    ''' </summary>
    Public Shared Function GetCenterPoint(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        Dim retPt As New Point((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        Return retPt
    End Function
    ''' <summary>
    ''' Uses the same rounding as the two-point overload, so (0,0,5,3) gives (2,2).
    ''' </summary>
    Public Shared Function GetCenterPoint(ByVal rt As Rectangle) As Point
        Dim retPt As New Point(rt.X + rt.Width / 2, rt.Y + rt.Height / 2)
        Return retPt
    End Function
    ''' <summary>
    ''' destPt always becomes a new array cloned from srcPt, so the source is never rotated in place
    ''' even though it is passed ByRef. An angle of exactly 0 returns that copy unchanged.
    ''' </summary>
    Public Shared Sub RotatePoints(ByRef srcPt() As Point, ByRef destPt() As Point, ByVal center As Point, ByVal ang As Double)
        ReDim destPt(srcPt.Length - 1)
        destPt = srcPt.Clone()
        If ang = 0 Then
            Return
        End If
        Dim i As Integer
        For i = 0 To srcPt.Length - 1
            destPt(i) = RotatePoint(srcPt(i), center, ang)
        Next
    End Sub
    ''' <summary>
    ''' Shifts pt to the origin, applies the rotation matrix for ang radians, then shifts back. With
    ''' y pointing down on screen, a positive angle turns clockwise: (10,0) about (0,0) by π/2 gives
    ''' (0,10). The rotated offsets are rounded to Integer before pt is added back.
    ''' </summary>
    Public Shared Function RotatePoint(ByVal srcPt As Point, ByVal pt As Point, ByVal ang As Double) As Point
        If ang = 0 Then
            Return srcPt
        End If
        Dim retPt, movePt As Point
        movePt.X = srcPt.X - pt.X
        movePt.Y = srcPt.Y - pt.Y
        retPt.X = movePt.X * Math.Cos(ang) - movePt.Y * Math.Sin(ang)
        retPt.Y = movePt.X * Math.Sin(ang) + movePt.Y * Math.Cos(ang)
        retPt.X = retPt.X + pt.X
        retPt.Y = retPt.Y + pt.Y
        Return retPt
    End Function
    ''' <summary>
    ''' Distance from pt to the infinite line through the two points, using Ax + By + C = 0; the
    ''' segment's ends are not taken into account. Line (0,0)-(10,0) with pt (5,3) gives A=0, B=-10,
    ''' C=0, and |-30|/10 = 3. Identical start and end points make A, B and C zero, so the result is
    ''' NaN.
    ''' </summary>
    Public Shared Function GetDistLineToPt(ByVal ptStart As Point, ByVal ptEnd As Point, ByVal pt As Point) As Double
        Dim A As Double = ptEnd.Y - ptStart.Y
        Dim B As Double = ptStart.X - ptEnd.X
        Dim C As Double = ptStart.Y * ptEnd.X - ptStart.X * ptEnd.Y
        Dim retDist As Double = Math.Abs((A * pt.X + B * pt.Y + C)) / Math.Sqrt(A * A + B * B)
        Return retDist
    End Function
    ''' <summary>
    ''' Writes the minimum and maximum of each axis into minPt and maxPt, starting from 999999 for
    ''' the minima and 0 for the maxima. Those start values stay when no point beats them: an empty
    ''' array gives (999999,999999) and (0,0), and if every X is negative, maxPt.X stays 0.
    ''' </summary>
    Public Shared Sub SetMXPtFromPts(ByVal pts() As Point, ByRef minPt As Point, ByRef maxPt As Point)
        Dim tMaxX, tMaxY As Integer
        tMaxX = 0

        Dim tMinX, tMinY As Integer
        tMinX = 999999

        tMaxY = 0

        tMinY = 999999
        For Each pt In pts
            If tMinX > pt.X Then
                tMinX = pt.X
            End If
            If tMaxX < pt.X Then
                tMaxX = pt.X
            End If
            If tMinY > pt.Y Then
                tMinY = pt.Y
            End If
            If tMaxY < pt.Y Then
                tMaxY = pt.Y
            End If
        Next
        minPt.X = tMinX
        minPt.Y = tMinY
        maxPt.X = tMaxX
        maxPt.Y = tMaxY
    End Sub
    ''' <summary>
    ''' PointF bounding box for two to five points. Any other count leaves every field at 0.
    ''' </summary>
    Public Shared Function GetRectFromPts(ByVal srcPts() As PointF) As RectangleF
        Dim retRt As RectangleF
        Dim tmpX, tmpY As Single
        Select Case srcPts.Length
            Case 5
                retRt.X = Math.Min(Math.Min(Math.Min(Math.Min(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X), srcPts(4).X)
                retRt.Y = Math.Min(Math.Min(Math.Min(Math.Min(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y), srcPts(4).Y)
                tmpX = Math.Max(Math.Max(Math.Max(Math.Max(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X), srcPts(4).X)
                tmpY = Math.Max(Math.Max(Math.Max(Math.Max(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y), srcPts(4).Y)
            Case 4
                retRt.X = Math.Min(Math.Min(Math.Min(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X)
                retRt.Y = Math.Min(Math.Min(Math.Min(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y)
                tmpX = Math.Max(Math.Max(Math.Max(srcPts(0).X, srcPts(1).X), srcPts(2).X), srcPts(3).X)
                tmpY = Math.Max(Math.Max(Math.Max(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y), srcPts(3).Y)
            Case 3
                retRt.X = Math.Min(Math.Min(srcPts(0).X, srcPts(1).X), srcPts(2).X)
                retRt.Y = Math.Min(Math.Min(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y)
                tmpX = Math.Max(Math.Max(srcPts(0).X, srcPts(1).X), srcPts(2).X)
                tmpY = Math.Max(Math.Max(srcPts(0).Y, srcPts(1).Y), srcPts(2).Y)
            Case 2
                retRt.X = Math.Min(srcPts(0).X, srcPts(1).X)
                retRt.Y = Math.Min(srcPts(0).Y, srcPts(1).Y)
                tmpX = Math.Max(srcPts(0).X, srcPts(1).X)
                tmpY = Math.Max(srcPts(0).Y, srcPts(1).Y)
            Case 1
        End Select
        retRt.Width = tmpX - retRt.X
        retRt.Height = tmpY - retRt.Y
        Return retRt
    End Function
    ''' <summary>
    ''' No rounding: (3.5,1) to (1,2.5) gives (1,1,2.5,1.5).
    ''' </summary>
    Public Shared Function GetRegularRectFromPoint(ByVal ptStart As PointF, ByVal ptEnd As PointF) As RectangleF
        Dim retRt As New RectangleF
        retRt.X = Math.Min(ptStart.X, ptEnd.X)
        retRt.Y = Math.Min(ptStart.Y, ptEnd.Y)
        retRt.Width = Math.Abs(ptEnd.X - ptStart.X)
        retRt.Height = Math.Abs(ptEnd.Y - ptStart.Y)
        Return retRt
    End Function
    ''' <summary>
    ''' Signed form: Width or Height is negative when ptEnd lies above or to the left of ptStart.
    ''' </summary>
    Public Shared Function GetRectFromPoint(ByVal ptStart As PointF, ByVal ptEnd As PointF) As RectangleF
        Dim retRt As New RectangleF
        retRt.X = ptStart.X
        retRt.Y = ptStart.Y
        retRt.Width = ptEnd.X - ptStart.X
        retRt.Height = ptEnd.Y - ptStart.Y
        Return retRt
    End Function
    Public Shared Function GetRectFromPoint(ByVal center As PointF, ByVal r As Single) As RectangleF
        Dim retRt As RectangleF
        retRt.X = center.X - r
        retRt.Y = center.Y - r
        retRt.Width = r * 2
        retRt.Height = r * 2
        Return retRt
    End Function
    ''' <summary>
    ''' The Double products are narrowed to Single, so no rounding to whole numbers happens.
    ''' </summary>
    Public Shared Sub ScaleTransPoint(ByVal srcPt As PointF, ByRef destPt As PointF, ByVal xRate As Double, ByVal yRate As Double)
        destPt.X = srcPt.X * xRate
        destPt.Y = srcPt.Y * yRate
    End Sub
    ''' <summary>
    ''' Same cloning as the Point overload, so the caller's source array is left unchanged.
    ''' </summary>
    Public Shared Sub ScaleTransPoints(ByVal srcPt() As PointF, ByRef destPt() As PointF, ByVal xRate As Double, ByVal yRate As Double)
        ReDim destPt(srcPt.Length - 1)
        destPt = srcPt.Clone()
        For i As Integer = 0 To srcPt.Length - 1
            destPt(i).X = srcPt(i).X * xRate
            destPt(i).Y = srcPt(i).Y * yRate
        Next
    End Sub
    ''' <summary>
    ''' Unlike the Point overload, this one declares RectangleF as its return type. The Double radii
    ''' are narrowed to Single.
    ''' </summary>
    Public Shared Function GetRectFromPoint(ByVal center As PointF, ByVal rx As Double, ByVal ry As Double) As RectangleF
        Dim retRt As RectangleF
        retRt.X = center.X - rx
        retRt.Y = center.Y - ry
        retRt.Width = rx * 2
        retRt.Height = ry * 2
        Return retRt
    End Function
    ''' <summary>
    ''' Same shift as the Point overload: (10,10,20,20) with margin 1.5 becomes (5.5,5.5,26,26).
    ''' </summary>
    Public Shared Sub IsoInfrate(ByRef rt As RectangleF, ByVal margin As Double)
        rt.X = rt.X - margin
        rt.Y = rt.Y - margin
        rt.Inflate(margin * 2, margin * 2)
    End Sub
    ''' <summary>
    ''' The left and top edges move out by margin, and the right and bottom edges by size.
    ''' </summary>
    Public Shared Sub IsoInfrate(ByRef rt As RectangleF, ByVal margin As Double, ByVal size As Double)
        rt.X = rt.X - margin
        rt.Y = rt.Y - margin
        rt.Width = rt.Width + (margin + size)
        rt.Height = rt.Height + (margin + size)
    End Sub
    ''' <summary>
    ''' Scales about the origin without rounding: (3,3,5,5) at 0.5 becomes (1.5,1.5,2.5,2.5).
    ''' </summary>
    Public Shared Sub ShrinkRect(ByRef rt As RectangleF, ByVal xRate As Double, ByVal yRate As Double)
        rt.X = rt.X * xRate
        rt.Y = rt.Y * yRate
        rt.Width = rt.Width * xRate
        rt.Height = rt.Height * yRate
    End Sub
    ''' <summary>
    ''' Uses the same law of cosines, NaN check and cross-product sign rule as the Point overload,
    ''' on Single coordinates.
    ''' </summary>
    Public Shared Function GetAngle(ByVal ptEnd As PointF, ByVal ptStart As PointF, ByVal ptCenter As PointF, ByRef retAngle As Double) As Boolean
        Dim angle As Double
        Dim a As Double = GetLenBetPoints(ptEnd, ptStart)
        Dim b As Double = GetLenBetPoints(ptEnd, ptCenter)
        Dim c As Double = GetLenBetPoints(ptStart, ptCenter)
        If (a > 0 And b > 0 And c > 0) Then
            angle = Math.Acos((c * c + b * b - a * a) / (2 * c * b))
            If Double.IsNaN(angle) Then
                Return False
            Else
                Dim vectCE As PointF = GetVector(ptCenter, ptEnd)
                Dim vectCS As PointF = GetVector(ptCenter, ptStart)
                Dim vectSE As PointF = GetVector(vectCS, vectCE)
                If vectCE.X * vectCS.Y - vectCE.Y * vectCS.X > 0 Then
                    retAngle = angle * -1.0
                Else
                    retAngle = angle
                End If
                Return True
            End If
        Else
            Return False
        End If
    End Function
    Public Shared Function GetVectorSize(ByVal vt As PointF) As Double
        Return Math.Sqrt(vt.X * vt.X + vt.Y * vt.Y)
    End Function
    ''' <summary>
    ''' Same Double division as the Point overload: a vertical pair gives ±Infinity, and identical
    ''' points give NaN.
    ''' </summary>
    Public Shared Function GetSlopeBetPt(ByVal pt1 As PointF, ByVal pt2 As PointF) As Double
        Return (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
    End Function
    Public Shared Function GetVector(ByVal pt1 As PointF, ByVal pt2 As PointF) As PointF
        Dim retPt As New PointF(pt2.X - pt1.X, pt2.Y - pt1.Y)
        Return retPt
    End Function
    Public Shared Function GetLenBetPoints(ByVal pt1 As PointF, ByVal pt2 As PointF) As Double
        Return Math.Sqrt((pt1.X - pt2.X) * (pt1.X - pt2.X) + (pt1.Y - pt2.Y) * (pt1.Y - pt2.Y))
    End Function
    Public Shared Function GetMidPoint(ByVal pt1 As PointF, ByVal pt2 As PointF) As PointF
        Dim retPt As New PointF((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        Return retPt
    End Function
    ''' <summary>
    ''' Adds the components one by one, with the same result as the Point overload's + operator.
    ''' </summary>
    Public Shared Function ParaPoint(ByVal srcPt As PointF, ByVal vect As PointF) As PointF
        Dim retPt As New PointF(srcPt.X + vect.X, srcPt.Y + vect.Y)
        Return retPt
    End Function
    ''' <summary>
    ''' Same even-odd crossing test as the Point overload, with the same half-open x-span rule.
    ''' </summary>
    Public Shared Function IsRegion(ByVal tP As PointF, ByVal pts() As PointF) As Boolean
        Dim isInRegion As Boolean = False
        Dim i As Integer
        Dim A, B, C, prevPt As PointF 'virtual point

        If pts Is Nothing Then
            Return False
        End If

        Dim C_len As Integer = pts.Length
        If C_len < 3 Then
            Return False ' Can't form region
        End If

        prevPt = pts(C_len - 1)
        For i = 0 To C_len - 1
            C = pts(i)
            If C.X > prevPt.X Then
                A = prevPt
                B = C
            Else
                A = C
                B = prevPt
            End If
            If ((C.X < tP.X) = (tP.X <= prevPt.X)) And ((tP.Y - A.Y) * (B.X - A.X) < (B.Y - A.Y) * (tP.X - A.X)) Then

                isInRegion = Not isInRegion
            End If
            prevPt = C
        Next
        Return isInRegion
    End Function
    ''' <summary>
    ''' Exact centre with no rounding: (0,0,5,3) gives (2.5,1.5).
    ''' </summary>
    Public Shared Function GetCenterPoint(ByVal rt As RectangleF) As PointF
        Dim retPt As New PointF(rt.X + rt.Width / 2, rt.Y + rt.Height / 2)
        Return retPt
    End Function
    ''' <summary>
    ''' Clones srcPt into a new destPt before rotating, so the caller's array is never changed.
    ''' RotateRect relies on this when it passes its corners array and an empty rotated variable.
    ''' </summary>
    Public Shared Sub RotatePoints(ByRef srcPt() As PointF, ByRef destPt() As PointF, ByVal center As PointF, ByVal ang As Double)
        ReDim destPt(srcPt.Length - 1)
        destPt = srcPt.Clone()
        If ang = 0 Then
            Return
        End If
        Dim i As Integer
        For i = 0 To srcPt.Length - 1
            destPt(i) = RotatePoint(srcPt(i), center, ang)
        Next
    End Sub
    ''' <summary>
    ''' No rounding here, so (10,0) about (0,0) by π/2 gives a tiny non-zero X next to Y=10.
    ''' </summary>
    Public Shared Function RotatePoint(ByVal srcPt As PointF, ByVal pt As PointF, ByVal ang As Double) As PointF
        If ang = 0 Then
            Return srcPt
        End If
        Dim retPt, movePt As PointF
        movePt.X = srcPt.X - pt.X
        movePt.Y = srcPt.Y - pt.Y
        retPt.X = movePt.X * Math.Cos(ang) - movePt.Y * Math.Sin(ang)
        retPt.Y = movePt.X * Math.Sin(ang) + movePt.Y * Math.Cos(ang)
        retPt.X = retPt.X + pt.X
        retPt.Y = retPt.Y + pt.Y
        Return retPt
    End Function
    ''' <summary>
    ''' Bounding box of the rectangle's four corners rotated by RotatePoint around center.
    ''' </summary>
    Public Shared Function RotateRect(ByVal rt As RectangleF, ByVal center As PointF, ByVal ang As Double) As RectangleF
        ' The corners go top-left, top-right, bottom-right, bottom-left, so GetRectFromPts takes
        ' its four-point case. Rotating (0,0,10,10) by π/2 about (0,0) moves the corners to X
        ' -10..0 and Y 0..10, giving a 10-by-10 box at (-10,0).
        Dim corners() As PointF = {rt.Location, New PointF(rt.Right, rt.Top), New PointF(rt.Right, rt.Bottom), New PointF(rt.Left, rt.Bottom)}
        Dim rotated() As PointF = Nothing
        RotatePoints(corners, rotated, center, ang)
        Return GetRectFromPts(rotated)
    End Function
    ''' <summary>
    ''' Same line-distance formula on Single inputs; ptStart equal to ptEnd still gives NaN.
    ''' </summary>
    Public Shared Function GetDistLineToPt(ByVal ptStart As PointF, ByVal ptEnd As PointF, ByVal pt As PointF) As Double
        Dim A As Double = ptEnd.Y - ptStart.Y
        Dim B As Double = ptStart.X - ptEnd.X
        Dim C As Double = ptStart.Y * ptEnd.X - ptStart.X * ptEnd.Y
        Dim retDist As Double = Math.Abs((A * pt.X + B * pt.Y + C)) / Math.Sqrt(A * A + B * B)
        Return retDist
    End Function
    ''' <summary>
    ''' Uses the same start values as the Point overload, so an empty array or all-negative
    ''' coordinates leave 999999 or 0 in the results.
    ''' </summary>
    Public Shared Sub SetMXPtFromPts(ByVal pts() As PointF, ByRef minPt As PointF, ByRef maxPt As PointF)
        Dim tMaxX, tMaxY As Double
        tMaxX = 0

        Dim tMinX, tMinY As Double
        tMinX = 999999

        tMaxY = 0

        tMinY = 999999
        For Each pt In pts
            If tMinX > pt.X Then
                tMinX = pt.X
            End If
            If tMaxX < pt.X Then
                tMaxX = pt.X
            End If
            If tMinY > pt.Y Then
                tMinY = pt.Y
            End If
            If tMaxY < pt.Y Then
                tMaxY = pt.Y
            End If
        Next
        minPt.X = tMinX
        minPt.Y = tMinY
        maxPt.X = tMaxX
        maxPt.Y = tMaxY
    End Sub
    ''' <summary>
    ''' Tests whether segments p1-p2 and P3-p4 touch or cross. It first rejects by bounding box on
    ''' each axis, then checks that neither segment has both endpoints strictly on one side of the
    ''' other's line. A product of exactly 0 passes, so touching at an endpoint or overlapping
    ''' collinearly counts as intersecting. (0,0)-(10,10) and (0,10)-(10,0) return True.
    ''' </summary>
    Public Shared Function IntersectSegments(ByVal p1 As Point, ByVal p2 As Point, ByVal P3 As Point, ByVal p4 As Point) As Boolean
        '快速排斥实验
        If p1.X >= p2.X Then
            ' With p1 as the right end, the test rejects when P3 and p4 both lie right of p1 or
            ' both lie left of p2. The Else branch does the same with the ends swapped.
            If (p1.X < P3.X And p1.X < p4.X) Or (p2.X > P3.X And p2.X > p4.X) Then Return False
        Else
            If (p2.X < P3.X And p2.X < p4.X) Or (p1.X > P3.X And p1.X > p4.X) Then Return False
        End If
        If p1.Y >= p2.Y Then
            If (p1.Y < P3.Y And p1.Y < p4.Y) Or (p2.Y > P3.Y And p2.Y > p4.Y) Then Return False
        Else
            If (p2.Y < P3.Y And p2.Y < p4.Y) Or (p1.Y > P3.Y And p1.Y > p4.Y) Then Return False
        End If
        ' Multiplies the cross products of p1-p2 with p1-P3 and with p1-p4. A positive result
        ' means P3 and p4 lie on the same side of line p1p2. CDbl makes the first bracket a
        ' Double, so the outer product is computed in Double.
        If (((p1.X - p2.X) * (P3.Y - p1.Y) + CDbl(p1.Y - p2.Y) * CDbl(p1.X - P3.X)) * ((p1.X - p2.X) * (p4.Y - p1.Y) + (p1.Y - p2.Y) * (p1.X - p4.X))) > 0 Then Return False
        ' The same test the other way round: p1 and p2 against the line through P3 and p4.
        If (((P3.X - p4.X) * (p1.Y - P3.Y) + CDbl(P3.Y - p4.Y) * CDbl(P3.X - p1.X)) * ((P3.X - p4.X) * (p2.Y - P3.Y) + (P3.Y - p4.Y) * (P3.X - p2.X))) > 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Walks every polygon edge, including the closing edge from the last vertex back to the first,
    ''' and records where segment pt1-pt2 crosses it. The first hit goes to retPt1 and the second to
    ''' retPt2, then the walk stops. Returns 0, 1 or 2, leaving the outputs for hits not found
    ''' untouched. A crossing exactly at a vertex can be found on both edges that meet there, giving
    ''' two equal points.
    ''' </summary>
    Public Shared Function ClipLineByPolygon(ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal polyGon() As PointF, ByRef retPt1 As PointF, ByRef retPt2 As PointF) As Integer
        Dim tP1, tP2 As PointF
        Dim retCount As Integer = 0
        Dim polyGonLen As Integer = polyGon.Length - 1
        Dim tPt As PointF
        For i As Integer = 0 To polyGonLen
            If i = polyGonLen Then
                tP1 = polyGon(i)
                tP2 = polyGon(0)
            Else
                tP1 = polyGon(i)
                tP2 = polyGon(i + 1)
            End If
            ' A NaN vertex ends the walk with 0 at once, even if retPt1 was already written for an
            ' earlier edge.
            If Double.IsNaN(tP1.X) Or Double.IsNaN(tP1.Y) Or Double.IsNaN(tP2.X) Or Double.IsNaN(tP2.Y) Then
                System.Console.WriteLine("Double.IsNaN(bt1.X) Or Double.IsNaN(bt1.Y) Or Double.IsNaN(bt2.X) Or Double.IsNaN(bt2.Y)")
                Return 0
            End If
            ' The polygon edge is passed as the first segment, so the hit point is interpolated
            ' along the edge.
            If CrossLinePoint(tP1, tP2, pt1, pt2, tPt) Then
                If retCount = 1 Then
                    retPt2 = tPt
                    retCount += 1
                    Exit For
                Else
                    retPt1 = tPt
                    retCount += 1
                End If
            End If
        Next
        Return retCount
    End Function
    ''' <summary>
    ''' Finds the crossing of segments pt1-pt2 and bt1-bt2 by parameters: t/denominator is the
    ''' position along pt1-pt2 and s/denominator the position along bt1-bt2, and both must lie in
    ''' [0,1], ends included. For (0,0)-(10,0) and (5,-5)-(5,5), the denominator is 100 and t = s =
    ''' 50, so both ratios are 0.5 and lp is (5,0).
    ''' </summary>
    Public Shared Function CrossLinePoint(ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal bt1 As PointF, ByVal bt2 As PointF, ByRef lp As PointF) As Boolean
        Dim denominator As Double
        Dim t As Double
        Dim s As Double

        ' Only the pt segment is checked for NaN here; ClipLineByPolygon checks its edge points
        ' before passing them in this position.
        If Double.IsNaN(pt1.X) Or Double.IsNaN(pt1.Y) Or Double.IsNaN(pt2.X) Or Double.IsNaN(pt2.Y) Then
            System.Console.WriteLine("Input value is NaN!!!!!")
            Return False
        End If
        denominator = (bt2.Y - bt1.Y) * (pt2.X - pt1.X) - (bt2.X - bt1.X) * (pt2.Y - pt1.Y)
        ' Zero when the segments are parallel or collinear, which is reported as no intersection
        ' even when collinear segments overlap.
        If denominator = 0 Then
            Return False
        End If
        t = (bt2.X - bt1.X) * (pt1.Y - bt1.Y) - (bt2.Y - bt1.Y) * (pt1.X - bt1.X)
        s = (pt2.X - pt1.X) * (pt1.Y - bt1.Y) - (pt2.Y - pt1.Y) * (pt1.X - bt1.X)

        Dim dblLRatio As Double = t / denominator
        Dim dblLnRatio As Double = s / denominator
        If ((dblLRatio < 0) Or (dblLRatio > 1) Or (dblLnRatio < 0) Or (dblLnRatio > 1)) Then
            Return False
        End If
        ' With a non-zero denominator, t = 0 and s = 0 together mean pt1 coincides with bt1, and
        ' that shared start point is not reported.
        If t = 0 And s = 0 Then
            Return False
        End If

        lp.X = pt1.X + dblLRatio * (pt2.X - pt1.X)
        lp.Y = pt1.Y + dblLRatio * (pt2.Y - pt1.Y)
        Return True
    End Function
    ''' <summary>
    ''' Tests whether the segment meets the axis-aligned rectangle, edges included. It clips the
    ''' segment's x-range to the rectangle, evaluates the segment's line at the two clipped x
    ''' values, and checks the resulting y-range against the rectangle. Segment (-5,5)-(15,5) with
    ''' rectangle (0,0)-(10,10) clips to x 0..10 and y 5..5, and returns True; the same segment at
    ''' y=12 fails the y check.
    ''' </summary>
    Public Shared Function SegmentIntersectRectangle(ByVal a_rectangleMinX As Double, ByVal a_rectangleMinY As Double, ByVal a_rectangleMaxX As Double, ByVal a_rectangleMaxY As Double, ByVal a_p1x As Double, ByVal a_p1y As Double, ByVal a_p2x As Double, ByVal a_p2y As Double) As Boolean
        ' Find min and max X for the segment   
        Dim minX As Double = a_p1x
        Dim maxX As Double = a_p2x
        If (a_p1x > a_p2x) Then
            minX = a_p2x
            maxX = a_p1x
        End If
        ' Find the intersection of the segment's and rectangle's x-projections   
        If (maxX > a_rectangleMaxX) Then
            maxX = a_rectangleMaxX
        End If
        If (minX < a_rectangleMinX) Then
            minX = a_rectangleMinX
        End If
        If (minX > maxX) Then
            ' If their projections do not intersect return false   
            Return False
        End If
        ' Find corresponding min and max Y for min and max X we found before   
        Dim minY As Double = a_p1y
        Dim maxY As Double = a_p2y
        Dim dx As Double = a_p2x - a_p1x
        ' For a near-vertical segment (|dx| up to 1e-7), no slope is computed and the segment's
        ' own end y values become the y-range, which avoids a huge or infinite slope.
        If (Math.Abs(dx) > 0.0000001) Then
            Dim a As Double = (a_p2y - a_p1y) / dx
            Dim b As Double = a_p1y - a * a_p1x
            minY = a * minX + b
            maxY = a * maxX + b
        End If
        ' A falling line leaves minY above maxY at this point, so the two are swapped before
        ' clipping.
        If (minY > maxY) Then
            Dim tmp As Double = maxY
            maxY = minY
            minY = tmp
        End If
        ' Find the intersection of the segment's and rectangle's y-projections   
        If (maxY > a_rectangleMaxY) Then
            maxY = a_rectangleMaxY
        End If
        If (minY < a_rectangleMinY) Then
            minY = a_rectangleMinY
        End If
        If (minY > maxY) Then
            ' If their projections do not intersect return false   
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Sets the form's Region to a rounded rectangle made of four quarter-arcs joined by straight
    ''' edges. cW and cH are the full width and height of each corner's ellipse, so each corner's
    ''' radius is cW/2 by cH/2. The form's size is read once, so the method has to be called again
    ''' after the form is resized.
    ''' </summary>
    Public Shared Sub SetRoundForm(ByRef srcForm As Form, ByVal cW As Integer, ByVal cH As Integer)

        Dim srcFormW As Integer = srcForm.Width
        Dim srcFormH As Integer = srcForm.Height
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        path.StartFigure()
        ' The arcs run clockwise on screen: top-left starts at 180°, top-right at -90°,
        ' bottom-right at 0° and bottom-left at 90°, each sweeping 90°. This keeps the path one
        ' continuous outline.
        path.AddArc(New Rectangle(0, 0, cW, cH), 180, 90)
        path.AddLine(cW, 0, srcFormW - cW, 0)
        path.AddArc(New Rectangle(srcFormW - cW, 0, cW, cH), -90, 90)
        path.AddLine(srcFormW, cH, srcFormW, srcFormH - cH)
        path.AddArc(New Rectangle(srcFormW - cW, srcFormH - cH, cW, cH), 0, 90)
        path.AddLine(srcFormW - cW, srcFormH, cW, srcFormH)
        path.AddArc(New Rectangle(0, srcFormH - cH, cW, cH), 90, 90)
        path.CloseFigure()
        srcForm.Region = New Region(path)

    End Sub
    ''' <summary>
    ''' Convert.ToInt32 rounds half to even before the parity test, and the 1 is added to the
    ''' original value, not the rounded one. So 3 becomes 4, 2.6 rounds to 3 and becomes 3.6, and
    ''' 2.5 rounds to 2 and stays 2.5.
    ''' </summary>
    Public Shared Sub MakeEvenVal(ByRef val As Single)
        Dim reminder As Integer
        Math.DivRem(Convert.ToInt32(val), 2, reminder)
        If reminder <> 0 Then
            val = val + 1
        End If

    End Sub

    ''' <summary>
    ''' 获取鼠标位置
    ''' </summary>
    ''' <param name="lpPoint"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DllImportAttribute("user32", SetLastError:=True)> _
    Public Shared Function GetCursorPos(ByRef lpPoint As Point) As Long
    End Function

    ''' <summary>
    ''' The DPI helpers above read DPI through System.Drawing.Graphics and do not call these GDI
    ''' entry points.
    ''' </summary>
    <DllImportAttribute("Gdi32.dll")> _
   Private Shared Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Integer) As Int32
    End Function

    <DllImportAttribute("Gdi32.dll")> _
   Private Shared Function CreateDC(ByVal lpszDriver As String, ByVal lpszDeviceName As String, ByVal lpszOutput As String, ByVal devMode As System.IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Reads a value from an INI file into lpReturnedString, copying at most nSize characters
    ''' including the terminator, and returns the number of characters copied. lpDefault is used
    ''' when the key is absent.
    ''' </summary>
    <DllImportAttribute("KERNEL32.DLL", CharSet:=CharSet.Auto)> _
    Public Shared Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' GetWindowLong, SetWindowLong and SetLayeredWindowAttributes work in sequence: a window needs
    ''' the layered extended style, set through SetWindowLong, before SetLayeredWindowAttributes has
    ''' any effect.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function GetWindowLong(ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function SetWindowLong(ByVal hwnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' bAlpha runs from 0 (fully transparent) to 255 (opaque). dwFlag chooses whether crKey, the
    ''' alpha value, or both are applied.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function SetLayeredWindowAttributes(ByVal hwnd As IntPtr, ByVal crKey As Integer, ByVal bAlpha As Integer, ByVal dwFlag As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sends msg synchronously and returns the result from the receiving window procedure.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function SendMessage(ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns IntPtr.Zero when no top-level window matches. Passing Nothing for an argument
    ''' matches any class or any title.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function ShowWindow(ByVal hwnd As Long, ByVal nCmdShow As Long) As IntPtr
    End Function
    ''' <summary>
    ''' hwnd and hWndInsertAfter are Integer, so HWND_TOPMOST (-1) and HWND_NOTOPMOST (-2) can be
    ''' passed directly. SetTopMostWindow is the only caller in this class.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
    Public Shared Function SetWindowPos(ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    End Function
    ''' <summary>
    ''' 获取当前进程窗口的句柄
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function GetForegroundWindow() As IntPtr
    End Function

    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function GetSafeHwnd() As IntPtr
    End Function

    '用于使窗体可以在控件上拖动
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function ReleaseCapture() As Long
    End Function

    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function SetCapture() As Long
    End Function

    ''' <summary>
    ''' Returns an icon handle from an executable, DLL or icon file; GetFileIcon calls it with the
    ''' current process handle as hInst. The handle is released by DestroyIcon, not by disposing an
    ''' Icon that wraps it.
    ''' </summary>
    <DllImportAttribute("shell32", SetLastError:=True)> _
   Public Shared Function ExtractIcon(ByVal hInst As IntPtr, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' A return value greater than 32 means success; smaller values are error codes.
    ''' </summary>
    <DllImportAttribute("shell32", SetLastError:=True)> _
   Public Shared Function ShellExecute(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As IntPtr
    End Function

    ''' <summary>
    ''' psfi is ByRef, so the shell writes into the caller's SHFILEINFO. cbFileInfo must be
    ''' Marshal.SizeOf of that structure, which is what GetFileIcon2 passes.
    ''' </summary>
    <DllImportAttribute("shell32", SetLastError:=True)> _
   Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' ShowCursor changes a display counter rather than setting a state: the cursor shows while the
    ''' counter is zero or above, so hide and show calls have to be balanced.
    ''' </summary>
    <DllImportAttribute("user32", SetLastError:=True)> _
   Public Shared Function ShowCursor(ByVal bShow As Long) As Long
    End Function

    ''' <summary>
    ''' Blocks until the handle is signalled or dwMilliseconds have passed. -1 waits without limit,
    ''' and a return of 0 means the handle was signalled.
    ''' </summary>
    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer

    ''' <summary>
    ''' Creates a GDI+ bitmap from a BITMAPINFO pointer and a pixel-data pointer and returns a
    ''' status, where 0 means success. pBitmap receives a native GDI+ handle, not a managed Bitmap.
    ''' </summary>
    <DllImportAttribute("GdiPlus.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Function GdipCreateBitmapFromGdiDib(ByVal pBIH As IntPtr, ByVal pPix As IntPtr, ByRef pBitmap As IntPtr) As Integer
    End Function

    '使用PNFLib DLL库(必须是动态库，否则无法链接)
    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Sub SendMsgToBoard(ByVal msgId As Integer)
    End Sub

    ''' <summary>
    ''' As with the other entries from this library, the DLL is loaded at the first call to any of
    ''' them, so a missing DLL shows up as DllNotFoundException at that call rather than at startup.
    ''' ExactSpelling binds each name exactly as written.
    ''' </summary>
    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Sub KillProcessPdf()
    End Sub

    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Sub KillProcessVKeyboard()
    End Sub

    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Sub HideTaskBar()
    End Sub

    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Sub ShowTaskBar()
    End Sub

    ''' <summary>
    ''' 0：显示，1：隐藏
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DllImportAttribute("ZENDERIOUnifLib.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode)> _
    Public Shared Function GetTaskBarStatus() As Integer
    End Function

End Class
