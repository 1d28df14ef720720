' Warning dialog that reports which of its three numbered buttons was pressed through the public
' field m_ReturnIndex rather than through DialogResult, so the caller reads that field after the
' form closes.
Imports System.Windows.Forms

Public Class DropBoxwarning
    ''' <summary>
    ''' Keeps its default of 0 unless a click handler sets it, so 0 means the form closed with no
    ''' choice recorded.
    ''' </summary>
    Public m_ReturnIndex As Integer

    Private Sub OK_Button_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs)

        Me.DialogResult = _
            System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click _
        (ByVal sender As System.Object, _
        ByVal e As System.EventArgs)

        m_ReturnIndex = 4
        Me.DialogResult = _
            System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closing without setting DialogResult leaves a modal caller with Cancel, so only
        ' m_ReturnIndex tells these three buttons apart.
        m_ReturnIndex = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        m_ReturnIndex = 2
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        m_ReturnIndex = 3
        Me.Close()
    End Sub

    Private Sub DropBoxwarning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Label1.Focus()
    End Sub

End Class
