''' <summary>
''' The recorded stream objects of one user (Module_Network.m_rcdMID, keyed by user id), in page
''' order, and the position after the last eraser record that was played.
''' </summary>
Public Class StreamMediaItem
    Public sAllMedia As New List(Of FigureMDI)
    Public sEndIndex As Integer
End Class
