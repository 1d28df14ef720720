' User control that only loads its XAML-defined layout when constructed.
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Block
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
