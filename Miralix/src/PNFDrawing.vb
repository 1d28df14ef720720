Imports System.Collections.Generic

Public Class PNFDrawing
    ''' <summary>
    ''' _property is late-bound and needs Keys and an indexer. Each pair is copied as is, and a
    ''' duplicate key throws.
    ''' </summary>
    Private Sub SetPNFDrawing(_property As Object)
        Dim keys = _property.Keys
        Dim keyVal As Object

        For Each keyVal In keys
            drawingDic.Add(keyVal, _property(keyVal))
        Next
    End Sub

    Public drawingDic As New Dictionary(Of String, Object)


    ''' <summary>
    ''' Leaves drawingDic empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(value As Object)
        SetPNFDrawing(value)
    End Sub
End Class
