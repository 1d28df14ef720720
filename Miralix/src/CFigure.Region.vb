Imports System.Drawing.Drawing2D

Partial Public Class CFigure
    ''' <summary>
    ''' The object types of figures (the same numbers as PNFDEF_ObjectType).
    ''' </summary>
    Public Enum FigureMode
        ERASER_MODE = 12
        PEN_MODE = 90
        BACK_GROUND_MODE = 98
    End Enum

    ''' <summary>
    ''' Edit handles of a selection (the program's EDT_LN_* numbers): LOC1 to LOC4 are the handles
    ''' that follow the vertical drag (N, S, NE, SE), LOC5 to LOC8 those that follow the
    ''' horizontal drag (E, W, SW, NW).
    ''' </summary>
    Public Const TYPE_LOC1 As Integer = 51
    Public Const TYPE_LOC2 As Integer = 52
    Public Const TYPE_LOC3 As Integer = 55
    Public Const TYPE_LOC4 As Integer = 56
    Public Const TYPE_LOC5 As Integer = 53
    Public Const TYPE_LOC6 As Integer = 54
    Public Const TYPE_LOC7 As Integer = 57
    Public Const TYPE_LOC8 As Integer = 58
    Public Const TYPE_ROTATE As Integer = 59

    ''' <summary>
    ''' Text alignments kept in m_Align (the numbers of HorizontalAlignment).
    ''' </summary>
    Public Const LEFT_ALIGN As Integer = HorizontalAlignment.Left
    Public Const RIGHT_ALIGN As Integer = HorizontalAlignment.Right
    Public Const CENTER_ALIGN As Integer = HorizontalAlignment.Center

    Public Function IsInsideActiveRegion(ByVal pt As PointF) As Boolean
        Return IsInsideActiveRegion(pt, m_ptStart, m_ptEnd, m_Points)
    End Function

    ''' <summary>
    ''' The area the figure covers on screen: its selection rectangle, grown by the line
    ''' thickness, scaled to m_WorkAreaCur and rotated by m_dFigAngle about its centre.
    ''' </summary>
    Public Function GetTransformedRegion() As Region
        Dim rectTmp As RectangleF = GetSelectRect()
        Dim dThick As Single = CType(CBizCom.GetRealThick(CType(m_nThick, Integer), m_WorkAreaOrg), Single)
        rectTmp.Inflate(dThick, dThick)
        Dim path As New GraphicsPath
        path.AddRectangle(rectTmp)
        Using mtx As New Matrix
            If Not (m_WorkAreaCur = m_WorkAreaOrg OrElse m_WorkAreaOrg.IsEmpty) Then
                mtx.Scale(CSng(m_WorkAreaCur.Width / m_WorkAreaOrg.Width), CSng(m_WorkAreaCur.Height / m_WorkAreaOrg.Height))
            End If
            If m_dFigAngle <> 0 Then mtx.RotateAt(CSng(CUtil.RadianToDegree(m_dFigAngle)), GetCenterPoint())
            path.Transform(mtx)
        End Using
        Return New Region(path)
    End Function
End Class
