Imports System.Collections.Generic

''' <summary>
''' Converts one worksheet dictionary. "PNFDrawings" is rebuilt through PNFDrawing, "tagStrArray" is
''' flattened into a list, and all other keys are copied.
''' </summary>
Public Class PNFWorkSheets
    Dim tagStrArray As New ArrayList
    ''' <summary>
    ''' Replaces PNFDrawings with a fresh conversion of value and binds KEY to its drawingDic.
    ''' </summary>
    Default Public WriteOnly Property SET_DRAWINGS(ByVal KEY As String) As Object
        Set(ByVal value As Object)
            PNFDrawings = New PNFDrawing(value)
            If (worksheetDic.ContainsValue(value) = False) Then
                If (worksheetDic.ContainsKey(KEY)) Then
                    worksheetDic.Remove(KEY)
                End If

                worksheetDic.Add(KEY, PNFDrawings.drawingDic)
            End If
        End Set
    End Property

    Public WriteOnly Property SET_TAG(ByVal KEY As String) As Object
        Set(ByVal value As Object)
            ' A Nothing value adds a single Nothing entry rather than leaving the list empty;
            ' otherwise each element is appended in order.
            If (value Is Nothing) Then
                tagStrArray.Add(Nothing)
            Else
                Dim tag As Object

                For Each tag In value
                    tagStrArray.Add(tag)
                Next
            End If

            ' Remove-then-add leaves one entry for KEY, bound to tagStrArray, which keeps tags
            ' from earlier assignments.
            If (worksheetDic.ContainsValue(KEY) = False) Then
                If (worksheetDic.ContainsKey(KEY)) Then
                    worksheetDic.Remove(KEY)
                End If

                worksheetDic.Add(KEY, tagStrArray)
            End If
        End Set
    End Property

    Private Sub SetWorkSheet(_property As Object)
        Dim keys As Object = _property.Keys
        Dim keyVal As Object

        For Each keyVal In keys
            ' Matching ignores case, but worksheetDic keeps the key's original casing.
            If keyVal.ToString() _
              .ToLower() _
              .Equals("PNFDrawings".ToLower()) Then
                Me(keyVal.ToString()) = _property(keyVal)
            ElseIf keyVal.ToString() _
              .ToLower() _
              .Equals("tagStrArray".ToLower()) Then
                SET_TAG(keyVal.ToString()) = _property(keyVal)
            Else
                ' A duplicate key makes Add throw.
                worksheetDic.Add(keyVal, _property(keyVal))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Holds only the most recent drawing conversion.
    ''' </summary>
    Dim PNFDrawings As PNFDrawing
    Public worksheetDic As New Dictionary(Of String, Object)

    Public Sub New()
    End Sub

    Public Sub New(value As Object)
        SetWorkSheet(value)
    End Sub
End Class
