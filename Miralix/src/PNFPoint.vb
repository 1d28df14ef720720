Imports System.Collections.Generic

Public Class PNFPoint
    ''' <summary>
    ''' Copies every key and value of a late-bound dictionary-like object into pointDic; a duplicate
    ''' key throws.
    ''' </summary>
    Private Sub SetPNFPoint(_property As Object)
        Dim keys As Object = _property.Keys
        Dim keyVal As Object

        For Each keyVal In keys
            pointDic.Add(keyVal, _property(keyVal))
        Next
    End Sub

    Public pointDic As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Leaves pointDic empty.
    ''' </summary>
    Sub New()
    End Sub

    Public Sub New(value As Object)
        SetPNFPoint(value)
    End Sub
End Class
