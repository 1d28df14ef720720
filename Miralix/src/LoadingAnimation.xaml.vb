' User control that loads its XAML-defined layout on construction and handles its own Initialized
' event with an empty handler.
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Controls.Canvas

Partial Public Class LoadingAnimation
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub LoadingAnimation_Initialized(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Initialized

    End Sub
End Class
