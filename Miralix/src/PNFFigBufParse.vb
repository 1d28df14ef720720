Imports System.Net.Json
Imports System.Collections.Generic
''' <summary>
''' Turns a JSON figure into plain dictionaries: array members become lists of point dictionaries,
''' and other members keep their raw values.
''' </summary>
Public Class PNFFigBufParse
    Dim figArray As New ArrayList
    Public fig As New Dictionary(Of String, Object)
    Sub New(value As Object)
        SetPNFFigure(value)
    End Sub

    Private Sub SetPNFFigure(ByRef _property As Object)
        Dim _value As JsonObject

        ' Each member must cast to JsonObject; the runtime type name picks out the arrays.
        For Each _value In _property.GetValue()
            If _value.GetType().Name.Equals("JsonArrayCollection") Then
                ' A fresh list for each array member means SET_STROKE fills only the list of the
                ' array being read.
                figArray = New ArrayList
                For Each figures In _value.GetValue()
                    SET_STROKE = figures
                Next

                fig.Add(_value.Name, figArray)
            Else
                fig.Add(_value.Name, _value.GetValue())
            End If
        Next


    End Sub

    ''' <summary>
    ''' Appends one converted point to whichever list figArray currently refers to.
    ''' </summary>
    WriteOnly Property SET_STROKE As Object
        Set(value As Object)
            Dim pnfPoint = New PNFPointParse(value)
            figArray.Add(pnfPoint.pointDic)
        End Set
    End Property
End Class
