' Holds one page's drawing state: ink saved as bytes, the local figure list FigBuf, figures
' received from other users keyed by user id in FigRecv, and a background image kept as a PNG file
' on disk that m_ImgPath and m_ImgTag refer to. The constructors and CopyTo copy each figure
' through CFigure.CopyTo, so the new instance holds its own figure objects. Incoming points are
' appended either to the last local figure or to a received figure matched by its sequence number.
' MergeFigBufs folds every received figure into FigBuf in sorted order. Dispose releases the
' figures, and Dispose(True) also deletes the background file through SetBKImg(Nothing).
Imports Microsoft.Ink

Partial Public Class CDrawings : Implements IDisposable
    ''' <summary>
    ''' Ink saved by the constructors as Base64 with maximum compression; stays Nothing when no Ink
    ''' object was passed in.
    ''' </summary>
    Public InkBuf As Byte()
    ''' <summary>
    ''' Figures owned locally; AddStroke and AddLastStroke always work on its last element.
    ''' </summary>
    Public FigBuf As ArrayList = New ArrayList
    ''' <summary>
    ''' Figures received from other users, keyed by user id, with one list per user.
    ''' </summary>
    Public FigRecv As Generic.Dictionary(Of String, ArrayList) = New Generic.Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Full path of the background PNG; SetBKImg sets it when it saves an image, and an empty or
    ''' Nothing value means there is no background file.
    ''' </summary>
    Public m_ImgPath As String
    Public m_ImgFail As Boolean = False
    ''' <summary>
    ''' Tag taken from the background image; IsDefaultBackGround matches it against a pattern.
    ''' </summary>
    Public m_ImgTag As String = String.Empty
    Public m_Layout As Single
    Public Parent As CWorkSheet

    ''' <summary>
    ''' Leaves InkBuf and the image path unset and both figure stores empty; callers fill them
    ''' through Add, CopyTo or the fields.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Keeps the given image path as it is without copying the file. Each figure in fList is
    ''' copied, so later changes to the caller's figures do not reach this instance. A Nothing ink
    ''' or list is skipped.
    ''' </summary>
    Public Sub New(ByVal inkdata As Ink, ByVal fList As ArrayList, ByVal sImgPath As String, ByVal sImgTag As String, ByVal layout As Single, ByVal bImgFail As Boolean)
        If inkdata IsNot Nothing Then
            InkBuf = inkdata.Save(PersistenceFormat.Base64, CompressionMode.Maximum)
        End If
        If fList IsNot Nothing Then
            For Each fig As CFigure In fList
                Dim cpFig As New CFigure
                fig.CopyTo(cpFig)
                Me.FigBuf.Add(cpFig)
            Next
        End If
        m_ImgFail = bImgFail
        m_ImgPath = sImgPath
        m_ImgTag = sImgTag
        m_Layout = layout
    End Sub
    ''' <summary>
    ''' Writes the image to a new PNG file through SetBKImg, which also takes m_ImgTag from the
    ''' image's Tag; a Nothing image leaves both the path and the tag unset.
    ''' </summary>
    Public Sub New(ByVal inkdata As Ink, ByVal fList As ArrayList, ByVal sImg As Image, ByVal layout As Single, ByVal bImgFail As Boolean)
        If inkdata IsNot Nothing Then
            InkBuf = inkdata.Save(PersistenceFormat.Base64, CompressionMode.Maximum)
        End If
        If fList IsNot Nothing Then
            For Each fig As CFigure In fList
                Dim cpFig As New CFigure
                fig.CopyTo(cpFig)
                Me.FigBuf.Add(cpFig)
            Next
        End If
        If sImg IsNot Nothing Then SetBKImg(sImg)
        m_ImgFail = bImgFail
        m_Layout = layout
    End Sub

    ''' <summary>
    ''' Copies the received figures as well. fList must not be Nothing here, because its Count is
    ''' read without a check.
    ''' </summary>
    Public Sub New(ByVal inkdata As Ink, ByVal fList As ArrayList, ByVal fList_L As Generic.Dictionary(Of String, ArrayList), ByVal sImgPath As String, ByVal sImgTag As String, ByVal layout As Single, ByVal bImgFail As Boolean)
        If inkdata IsNot Nothing Then
            InkBuf = inkdata.Save(PersistenceFormat.Base64, CompressionMode.Maximum)
        End If
        If fList.Count > 0 Then
            For Each _fig As CFigure In fList
                Dim _cpFig As New CFigure
                _fig.CopyTo(_cpFig)
                FigBuf.Add(_cpFig)
            Next
        End If
        ' Each user's list is rebuilt as a new ArrayList. FigRecv starts empty and dictionary keys
        ' are unique, so Add cannot meet a duplicate key.
        If fList_L IsNot Nothing = True Then
            For Each _usrId In fList_L.Keys
                Dim _figArr As ArrayList = fList_L(_usrId)
                Dim _newFigArr As New ArrayList
                For Each _fig As CFigure In _figArr
                    Dim _cpFig As New CFigure
                    _fig.CopyTo(_cpFig)
                    _newFigArr.Add(_cpFig)
                Next
                FigRecv.Add(_usrId, _newFigArr)
            Next
        End If
        m_ImgPath = sImgPath
        m_ImgTag = sImgTag
        m_Layout = layout
        m_ImgFail = bImgFail
    End Sub
    ''' <summary>
    ''' Same as the path-based overload above, except that the background comes from an Image saved
    ''' through SetBKImg.
    ''' </summary>
    Public Sub New(ByVal inkdata As Ink, ByVal fList As ArrayList, ByVal fList_L As Generic.Dictionary(Of String, ArrayList), ByVal sImg As Image, ByVal layout As Single, ByVal bImgFail As Boolean)
        If inkdata IsNot Nothing Then
            InkBuf = inkdata.Save(PersistenceFormat.Base64, CompressionMode.Maximum)
        End If
        If fList.Count > 0 Then
            For Each _fig As CFigure In fList
                Dim _cpFig As New CFigure
                _fig.CopyTo(_cpFig)
                FigBuf.Add(_cpFig)
            Next
        End If
        If fList_L IsNot Nothing = True Then
            For Each _usrId In fList_L.Keys
                Dim _figArr As ArrayList = fList_L(_usrId)
                Dim _newFigArr As New ArrayList
                For Each _fig As CFigure In _figArr
                    Dim _cpFig As New CFigure
                    _fig.CopyTo(_cpFig)
                    _newFigArr.Add(_cpFig)
                Next
                FigRecv.Add(_usrId, _newFigArr)
            Next
        End If
        If sImg IsNot Nothing = True Then SetBKImg(sImg)
        m_ImgFail = bImgFail
        m_Layout = layout
    End Sub

    ''' <summary>
    ''' Does nothing when FigBuf is empty. Otherwise it adds the closing stroke item with the given
    ''' pressure to the last local figure and rebuilds that figure.
    ''' </summary>
    Public Sub AddLastStroke(ByVal press As Integer)
        If FigBuf.Count > 0 Then
            Dim lastFig As CFigure = FigBuf(FigBuf.Count - 1)
            lastFig.AddLastStrokeItem(press)
            lastFig.MakeFigure()
        End If
    End Sub
    ''' <summary>
    ''' An empty usrId targets the last local figure, which is rebuilt only when bMake is true.
    ''' Otherwise the point goes to the first figure in that user's list whose sequence matches
    ''' objId, and that figure is not rebuilt. An unknown user or sequence is ignored, and any
    ''' exception is logged and swallowed.
    ''' </summary>
    Public Sub AddStroke(ByVal pt As System.Drawing.PointF, ByVal press As Integer, ByVal bMake As Boolean, ByVal usrId As String, ByVal objId As Integer)
        Try
            If String.IsNullOrEmpty(usrId) = True Then
                If FigBuf.Count > 0 Then
                    Dim lastFig As CFigure = FigBuf(FigBuf.Count - 1)
                    lastFig.AddStrokeItem(pt, press)
                    If bMake = True Then lastFig.MakeFigure()
                End If
            Else
                If FigRecv.ContainsKey(usrId) = True Then
                    For Each _fig As CFigure In FigRecv(usrId)
                        If CUInt(_fig.m_ObjSeq) = objId Then
                            _fig.m_Stroke.AddItem(pt, press)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ConsoleWriteLine("AddStorke error - " + ex.Message)
        End Try
    End Sub
    Public Function IsDefaultBackGround() As Boolean
        ' The pattern is not anchored and its dot matches any character, so "no_07.png" matches,
        ' as does any tag containing "no_" followed by two digits, one character and "png".
        If m_ImgTag IsNot Nothing AndAlso Text.RegularExpressions.Regex.IsMatch(m_ImgTag, "no_[0-9][0-9].png") = True Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns a rough size, not an exact count. It gives 0 when there is nothing, the stroke item
    ''' count when the only figure is a local pen or eraser figure, 3 for any other single local
    ''' figure, and 10 otherwise. Received figures count only while m_bStreamConnect is true. For
    ''' example, one local pen figure with 5 stroke items gives 5, and two local figures give 10.
    ''' </summary>
    Public Function GetFigureCount() As Integer
        Dim bDefaultBackGround As Boolean = False
        Dim selfCount As Integer = Me.FigBuf.Count
        Dim streamCount As Integer = 0
        If m_bStreamConnect = True Then
            For Each _usrId As String In Me.FigRecv.Keys
                streamCount += FigRecv(_usrId).Count
            Next
        End If
        Dim figCount As Integer = selfCount + streamCount
        Select Case figCount
            Case 0
                Return 0
            Case 1
                If selfCount > 0 Then
                    If selfCount = 1 Then
                        Dim cee As CFigure = FigBuf(0)
                        Select Case cee.m_nMode
                            Case CFigure.FigureMode.PEN_MODE, CFigure.FigureMode.ERASER_MODE 'OK
                                If cee.m_Stroke IsNot Nothing Then
                                    Return cee.m_Stroke.Count
                                Else
                                    Return 3
                                End If
                            Case Else
                                Return 3
                        End Select
                    Else
                        Return 3
                    End If
                Else
                    ' The single figure is a received one.
                    Return 10
                End If
            Case Else
                Return 10
        End Select
    End Function
    ''' <summary>
    ''' Rebuilds every local figure; received figures are left as they are.
    ''' </summary>
    Public Sub AllMakeFigure()
        For Each _fig As CFigure In FigBuf
            _fig.MakeFigure()
        Next
    End Sub
    ''' <summary>
    ''' A Nothing image clears the background, while any other image replaces it with a freshly
    ''' named file.
    ''' </summary>
    Public Sub SetBKImg(ByVal sImg As Image)
        If sImg IsNot Nothing Then
            ' The file goes to Documents\_PNF_WORKTEMP\Pages\<guid>.png, its full path in this
            ' system's separators, as GDI+ takes the name as given. If saving fails, a message is
            ' shown and path and tag keep their old values.
            Dim outPath As String = String.Format("{0}\_PNF_WORKTEMP\Pages", Environment.GetFolderPath(Environment.SpecialFolder.Personal))
            Try
                If Not IO.Directory.Exists(outPath) Then
                    IO.Directory.CreateDirectory(outPath)
                End If
                Dim destFile As String = IO.Path.GetFullPath(String.Format("{0}\{1}.png", outPath, System.Guid.NewGuid.ToString))
                sImg.Save(destFile, Drawing.Imaging.ImageFormat.Png)
                Me.m_ImgPath = destFile
                ' The Tag is stored as it is, and a Nothing Tag becomes an empty string.
                Me.m_ImgTag = If(sImg.Tag Is Nothing = True, "", sImg.Tag)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.SystemModal)
            End Try
        Else
            If String.IsNullOrEmpty(m_ImgPath) = False Then
                Try
                    If IO.File.Exists(m_ImgPath) Then
                        IO.File.Delete(m_ImgPath)
                    End If
                Catch ex As Exception
                    ' When the file cannot be deleted, its path is recorded in delUsedImgFileList
                    ' once, and the path and tag are still cleared below.
                    If Not delUsedImgFileList.Contains(m_ImgPath) = True Then
                        delUsedImgFileList.Add(m_ImgPath)
                    End If
                    ConsoleWriteLine("del file err - " & ex.Message)
                End Try
            End If
            Me.m_ImgPath = String.Empty
            Me.m_ImgTag = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Loads the background from m_ImgPath and returns Nothing when there is no path or loading
    ''' fails. The caller owns the returned image, and GDI+ keeps the file open until that image is
    ''' disposed, so deleting the file in the meantime can fail.
    ''' </summary>
    Public Function GetBKImage() As System.Drawing.Image
        If String.IsNullOrEmpty(m_ImgPath) = True Then
            If String.IsNullOrEmpty(m_ImgTag) = True Then
                ' With neither a path nor a tag, this only logs and then falls through to return
                ' Nothing.
                ConsoleWriteLine("m_ImgPath m_ImagTag IS Nothing")
            Else
                Return Nothing
            End If
        Else
            Try
                Return System.Drawing.Image.FromFile(m_ImgPath)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The ink bytes are cloned into a new array. Local figures are appended to the target's
    ''' FigBuf, whose existing entries are kept, while the target's FigRecv is cleared and refilled.
    ''' The background is saved again as a new file, so the target owns a separate copy.
    ''' </summary>
    Public Sub CopyTo(ByRef targetDrawings As CDrawings)
        If InkBuf IsNot Nothing Then
            targetDrawings.InkBuf = InkBuf.Clone
        End If
        If FigBuf IsNot Nothing Then
            ' The ArrayList argument selects the ArrayList overload, which copies this instance's
            ' FigBuf.
            CopyTo(targetDrawings.FigBuf)
        End If
        If FigRecv IsNot Nothing Then
            CopyTo(targetDrawings.FigRecv)
        End If
        If String.IsNullOrEmpty(m_ImgPath) = False Then
            ' An image loaded from a file has a Nothing Tag, so SetBKImg sets the target's tag to
            ' empty; the line after the Using block then restores the source tag. Using releases
            ' the source file once the copy is saved.
            Using bkImg As System.Drawing.Image = System.Drawing.Image.FromFile(m_ImgPath)
                targetDrawings.SetBKImg(bkImg)
            End Using
            targetDrawings.m_ImgTag = m_ImgTag
        End If

        targetDrawings.m_ImgFail = m_ImgFail
        targetDrawings.m_Layout = m_Layout
    End Sub
    ''' <summary>
    ''' Appends a copy of every local figure to the given list without clearing it first.
    ''' </summary>
    Public Sub CopyTo(ByRef targetFigList As ArrayList)
        For Each _fig As CFigure In Me.FigBuf
            Dim newFig As New CFigure
            _fig.CopyTo(newFig)
            targetFigList.Add(newFig)
        Next
    End Sub
    ''' <summary>
    ''' Clears the target and then rebuilds one list of copies per user id.
    ''' </summary>
    Public Sub CopyTo(ByRef targetFigDic As Generic.Dictionary(Of String, ArrayList))
        targetFigDic.Clear()
        For Each _usrId As String In FigRecv.Keys
            For Each _fig As CFigure In FigRecv(_usrId)
                Dim newFig As New CFigure
                _fig.CopyTo(newFig, True)
                If targetFigDic.ContainsKey(_usrId) = True Then
                    If targetFigDic(_usrId).Contains(newFig) = False Then
                        targetFigDic(_usrId).Add(newFig)
                    End If
                Else
                    Dim newFiglIst As New ArrayList
                    newFiglIst.Add(newFig)
                    targetFigDic.Add(_usrId, newFiglIst)
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Received figures come first, in key order, and local figures after them. Each figure's m_idx
    ''' is set to its position before PairComparer sorts them; for example, two figures from one
    ''' user followed by one local figure get indexes 0, 1 and 2. Background figures whose image
    ''' failed are dropped. Afterwards FigRecv is empty and FigBuf holds copies of the sorted
    ''' figures.
    ''' </summary>
    Public Sub MergeFigBufs()
        Dim retFigList As New ArrayList
        Dim pos As Integer = 0
        For Each _usrId In FigRecv.Keys
            For Each _fig As CFigure In FigRecv(_usrId)
                If _fig.m_nMode = CFigure.FigureMode.BACK_GROUND_MODE And _fig.m_ImgFail = True Then Continue For
                _fig.m_idx = pos
                retFigList.Add(_fig)
                pos += 1
            Next
        Next
        For Each _fig As CFigure In FigBuf
            If _fig.m_nMode = CFigure.FigureMode.BACK_GROUND_MODE And _fig.m_ImgFail = True Then Continue For
            _fig.m_idx = pos
            retFigList.Add(_fig)
            pos += 1
        Next
        retFigList.Sort(New PairComparer())
        FigBuf.Clear()
        FigRecv.Clear()
        For Each _fig As CFigure In retFigList
            Dim _newFig As New CFigure
            _fig.CopyTo(_newFig, False)
            Me.FigBuf.Add(_newFig)
            ' The original is disposed only after its copy exists, so only the copies remain
            ' afterwards.
            _fig.Dispose()
        Next
        retFigList.Clear()
        retFigList = Nothing

    End Sub
    ''' <summary>
    ''' When bRecv is true, key must exist in FigRecv, because the dictionary indexer throws on an
    ''' unknown key. The result comes back through targetFig: the first figure with that sequence,
    ''' or Nothing.
    ''' </summary>
    Public Sub FindFigure(ByRef targetFig As CFigure, ByVal objSeq As UInteger, ByVal bRecv As Boolean, Optional ByVal key As String = "")
        If bRecv = True Then
            FindFigure(targetFig, FigRecv(key), objSeq)
        Else
            FindFigure(targetFig, FigBuf, objSeq)
        End If
    End Sub
    Private Sub FindFigure(ByRef targetFig As CFigure, ByVal figArray As ArrayList, ByVal objSeq As UInteger)
        For Each _fig As CFigure In figArray
            If _fig.m_ObjSeq = objSeq Then
                targetFig = _fig
                targetFig.m_ObjSeq = _fig.m_ObjSeq
                Return
            End If
        Next
        targetFig = Nothing
    End Sub

    ''' <summary>
    ''' Stores the given object itself rather than a copy. A figure already present in its list is
    ''' skipped, and a new user id gets a new list.
    ''' </summary>
    Public Sub Add(ByVal _fig As CFigure, ByVal usrId As String, ByVal bOwner As Boolean)
        If bOwner = True Then
            If Not FigBuf.Contains(_fig) = True Then
                FigBuf.Add(_fig)
            End If
        Else
            If Me.FigRecv.ContainsKey(usrId) Then
                If Not Me.FigRecv(usrId).Contains(_fig) = True Then
                    Me.FigRecv(usrId).Add(_fig)
                End If
            Else
                Dim _newfigArr As New ArrayList
                _newfigArr.Add(_fig)
                Me.FigRecv.Add(usrId, _newfigArr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes True as the fourth argument to the four-parameter overload.
    ''' </summary>
    Public Function MakeScreenShot(ByVal cWidth As Integer, ByVal cHeight As Integer, ByVal gr As System.Drawing.Graphics) As System.Drawing.Bitmap
        Return MakeScreenShot(cWidth, cHeight, gr, True)
    End Function

    ''' <summary>
    ''' Flattens copies of every figure into one list in the dictionary's key order, optionally
    ''' reversing the whole list. ToArray takes a snapshot of each user's list before it is read.
    ''' </summary>
    Public Function GetFigureFromDictionary(ByVal _figDic As Generic.Dictionary(Of String, ArrayList), ByVal bReverse As Boolean) As ArrayList
        Dim figList As New ArrayList
        For Each _key In _figDic.Keys
            For Each _fig As CFigure In _figDic(_key).ToArray
                Dim _newFig As New CFigure
                _fig.CopyTo(_newFig)
                figList.Add(_newFig)
            Next
        Next
        If bReverse = True Then
            figList.Reverse()
        End If
        Return figList
    End Function

    ''' <summary>
    ''' Returns the union of the selection rectangles computed at size curRect. Each figure's
    ''' m_WorkAreaCur is swapped to curRect and restored afterwards. The first rectangle replaces
    ''' Empty instead of being joined with it, since a union with Empty would stretch the bounds to
    ''' the origin. The result is Empty when there are no figures.
    ''' </summary>
    Public Function GetBounds(ByVal curRect As System.Drawing.Size, Optional ByVal bStreamAll As Boolean = False) As System.Drawing.RectangleF
        Dim currentRectangle As RectangleF = Rectangle.Empty
        For Each _fig As CFigure In Me.FigBuf
            Dim curWorkAreaCur As Size = _fig.m_WorkAreaCur
            _fig.m_WorkAreaCur = curRect
            If currentRectangle = RectangleF.Empty Then
                currentRectangle = _fig.GetSelectRectWithRate()
            Else
                currentRectangle = RectangleF.Union(currentRectangle, _fig.GetSelectRectWithRate())
            End If
            _fig.m_WorkAreaCur = curWorkAreaCur
        Next
        If bStreamAll = True Then
            For Each _userId As String In FigRecv.Keys
                For Each _fig As CFigure In FigRecv(_userId)
                    Dim curWorkAreaCur As Size = _fig.m_WorkAreaCur
                    _fig.m_WorkAreaCur = curRect
                    If currentRectangle = RectangleF.Empty Then
                        currentRectangle = _fig.GetSelectRectWithRate()
                    Else
                        currentRectangle = RectangleF.Union(currentRectangle, _fig.GetSelectRectWithRate())
                    End If
                    _fig.m_WorkAreaCur = curWorkAreaCur
                Next
            Next
        End If
        Return currentRectangle
    End Function

    ''' <summary>
    ''' Disposes the figures and, when bDeleteBK is true, also deletes the background file and
    ''' clears the path and tag.
    ''' </summary>
    Public Sub Dispose(ByVal bDeleteBK As Boolean)
        Dispose()
        If bDeleteBK = True Then SetBKImg(Nothing)
    End Sub
    ''' <summary>
    ''' Drops the ink bytes and disposes every local and received figure. The lists keep their
    ''' disposed entries, and the background file stays on disk.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        InkBuf = Nothing
        If FigBuf IsNot Nothing Then
            For Each _fig As CFigure In FigBuf
                _fig.Dispose()
            Next
        End If

        If FigRecv IsNot Nothing Then
            For Each _userId As String In Me.FigRecv.Keys
                For Each _fig As CFigure In Me.FigRecv(_userId)
                    _fig.Dispose()
                Next
            Next
        End If

    End Sub
End Class
