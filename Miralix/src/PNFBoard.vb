Imports System.Collections.Generic
Imports System.Net.Json
Imports BizCom.CBizCom
Imports ComponentAce.Compression.ZipForge

''' <summary>
''' Rebuilds a parsed board into boardDic, converting each worksheet through PNFWorkSheets into one
''' shared list.
''' </summary>
Public Class PNFBoard
    Private workSheets As New ArrayList
    Private figArray As New ArrayList

    ''' <summary>
    ''' Each assignment converts one worksheet and appends it to workSheets. KEY is then rebound to
    ''' that same list, so repeated assignments accumulate rather than replace.
    ''' </summary>
    Default Public WriteOnly Property SET_WORKSHEET(ByVal KEY As String) As Object
        Set(ByVal value As Object)
            Dim pnfWorkSheets As New PNFWorkSheets(value)

            workSheets.Add(pnfWorkSheets.worksheetDic)
            If boardDic.ContainsValue(value) = False Then
                If boardDic.ContainsKey(KEY) = True Then
                    boardDic.Remove(KEY)
                End If

                boardDic.Add(KEY, workSheets)
            End If
        End Set
    End Property

    Private boardDic As New Dictionary(Of String, Object)

    ''' <summary>
    ''' This overload converts nothing and returns whatever boardDic already holds.
    ''' </summary>
    Public Function Parse(ByVal _property As CRedo) As Dictionary(Of String, Object)
        Return boardDic
    End Function

    ''' <summary>
    ''' The "worksheets" key is matched ignoring case, and the other keys are copied as they are. A
    ''' second call on the same instance throws from Add for any non-worksheet key already present.
    ''' </summary>
    Public Function Parse(ByVal _property As IDictionary) As Dictionary(Of String, Object)
        Dim keys As Object = _property.Keys
        Dim keyVal As Object
        Dim _buf As Object

        For Each keyVal In keys
            If keyVal.ToString() _
              .ToLower() _
              .Equals("worksheets".ToLower()) Then
                For Each _buf In _property(keyVal)
                    Me(keyVal.ToString()) = _buf
                Next
            Else
                boardDic.Add(keyVal, _property(keyVal))
            End If
        Next

        Return boardDic
    End Function

    ''' <summary>
    ''' Appends one figure, converted through PNFFigBufParse, to figArray.
    ''' </summary>
    Public WriteOnly Property SET_FIGURE() As Object
        Set(ByVal value As Object)
            Dim figBuf As New PNFFigBufParse(value)

            figArray.Add(figBuf.fig)
        End Set
    End Property

    Dim newFigDic As New Dictionary(Of String, Object)
End Class
