' Lets the user tick which .lol2 books belong to a sync selection: type 1 edits the shared
' SyncList, type 2 edits EverSyncList and type 3 edits a selection kept in SQLite through
' SqliteHelper. The constructor records the type and snapshots both global lists. Load fills
' FlowLayoutPanel1 with CheckPictureBox tiles, either from the files in DEFAULT_PATH checked
' against the matching list or from a database query. Save rebuilds and stores the selection from
' the ticked tiles, Cancel puts the snapshot back, and both set DialogResult.
Imports System.Windows.Forms
Imports System.Data
Imports System.Collections
Imports BizCom
Imports BizCom.CBizCom
Imports System.IO

Public Class frmSyncFileList
    ''' <summary>
    ''' True for type 2; it is passed to each tile and picks which list decides the ticks.
    ''' </summary>
    Private m_bEvernoteList As Boolean = False
    ''' <summary>
    ''' ArrayList.Clone gives shallow copies, which Cancel assigns back to the globals.
    ''' </summary>
    Private m_OriginalEvernoteList As New ArrayList
    Private m_OriginalDropboxList As New ArrayList
    Public m_nSyncType As Integer

    ''' <summary>
    ''' m_nSyncType stays 0 here, so Load adds no tiles and Save writes nothing but still returns
    ''' OK.
    ''' </summary>
    Public Sub New()
        ' 이 호출은 디자이너에 필요합니다.
        InitializeComponent()

        m_OriginalEvernoteList = EverSyncList.Clone
        m_OriginalDropboxList = SyncList.Clone
    End Sub

    ''' <summary>
    ''' Type 3 takes no snapshot, which is fine because Cancel restores nothing for it.
    ''' </summary>
    Public Sub New(ByVal syncType As Integer)
        ' 이 호출은 디자이너에 필요합니다.
        InitializeComponent()

        m_nSyncType = syncType

        Select Case m_nSyncType
            Case 1
                m_bEvernoteList = False
                m_OriginalEvernoteList = EverSyncList.Clone
                m_OriginalDropboxList = SyncList.Clone
            Case 2
                m_bEvernoteList = True
                m_OriginalEvernoteList = EverSyncList.Clone
                m_OriginalDropboxList = SyncList.Clone
            Case 3
                'Onenote
        End Select
    End Sub

    Private Sub frmSyncFileList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case m_nSyncType
            Case 1
                GetFileList()
            Case 2
                GetFileList()
            Case 3
                GetFileListFromDB()
        End Select
        LoadTooltip()
    End Sub

    Public Sub LoadTooltip()
        Text = PSMGetString(1213)
        btnSave.Text = PSMGetString(1140)
        btnCancel.Text = PSMGetString(1030)
    End Sub

    Public Sub GetFileList()
        Dim isChecked As Boolean
        Dim BookName As String
        Dim nCoverIdx As Integer
        Dim CheckPicBox As CheckPictureBox
        Dim dt As DataTable
        Dim BookFilePath, BookFileName As String

        ' Only top-level .lol2 files are listed; the database is queried with DEFAULT_PATH removed
        ' from the path by Replace.
        Dim strDir() As String = IO.Directory.GetFiles(DEFAULT_PATH, "*.lol2", IO.SearchOption.TopDirectoryOnly)
        For Each BookFilePath In strDir
            dt = SqliteHelper.SelectFileTableToFilePath(BookFilePath.Replace(DEFAULT_PATH, ""))

            BookName = String.Empty
            BookFileName = String.Empty

            ' The stored book name from the first row is used when there is one, otherwise the
            ' file name without its extension.
            If Not dt Is Nothing AndAlso dt.Rows.Count <> 0 Then
                BookName = dt.Rows(0).Item("BookName").ToString
            Else
                BookName = Path.GetFileNameWithoutExtension(BookFilePath)
            End If

            nCoverIdx = 1
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' The stored cover index is converted to a number and 1 is added, so "2" gives
                ' collection_3, while an empty value gives 1.
                nCoverIdx = If(String.IsNullOrEmpty(dt.Rows(0).Item("BookCoverIdx").ToString), "1", dt.Rows(0).Item("BookCoverIdx").ToString + 1)
            End If
            CheckPicBox = New CheckPictureBox(m_bEvernoteList, BookName, SetFolderImage(nCoverIdx), Path.GetFileName(BookFilePath), "")
            isChecked = False
            ' Matching is done on the file name with its extension; the Set...Checked functions
            ' adjust it to the list's form.
            If m_bEvernoteList Then
                isChecked = SetEvernoteChecked(Path.GetFileName(BookFilePath))
            Else
                isChecked = SetDropboxChecked(Path.GetFileName(BookFilePath))
            End If

            CheckPicBox.Checked = isChecked
            FlowLayoutPanel1.Controls.Add(CheckPicBox)
        Next
    End Sub

    Public Sub GetFileListFromDB()
        Dim CheckPicBox As CheckPictureBox
        Dim DtTable As DataTable = SqliteHelper.SelectOneNoteSrcCollectionCheck()
        If DtTable IsNot Nothing Then
            For Each dRow As DataRow In DtTable.Rows
                ' COVERIDX goes to SetFolderImage as it is, without the +1 that GetFileList adds;
                ' a tile is ticked only when SELECTED equals "OK".
                CheckPicBox = New CheckPictureBox(If(m_nSyncType = 0, False, True), dRow("BOOKNAME").ToString, SetFolderImage(dRow("COVERIDX").ToString), Path.GetFileName(dRow("FILEPATH").ToString), dRow("BOOKID").ToString)
                If dRow("SELECTED").Equals("OK") Then
                    CheckPicBox.Checked = True
                Else
                    CheckPicBox.Checked = False
                End If
                FlowLayoutPanel1.Controls.Add(CheckPicBox)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each For Each casts every panel control to CheckPictureBox, so the panel must hold only
    ''' these tiles. Types 1 and 2 clear and refill the global list in panel order and then store
    ''' it. Type 3 deletes the whole collection and inserts one row per ticked BookId.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim cpb As CheckPictureBox
        Dim dpb As CheckPictureBox
        Select Case m_nSyncType
            Case 1
                SyncList.Clear()

                For Each cpb In FlowLayoutPanel1.Controls
                    If cpb.Checked Then
                        SyncList.Add(cpb.m_sBookFilePath)
                    End If
                Next
                SqliteHelper.InsertSyncListDataTable(SyncList)
            Case 2
                EverSyncList.Clear()

                For Each dpb In FlowLayoutPanel1.Controls
                    If dpb.Checked Then
                        EverSyncList.Add(dpb.m_sBookFilePath)
                    End If
                Next
                SqliteHelper.InsertEverSyncListDataTable(EverSyncList)
            Case 3
                SqliteHelper.DeleteOneNoteSrcCollection()

                Dim cbp As CheckPictureBox
                For Each cbp In FlowLayoutPanel1.Controls
                    If cbp.Checked Then
                        SqliteHelper.InsertOneNoteSrcCollection(cbp.m_sBookId)
                    End If
                Next
        End Select

        ' Setting DialogResult closes the form when it is shown modally.
        DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Replaces the global list with the snapshot object taken at construction; type 3 has nothing
    ''' to undo, because nothing is written before Save.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Select Case m_nSyncType
            Case 1
                SyncList = m_OriginalDropboxList
            Case 2
                EverSyncList = m_OriginalEvernoteList
            Case 3
        End Select
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' When the first entry lacks ".lol2", the list is taken to hold names without extensions and
    ''' the extension is removed before lookup. Example: list ["Notes"] and file "Notes.lol2" give
    ''' True. An empty list always gives False, and IndexOf compares case-sensitively.
    ''' </summary>
    Public Function SetEvernoteChecked(ByVal BookFilePath As String) As Boolean
        If EverSyncList.Count > 0 AndAlso Not (CStr(EverSyncList(0))).Contains(".lol2") Then
            BookFilePath = BookFilePath.Replace(".lol2", "")
        End If

        If EverSyncList.IndexOf(BookFilePath) <> -1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same rule as SetEvernoteChecked, applied to SyncList.
    ''' </summary>
    Public Function SetDropboxChecked(ByVal BookFilePath As String) As Boolean
        If SyncList.Count > 0 AndAlso Not (CStr(SyncList(0))).Contains(".lol2") Then
            BookFilePath = BookFilePath.Replace(".lol2", "")
        End If

        If SyncList.IndexOf(BookFilePath) <> -1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only 1 to 12 select their own image; 0, negatives and anything above 12 fall back to
    ''' collection_1.
    ''' </summary>
    Public Function SetFolderImage(ByVal nIndex As Integer) As Bitmap
        Dim retBitmap As Bitmap = Nothing
        Select Case nIndex
            Case 1
                retBitmap = My.Resources.collection_1
            Case 2
                retBitmap = My.Resources.collection_2
            Case 3
                retBitmap = My.Resources.collection_3
            Case 4
                retBitmap = My.Resources.collection_4
            Case 5
                retBitmap = My.Resources.collection_5
            Case 6
                retBitmap = My.Resources.collection_6
            Case 7
                retBitmap = My.Resources.collection_7
            Case 8
                retBitmap = My.Resources.collection_8
            Case 9
                retBitmap = My.Resources.collection_9
            Case 10
                retBitmap = My.Resources.collection_10
            Case 11
                retBitmap = My.Resources.collection_11
            Case 12
                retBitmap = My.Resources.collection_12
            Case Else
                retBitmap = My.Resources.collection_1
        End Select

        Return retBitmap
    End Function
End Class
