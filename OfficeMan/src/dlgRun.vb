''' <summary>
''' Window of a running Office import. The canvas keeps a field of this type (frmGround.m_frmOffice)
''' and shows nothing in it.
''' </summary>
Public Class dlgRun
    Inherits System.Windows.Forms.Form
End Class
