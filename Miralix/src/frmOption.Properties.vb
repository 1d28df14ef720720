' Exposes the form's language-change flag read-only and provides a default, write-only indexed
' property that turns a selected-item count into label text, choosing one of two resource strings
' by count, and shows it on the label picked by the sync-type index.
Partial Public Class frmOption
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property IsChangeLanguage() As Boolean
        Get
            Return bChangeLanguage
        End Get
    End Property

    Default Public WriteOnly Property ChangeSelectCnt(ByVal syncType As Integer) As Integer
        Set(value As Integer)
            Dim strText As String = String.Empty
            ' Zero, one and negative counts use resource 1212; a value of 3 gives "3 " followed by
            ' resource 1211.
            If value <= 1 Then
                strText = String.Format("{0} {1}", value.ToString(), BizCom.CBizCom.PSMGetString(1212))
            Else
                strText = String.Format("{0} {1}", value.ToString(), BizCom.CBizCom.PSMGetString(1211))
            End If

            ' Only sync types 1, 2 and 3 update a label; any other index builds the text and
            ' discards it.
            Select Case syncType
                Case 2
                    Me.lbSelectEvernoteCnt.Text = strText
                Case 1
                    Me.lbSelectDropboxCnt.Text = strText
                Case 3
                    Me.LblOnenoteSrcSelected.Text = strText
            End Select
        End Set
    End Property
End Class
