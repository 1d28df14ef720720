''' <summary>
''' One page of a book. RedoBuf is its undo history: each CDrawings is one step, and Offset is the
''' step shown now. Add appends a step and makes it current.
''' </summary>
<Serializable()>
Public Class CWorkSheet
    Implements IDisposable

    Public workSheetId As Long
    Public title As String = String.Empty
    Public revision As String = "0"
    Public szLastUpdateDate As String
    Public calibrationRect As Rectangle
    Public calibrationSize As Integer
    Public smartMakerPosition As Integer
    Public modelCode As Integer
    Public sound As Boolean
    Public Modified As Boolean
    Public PasteCnt As Integer
    Public PasteInkCnt As Integer
    Public nPageIndex As Integer
    Public RedoBuf As ArrayList = New ArrayList
    Public Offset As Integer = -1
    Public Parent As CRedo

    Public Sub New()
        workSheetId = RandomID()
        szLastUpdateDate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
    End Sub

    Public Function Cnt() As Integer
        Return RedoBuf.Count
    End Function

    Public Sub Add(ByVal drawing As CDrawings)
        RedoBuf.Add(drawing)
        drawing.Parent = Me
        Offset = RedoBuf.Count - 1
    End Sub

    ''' <summary>
    ''' The step at Offset, or Nothing when the page has no step yet.
    ''' </summary>
    Public Function GetCurrentDrawings() As CDrawings
        If Offset < 0 Or Offset >= RedoBuf.Count Then Return Nothing
        Return RedoBuf(Offset)
    End Function

    Public Function GetFigureCount() As Integer
        Dim drawing As CDrawings = GetCurrentDrawings()
        Return If(drawing Is Nothing, 0, drawing.GetFigureCount())
    End Function

    ''' <summary>
    ''' Appends copies of the current step's own figures to figList.
    ''' </summary>
    Public Sub GetAllFigure(ByRef figList As ArrayList)
        Dim drawing As CDrawings = GetCurrentDrawings()
        If drawing IsNot Nothing Then drawing.CopyTo(figList)
    End Sub

    ''' <summary>
    ''' Copies the page with its current step only (the history is not carried over); the target
    ''' keeps its own id.
    ''' </summary>
    Public Sub CopyTo(ByRef target As CWorkSheet)
        target.title = title
        target.revision = revision
        target.szLastUpdateDate = szLastUpdateDate
        target.calibrationRect = calibrationRect
        target.calibrationSize = calibrationSize
        target.smartMakerPosition = smartMakerPosition
        target.modelCode = modelCode
        target.sound = sound
        target.Modified = Modified
        target.nPageIndex = nPageIndex
        Dim drawing As CDrawings = GetCurrentDrawings()
        If drawing IsNot Nothing Then
            Dim newDrawing As New CDrawings
            drawing.CopyTo(newDrawing)
            target.Add(newDrawing)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the page's cached screen shot (DEFAULT_PATH\Cache\bookId_workSheetId.png), so the
    ''' next MakeScreenShot renders the page again.
    ''' </summary>
    Public Sub DeleteCache()
        If Parent Is Nothing Then Exit Sub
        Dim sCacheFilePath As String = String.Format(CBizCom.DEFAULT_PATH & "\Cache\{0}_{1}.png", Parent.bookId, workSheetId)
        Try
            If IO.File.Exists(sCacheFilePath) Then IO.File.Delete(sCacheFilePath)
        Catch ex As Exception
            ConsoleWriteLine("DeleteCache error : {0}", ex.Message)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each drawing As CDrawings In RedoBuf
            drawing.Dispose()
        Next
        RedoBuf.Clear()
        Offset = -1
    End Sub
End Class
