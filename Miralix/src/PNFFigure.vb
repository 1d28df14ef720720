Imports System.Collections.Generic
Imports BizCom.CBizCom

''' <summary>
''' Dictionary counterpart of PNFFigBufParse: entries under "m_stroke", in any case, are each
''' converted by PNFPoint, and the other entries are copied.
''' </summary>
Public Class PNFFigure
    Private Sub SetPNFFigure(_property As Object)
        Dim keys = _property.Keys
        Dim keyVal As Object

        For Each keyVal In keys
            If keyVal.ToString() _
              .ToLower() _
              .Equals("m_stroke".ToLower()) Then
                For Each _buf In _property(keyVal)
                    Me(keyVal.ToString()) = _buf
                Next
            Else
                ' A duplicate key makes Add throw.
                figureDic.Add(keyVal, _property(keyVal))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each assignment appends one point to the single m_Stroke list and rebinds KEY to it, so
    ''' points under one key accumulate in order.
    ''' </summary>
    Default Public WriteOnly Property SET_STROKE(ByVal KEY As String) As Object
        Set(ByVal value As Object)
            Dim pnfPoint As New PNFPoint(value)
            m_Stroke.Add(pnfPoint.pointDic)
            If (figureDic.ContainsValue(value) = False) Then
                If (figureDic.ContainsKey(KEY)) Then
                    figureDic.Remove(KEY)
                End If

                figureDic.Add(KEY, m_Stroke)
            End If
        End Set
    End Property

    Dim m_Stroke As New ArrayList
    Public figureDic As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Leaves figureDic empty; entries arrive through the default property.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
