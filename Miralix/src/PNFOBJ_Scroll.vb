''' <summary>
''' Builds a PNFOBJ_Pos from eight bytes, a Size or a Point, with the two Int32 values, or width and
''' height, becoming X and Y.
''' </summary>
Public Class PNFOBJ_Scroll
    Inherits PNFOBJ_Pos

    Private m_Pos As OBJ_Scroll

    Public Sub New(ByVal base As Byte())
        ' X is the Int32 at offset 0 and Y the one at offset 4.
        Dim pos As New System.Drawing.Point(BitConverter.ToInt32(base, 0), BitConverter.ToInt32(base, 4))
        SetValue() = pos
    End Sub


    Public Sub New(ByVal _Size As System.Drawing.Size)
        Dim pos As New Drawing.Point(_Size.Width, _Size.Height)
        SetValue() = pos
    End Sub

    Public Sub New(ByVal _point As System.Drawing.Point)
        SetValue() = _point
    End Sub

End Class
