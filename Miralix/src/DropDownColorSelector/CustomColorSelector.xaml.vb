' Lets the user choose a brush color from preset menu items or from a Windows Forms color dialog,
' and exposes it as a WPF brush or a System.Drawing color. Menu clicks and SetBrush only store the
' brush, while a confirmed dialog choice stores it and raises SelectedColorChanged. An alpha
' slider keeps the shared Htransparency value in step with its position.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace DropDownColorSelector
Partial Public Class CustomColorSelector
    Inherits System.Windows.Controls.UserControl

    Public m_colorDlg As System.Windows.Forms.ColorDialog
    Public m_selectedBrush As Brush = New SolidColorBrush(Colors.Black)
    Public m_bMore As Boolean = False
    Public Event SelectedColorChanged As Action(Of Brush)

    Public Sub New()

        MyBase.New()

        Me.InitializeComponent()

    End Sub


    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MenuItem25.Click, MenuItem24.Click, MenuItem23.Click, MenuItem22.Click, MenuItem21.Click, MenuItem28.Click, MenuItem27.Click, MenuItem26.Click, MenuItem18.Click, MenuItem16.Click, MenuItem17.Click, MenuItem15.Click, MenuItem14.Click, MenuItem13.Click, MenuItem12.Click, MenuItem11.Click, MenuItem37.Click, MenuItem36.Click, MenuItem35.Click, MenuItem34.Click, MenuItem33.Click, MenuItem32.Click, MenuItem31.Click, MenuItem38.Click
        ' The chosen brush is the clicked item's own Background, and no SelectedColorChanged event
        ' is raised on this path.
        m_selectedBrush = (CType(sender, System.Windows.Controls.MenuItem)).Background
    End Sub

    
    Private Sub BtnColor_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles BtnColor.Click
        m_colorDlg = New System.Windows.Forms.ColorDialog
        ' Seeds the dialog with the current brush, so cancelling leaves the selection unchanged.
        m_colorDlg.Color = GetColor(m_selectedBrush)
        If Forms.DialogResult.OK = m_colorDlg.ShowDialog Then
            m_selectedBrush = GetBrush(m_colorDlg.Color)
            RaiseEvent SelectedColorChanged(m_selectedBrush)
        End If
    End Sub

    Public Function GetColor() As System.Drawing.Color
        Return GetColor(m_selectedBrush)
    End Function

    Public Function GetColor(ByVal _brush As SolidColorBrush) As System.Drawing.Color
        Dim _color As Color = _brush.Color
        ' Copies all four channels unchanged, so a WPF color of A=128, R=255, G=0, B=0 becomes the
        ' same ARGB drawing color.
        Return System.Drawing.Color.FromArgb(_color.A, _brush.Color.R, _brush.Color.G, _brush.Color.B)
    End Function

    Public Function GetBrush(ByVal _color As System.Drawing.Color) As SolidColorBrush
        Return New SolidColorBrush(Color.FromArgb(_color.A, _color.R, _color.G, _color.B))
    End Function

    ''' <summary>
    ''' Raises no SelectedColorChanged event.
    ''' </summary>
    Public Sub SetBrush(ByVal _color As System.Drawing.Color)
        m_selectedBrush = GetBrush(_color)
    End Sub

    Private Sub CustomColorSelector_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        LoadToolTip()
        ' Moving the slider to the stored value fires AlphaSlider_ValueChanged when the value
        ' differs, which writes the value back to Htransparency.
        AlphaSlider.Value = Htransparency
    End Sub

    Public Sub LoadToolTip()
        BtnColor.FontFamily = New FontFamily(BizCom.CBizCom.GetLocaleFont(1))
        BtnColor.Content = BizCom.CBizCom.PSMGetString(1131)
    End Sub

    Public Sub SliderVisible(ByVal bHPenMode As Boolean)
        If bHPenMode = True Then
            AlphaSlider.Visibility = Windows.Visibility.Visible
        Else
            AlphaSlider.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub AlphaSlider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles AlphaSlider.ValueChanged
        ' Htransparency takes the slider value after BizCom's truncation, not the raw double.
        Htransparency = BizCom.CBizCom.Truncate(AlphaSlider.Value)
    End Sub

End Class
End Namespace
