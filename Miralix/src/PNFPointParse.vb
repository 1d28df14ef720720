Imports System.Collections.Generic
Imports System.Net.Json

''' <summary>
''' JSON counterpart of PNFPoint: each member of the JSON object becomes a name-to-value entry, and
''' two members with the same name make Add throw.
''' </summary>
Public Class PNFPointParse
    Public Sub New(value As Object)
        SetPNFPoint(value)
    End Sub

    Private Sub SetPNFPoint(_property As Object)
        Dim _value As JsonObject

        For Each _value In _property.GetValue()
            pointDic.Add(_value.Name, _value.GetValue())
        Next
    End Sub


    Public pointDic As New Dictionary(Of String, Object)
End Class
