Imports BizCom
Imports TalreLor
Imports System.IO
Imports System.Data.SQLite
Imports Thrift
Imports EvernoteSDK
Imports System.Media
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.Type
Imports Evernote.EDAM.UserStore
Imports Evernote.EDAM.Error

''' <summary>
''' Keeps a local SQLite metadata database of notebooks, worksheets, tags, sync queues, note-service
''' links and streaming sessions, and exposes static helpers that build SQL text and run it. Every
''' helper runs on one shared connection held in dbConnectionPtr. CreateDB opens that connection
''' lazily on first use, and CreateTable then creates any missing tables and migrates old schemas in
''' place. CloseDB releases the connection and resets the guard, so the next call reopens it.
''' GetDataTable, ExecuteNonQuery and ExecuteScalar do all execution; the table-specific methods
''' format values into SQL text and store boolean-like flags as the strings True and False.
''' </summary>
Public Class SqliteHelper
    ''' <summary>
    ''' Built once at type initialisation from DEFAULT_PATH and rebuilt with the same text in
    ''' CreateDB. The connection itself is opened from its own copy of that text, not from this
    ''' field.
    ''' </summary>
    Private Shared dbConnection As String = "Data Source=" & DEFAULT_PATH & "\metadata.sqlite"
    ''' <summary>
    ''' The single connection every query runs on. It is Nothing until the first CreateDB, and
    ''' CloseDB disposes it without setting it back to Nothing, so CreateDB must run again before
    ''' any command uses it.
    ''' </summary>
    Private Shared dbConnectionPtr As SQLiteConnection = Nothing
    ''' <summary>
    ''' Guard that turns CreateDB into an immediate True once the database has been opened. CloseDB
    ''' sets it back to False, and so does a failed file creation, so the next data call opens the
    ''' database again.
    ''' </summary>
    Private Shared bCreatedDB As Boolean = False
    ''' <summary>
    ''' Closes and reopens the connection, so the pooled handle is released and later calls work on
    ''' a fresh connection. The schema work in CreateTable is not repeated here: its static flag is
    ''' still set, and CreateDB is called without bRetry.
    ''' </summary>
    Public Shared Function SaveDB() As Boolean
        CloseDB()
        CreateDB()

    End Function
    ''' <summary>
    ''' Moves a damaged database aside. The file is copied to a name with a time suffix and the .bad
    ''' extension, then the original is deleted, so the next CreateDB starts from a new empty file.
    ''' Any IO error, such as the copy target already existing or the file still being held open, is
    ''' swallowed and returns False.
    ''' </summary>
    Public Shared Function RenameDB() As Boolean
        Dim dbFile As String = DEFAULT_PATH & "\metadata.sqlite"
        Try
            If File.Exists(dbFile) Then
                ' The hour, minute and second parts are not zero-padded. At 9:05:07 the digits 957
                ' follow the yyyyMMdd part, so the copy's name ends in 957.bad.
                Dim reNamefile = dbFile & "." & Today.ToString("yyyyMMdd") & Now.Hour.ToString() & Now.Minute.ToString() & Now.Second.ToString() & ".bad"
                File.Copy(dbFile, reNamefile)

                ' The delete runs only after Copy returned. If Copy throws, the original database
                ' file stays in place.
                File.Delete(dbFile)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lazily opens the shared connection: it creates the file if missing, opens dbConnectionPtr
    ''' and runs CreateTable. Every data method calls this first, and after the first success it
    ''' returns True at once through bCreatedDB. Passing bRetry makes CreateTable check and migrate
    ''' the schema again even if it already ran in this process.
    ''' </summary>
    Public Shared Function CreateDB(Optional bRetry As Boolean = False) As Boolean
        If bCreatedDB = True Then Return True

        ' The guard is set before the work starts; only a failure to create the file clears it
        ' again.
        bCreatedDB = True
        Dim dbFile As String = DEFAULT_PATH & "\metadata.sqlite"
        Try
            If Not File.Exists(dbFile) Then
                ' CreateFile writes an empty database file; all tables are added afterwards by
                ' CreateTable on the opened connection.
                SQLiteConnection.CreateFile(dbFile)
                Dim fdbFile As New FileInfo(dbFile)
                ' Assigning Attributes replaces the whole attribute set, so the new file ends up
                ' marked only as Hidden.
                fdbFile.Attributes = FileAttributes.Hidden
            End If
        Catch ex As Exception
            bCreatedDB = False
            Return False
        End Try

        dbConnection = "Data Source=" & DEFAULT_PATH & "\metadata.sqlite"
        ' The connection must be open before CreateTable, because every schema statement and
        ' migration step runs on dbConnectionPtr.
        dbConnectionPtr = New SQLiteConnection("Data Source=" & DEFAULT_PATH & "\metadata.sqlite")
        dbConnectionPtr.Open()

        ' If CreateTable reports failure, the opened connection is kept. Later calls reuse it as
        ' it is, because bCreatedDB is already True.
        If CreateTable(bRetry) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Releases the shared connection. It clears the pool entry so the file handle is dropped, then
    ''' closes and disposes the connection and resets bCreatedDB, so the next data call reopens
    ''' through CreateDB. When no connection was ever opened it does nothing.
    ''' </summary>
    Public Shared Function CloseDB() As Boolean
        If Not dbConnectionPtr Is Nothing Then

            ' Mono.Data.Sqlite throws here for a connection that is not pooled; the close below
            ' must still run.
            Try
                SQLiteConnection.ClearPool(dbConnectionPtr)
            Catch ex As Exception
            End Try

            dbConnectionPtr.Close()
            dbConnectionPtr.Dispose()
            ' Resetting the guard is what makes CreateDB replace the disposed connection on its
            ' next call.
            bCreatedDB = False
        End If
    End Function

    ''' <summary>
    ''' Creates every table with IF NOT EXISTS and then runs the column and primary-key migrations,
    ''' so the same sequence works on a new file and on an older one. The static flag limits this to
    ''' once per process unless bRetry is passed. Several migration helpers read tables created
    ''' earlier in the sequence, so the order of steps matters. Any exception is logged and returns
    ''' False, and the remaining steps are left undone.
    ''' </summary>
    Public Shared Function CreateTable(Optional bRetry As Boolean = False) As Boolean
        ' A Static local keeps its value across calls and is shared by all callers. CloseDB does
        ' not reset it.
        Static bDoneVerifyDB As Boolean = False


        If bRetry Then bDoneVerifyDB = False

        If bDoneVerifyDB Then Return True
        ' The flag is marked done before the statements run, so a run that failed is not tried
        ' again unless bRetry is passed.
        If bDoneVerifyDB = False Then bDoneVerifyDB = True


        Try
            ' ID INTEGER PRIMARY KEY aliases the SQLite rowid, so inserts that leave out ID, such
            ' as the one in InsertTagDataTable, get a generated ID.
            Dim myTableCreate As String = "CREATE TABLE IF NOT EXISTS Tag(ReferenceCount NUMERIC, Name TEXT, ID INTEGER PRIMARY KEY);"
            Dim myCommand As New SQLiteCommand(dbConnectionPtr)
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' Each key migration below copies a table into TEMP_1 with CREATE TABLE AS, which
            ' fails if a TEMP_1 left by an interrupted run still exists. Dropping it first clears
            ' that case, and the inner Try absorbs the error raised when there is nothing to drop.
            Try
                Dim mytableChangeName As String = "DROP TABLE TEMP_1"
                CreateTable_Query(dbConnectionPtr, myCommand, mytableChangeName)
            Catch ex As Exception

            End Try

            ' Created without a key and in the column order (BookID, TagID, WorkSheetID).
            ' AddPrimaryKeyWorkTag rebuilds it on the first run with the key
            ' (BookID,WorkSheetID,TagID).
            myTableCreate = "CREATE TABLE IF NOT EXISTS WorkSheetTag (BookID, TagID, WorkSheetID);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            'Add PrimaryKey
            AddPrimaryKeyWorkTag(dbConnectionPtr, myCommand)

            ' SyncList and EverSyncList hold bare file names with no key; the Insert methods below
            ' empty them before writing.
            myTableCreate = "CREATE TABLE IF NOT EXISTS SyncList (FileName TEXT);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            myTableCreate = "CREATE TABLE IF NOT EXISTS EverSyncList (FileName TEXT);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            '''''FILE
            myTableCreate = "CREATE TABLE IF NOT EXISTS File (FilePath, BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName,PRIMARY KEY(BookID,WorkSheetID));"

            ''''File(add column 
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            ' The column helpers must run before AddPrimaryKeyFile, because its copy step selects
            ' BookDelete and WorkSheetDelete from the old table, and an older table only has them
            ' after these ALTERs. BookCoverIdx is already in the CREATE text, so AddBookCoverIdx
            ' only alters a File table whose schema lacks it.
            AddBookCoverIdx(dbConnectionPtr, myCommand, myTableCreate)
            AddBookDeleteFlag(dbConnectionPtr, myCommand, myTableCreate)
            AddWorkSheetDeleteFlag(dbConnectionPtr, myCommand, myTableCreate)
            'add PRIMARY KEY
            AddPrimaryKeyFile(dbConnectionPtr, myCommand)

            myTableCreate = "CREATE TABLE IF NOT EXISTS User (Email, TValue, TSecret);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ''''''''''''''ENOTE

            myTableCreate = "CREATE TABLE IF NOT EXISTS EverNote (Email, Key, Secret, authtoken, NoteBookGuid);"
            ' EverNote and OneNote are kept to a single row: UpdateEverNoteTableToNoteBookGuid and
            ' InsertOneNoteTable delete all rows before they insert.
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNote (UsrName, Key, Secret, authtoken, refreshtoken, UsrId);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' Keyed on UsrId alone. That key is why the plain INSERT in
            ' UpdateOnenoteTargetNoteBookId hits a constraint error when the user already has a
            ' notebook row.
            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteTargetNotebook (UsrId,NotebookId, PRIMARY KEY (UsrId));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' Adds CollectionAll as soon as the notebook table exists. The section and page
            ' migrations that follow join against OneNoteTargetNotebook, so it must be in place
            ' first.
            AddOnenoteSrcCollectionAll(dbConnectionPtr, myCommand, myTableCreate)

            ' Created with the key (UsrId,BookId). AddPrimaryKeyOnenotetargetSection then rebuilds
            ' it with NotebookId added, so on a new file this key does not survive the first run.
            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteTargetSection (UsrId,BookId,SectionId, PRIMARY KEY (UsrId,BookId));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            AddPrimaryKeyOnenotetargetSection(dbConnectionPtr, myCommand)


            ' Same pattern as the section table: created with (UsrId,WorkSheetId), then rebuilt by
            ' AddPrimaryKeyOnenotetargetPage with NotebookId in the key.
            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteTargetPage (UsrId,WorkSheetId,PageId, PRIMARY KEY (UsrId,WorkSheetId));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            AddPrimaryKeyOnenotetargetPage(dbConnectionPtr, myCommand)

            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteSrcCollection (UsrId,BookId, PRIMARY KEY (UsrId,BookId));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' Created without BookType; AddOnenoteSendSaveBookType adds it. Rows written before
            ' that read as NULL, which SelectOnenoteSendSave maps to 0.
            myTableCreate = "CREATE TABLE IF NOT EXISTS OnenoteSendSave (UsrId,BookID, WorkSheetID,SendFlag);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            AddOnenoteSendSaveBookType(dbConnectionPtr, myCommand, myTableCreate)

            myTableCreate = "CREATE TABLE IF NOT EXISTS BookOpenInfo (BookId,BookName,PageNo,Updated);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            myTableCreate = "CREATE TABLE IF NOT EXISTS DIImportFile (Notebook,WorkSheetID,FileName);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            myTableCreate = "CREATE TABLE IF NOT EXISTS CoverVersion (BOOKID,CoverVersion);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' One row is added per InsertEquilproVesrion call, and GetDBVersion returns all of
            ' them.
            myTableCreate = "CREATE TABLE IF NOT EXISTS Version (Version);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' Created without an ip column. AddPrimaryKeyStreaming adds ip with the key
            ' (code,ip,userid), and every streaming method filters on ip through GetLoginDomain.
            myTableCreate = "CREATE TABLE IF NOT EXISTS Streaming (userid, code, cookie);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            AddPrimaryKeyStreaming(dbConnectionPtr, myCommand)
            myTableCreate = "CREATE TABLE IF NOT EXISTS DeleteSyncFile (BookID, WorkSheetID, IsBook);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' The key (code,userId) written here is replaced by (code,userId,ip) in
            ' AddPrimaryKeyStreamMember.
            myTableCreate = "CREATE TABLE IF NOT EXISTS StreamMember (BookID, code,userId,userName,userType,userImgPath,PRIMARY KEY(code,userId));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            AddPrimaryKeyStreamMember(dbConnectionPtr, myCommand)

            ' The key (code) written here is replaced by (code,ip) in AddPrimaryKeyStreamMaster,
            ' which also adds the ip column.
            myTableCreate = "CREATE TABLE IF NOT EXISTS StreamMaster (code,lastSeq,PRIMARY KEY(code));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)
            AddPrimaryKeyStreamMaster(dbConnectionPtr, myCommand)

            ' IPAddr is the key, so the INSERT OR replace in InsertStreamOtherServer overwrites
            ' the entry for the same address.
            myTableCreate = "CREATE TABLE IF NOT EXISTS StreamOtherServer (IPAddr,Name,Port,Type,PRIMARY KEY(IpAddr));"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

            ' DeleteCacheBook is a single unkeyed column, so InsertDeleteCacheBook can store the
            ' same book more than once.
            myTableCreate = "CREATE TABLE IF NOT EXISTS DeleteCacheBook (bookId);"
            CreateTable_Query(dbConnectionPtr, myCommand, myTableCreate)

        Catch ex As Exception
            ' Only the message is logged. The caller sees False, and CreateDB passes that result
            ' on.
            ConsoleWriteLine(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Migrates StreamMaster to carry an ip column and the key (code,ip). It detects the old shape
    ''' by searching the stored CREATE text in sqlite_master for the exact key clause, so the clause
    ''' written below must keep the same spelling and spacing, or the migration would run on every
    ''' start. Existing rows are copied over with a fixed host string as their ip.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyStreamMaster(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable
        ' The passed-in command is replaced at once. The parameter is ByVal, so this does not
        ' change the caller's variable.
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        ' count(*) always yields exactly one row, so Rows(0) below exists. SQLite's LIKE ignores
        ' ASCII case but not spaces inside the clause.
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='StreamMaster' AND sql LIKE '%PRIMARY KEY(code,ip)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM StreamMaster"
            ' SQLite cannot add a primary key to an existing table, so the rows are parked in
            ' TEMP_1, the table is dropped and recreated, and the rows are copied back.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE StreamMaster"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS StreamMaster (code,lastSeq,ip,PRIMARY KEY(code,ip));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'INSERT DATA
            myTableCreate = "INSERT INTO StreamMaster(code,lastSeq,ip) SELECT code,lastSeq,'confhost.example' FROM TEMP_1;"
            ' The old table has no ip column, so every copied row gets the same fixed host string.
            ' UpdateOldMeetingData later rewrites another fixed value to this one.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file

            myTableCreate = "DROP TABLE TEMP_1"
            ' TEMP_1 must be removed here, or the next migration's CREATE TABLE TEMP_1 AS would
            ' fail.
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub
    ''' <summary>
    ''' Same rebuild as AddPrimaryKeyStreamMaster, for StreamMember. The key moves from
    ''' (code,userId) to (code,userId,ip), and old rows get the fixed host string as their ip.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyStreamMember(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        ' Matches only the exact text written in the recreate statement below, so changing either
        ' one breaks the detection.
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='StreamMember' AND sql LIKE '%PRIMARY KEY(code,userId,ip)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM StreamMember"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE StreamMember"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS StreamMember (BookID, code,userId,userName,userType,userImgPath,ip,PRIMARY KEY(code,userId,ip));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'INSERT DATA
            myTableCreate = "INSERT INTO StreamMember(BookID, code,userId,userName,userType,userImgPath,ip) SELECT BookID, code,userId,userName,userType,userImgPath,'confhost.example' FROM TEMP_1;"
            ' Both column lists are named because the new table has one more column than TEMP_1.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file
            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds Streaming, which starts without any key, into (userid, code, cookie, ip) keyed on
    ''' (code,ip,userid). The old shape is detected by the same schema-text search as the other key
    ''' migrations.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyStreaming(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable

        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='Streaming' AND sql LIKE '%PRIMARY KEY(code,ip,userid)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM Streaming"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE Streaming"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS Streaming (userid, code, cookie,ip,PRIMARY KEY(code,ip,userid));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'INSERT DATA
            myTableCreate = "INSERT INTO Streaming(userid, code, cookie,ip) SELECT userid, code, cookie,'confhost.example' FROM TEMP_1;"
            ' Old sessions get the fixed host string, so lookups through GetLoginDomain find them
            ' only when it yields that same string.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file

            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If

    End Sub
    ''' <summary>
    ''' Adds BookType to OnenoteSendSave unless the stored CREATE text already mentions it. The
    ''' lookup uses the name exactly as created, because = on sqlite_master.name compares
    ''' case-sensitively. The ALTER may use other casing, because SQLite table names are
    ''' case-insensitive.
    ''' </summary>
    Public Shared Sub AddOnenoteSendSaveBookType(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='OnenoteSendSave' AND sql LIKE '%BookType%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()
        ''Add Column
        If myTable.Rows(0)(0).ToString.Equals("0") Then
            ' ALTER ADD leaves existing rows NULL in the new column. The varchar declaration gives
            ' the column text affinity.
            myTableCreate = "ALTER TABLE OneNoteSendSave ADD BookType [varchar] (10)"
            CreateTable_Query(cnn, mycommand, myTableCreate)

        End If
    End Sub
    ''' <summary>
    ''' Adds CollectionAll to OneNoteTargetNotebook if it is missing. UpdateOnenoteTargetNoteBookId
    ''' sets it to TRUE on the first insert, and SelectOneNoteCollectionAll and
    ''' UpdateOnenoteCollectionAll read and change it.
    ''' </summary>
    Public Shared Sub AddOnenoteSrcCollectionAll(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='OneNoteTargetNotebook' AND sql LIKE '%CollectionAll%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()
        ''Add Column
        If myTable.Rows(0)(0).ToString.Equals("0") Then
            myTableCreate = "ALTER TABLE OneNoteTargetNotebook ADD CollectionAll [varchar] (10)"
            CreateTable_Query(cnn, mycommand, myTableCreate)

        End If
    End Sub
    ''' <summary>
    ''' Adds BookCoverIdx to a File table whose schema lacks it. A File table made by the CREATE in
    ''' CreateTable already contains it, so the check finds the name and nothing runs.
    ''' </summary>
    Public Shared Sub AddBookCoverIdx(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='File' AND sql LIKE '%BookCoverIdx%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()
        ''Add Column
        If myTable.Rows(0)(0).ToString.Equals("0") Then
            myTableCreate = "ALTER TABLE File ADD BookCoverIdx [varchar] (10)"
            CreateTable_Query(cnn, mycommand, myTableCreate)

        End If
    End Sub
    ''' <summary>
    ''' Adds BookDelete. The CREATE in CreateTable omits this column, so on a new file the ALTER
    ''' runs once, and after that the stored schema text contains the name.
    ''' </summary>
    Public Shared Sub AddBookDeleteFlag(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='File' AND sql LIKE '%BookDelete%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()
        ''Add Column
        If myTable.Rows(0)(0).ToString.Equals("0") Then
            myTableCreate = "ALTER TABLE File ADD BookDelete [varchar] (10)"
            CreateTable_Query(cnn, mycommand, myTableCreate)

        End If
    End Sub
    ''' <summary>
    ''' Adds WorkSheetDelete the same way. Both delete flags must exist before AddPrimaryKeyFile
    ''' copies them into the rebuilt table.
    ''' </summary>
    Public Shared Sub AddWorkSheetDeleteFlag(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        Dim myTable As New DataTable
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='File' AND sql LIKE '%WorkSheetDelete%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()
        ''Add Column
        If myTable.Rows(0)(0).ToString.Equals("0") Then
            myTableCreate = "ALTER TABLE File ADD WorkSheetDelete [varchar] (10)"
            CreateTable_Query(cnn, mycommand, myTableCreate)

        End If
    End Sub
    ''' <summary>
    ''' Rebuilds File with the key (WorkSheetID,BookID). The CREATE in CreateTable writes the key as
    ''' (BookID,WorkSheetID), which this text search does not match, so a new database is rebuilt
    ''' once. After that the stored text contains the reversed clause and the check passes.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyFile(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable

        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='File' AND sql LIKE '%PRIMARY KEY(WorkSheetID,BookID)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM File"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE File"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY '
            myTableCreate = "CREATE TABLE IF NOT EXISTS File (FilePath, BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName,BookDelete,WorkSheetDelete,PRIMARY KEY(WorkSheetID,BookID));"
            ' The rebuilt table declares BookDelete and WorkSheetDelete itself, so later runs find
            ' them in the schema text without the ALTER helpers.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'insert data'
            myTableCreate = "INSERT INTO File (FilePath, BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete) " + _
                "SELECT FilePath, BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete FROM TEMP_1;"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file'

            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds WorkSheetTag into the column order (BookID, WorkSheetID, TagID) with that triple as
    ''' its key. The old shape is detected by the same schema-text search.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyWorkTag(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable

        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='WorkSheetTag' AND sql LIKE '%PRIMARY KEY(BookID,WorkSheetID,TagID)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM WorkSheetTag"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE WorkSheetTag"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS WorkSheetTag (BookID, WorkSheetID, TagID,PRIMARY KEY(BookID,WorkSheetID,TagID));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'insert data
            myTableCreate = "INSERT INTO WorkSheetTag SELECT BookID, WorkSheetID, TagID FROM TEMP_1;"
            ' The INSERT has no column list, so the SELECT must name the columns in the new
            ' table's order. Selecting them by name from TEMP_1 reorders them from the old
            ' (BookID, TagID, WorkSheetID) layout.
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file

            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds OneNoteTargetSection with NotebookId added to its key. The new column is filled
    ''' from the same user's row in OneNoteTargetNotebook.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyOnenotetargetSection(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable

        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='OneNoteTargetSection' AND sql LIKE '%PRIMARY KEY(UsrId,BookId,NotebookId)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM OneNoteTargetSection"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE OneNoteTargetSection"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteTargetSection (UsrId,BookId,NotebookId,SectionId,PRIMARY KEY(UsrId,BookId,NotebookId));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'insert data
            myTableCreate = "INSERT INTO OneNoteTargetSection select a.usrId,a.bookId, b.notebookId,a.sectionId " + vbCrLf
            myTableCreate = myTableCreate + "from TEMP_1 a, onenotetargetnotebook b " + vbCrLf
            myTableCreate = myTableCreate + "where a.usrId = b.usrId ;"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file

            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub

    ''' <summary>
    ''' Same rebuild for OneNoteTargetPage: NotebookId is added to the key and filled from
    ''' OneNoteTargetNotebook by usrId.
    ''' </summary>
    Public Shared Sub AddPrimaryKeyOnenotetargetPage(cnn As SQLiteConnection, mycommand As SQLiteCommand)
        Dim myTable As New DataTable

        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = "SELECT count(*) FROM (SELECT sql FROM sqlite_master WHERE name='OneNoteTargetPage' AND sql LIKE '%PRIMARY KEY(UsrId,WorkSheetId,NotebookId)%')"
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        If myreader.HasRows = True Then
            myTable.Load(myreader)
        End If
        mycommand.Dispose()

        ''no PrimaryKey
        If myTable.Rows(0)(0).ToString.Equals("0") Then

            'Rename TEMP_1
            Dim myTableCreate As String = "CREATE TABLE TEMP_1 AS SELECT * FROM OneNoteTargetPage"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'delete
            myTableCreate = "DROP TABLE OneNoteTargetPage"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Add PRIMARY KEY
            myTableCreate = "CREATE TABLE IF NOT EXISTS OneNoteTargetPage (UsrId,WorkSheetId,NotebookId,PageId,PRIMARY KEY(UsrId,WorkSheetId,NotebookId));"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'insert data
            myTableCreate = "INSERT INTO OneNoteTargetPage select a.usrId,a.WorkSheetId, b.NotebookId,a.PageId " + vbCrLf
            myTableCreate = myTableCreate + "from TEMP_1 a, onenotetargetnotebook b " + vbCrLf
            myTableCreate = myTableCreate + "where a.usrId = b.usrId ;"
            CreateTable_Query(cnn, mycommand, myTableCreate)

            'Delete Temp file

            myTableCreate = "DROP TABLE TEMP_1"
            CreateTable_Query(cnn, mycommand, myTableCreate)
        End If
    End Sub
    ''' <summary>
    ''' Runs one statement on the given connection through a new command and discards any rows.
    ''' ExecuteReader runs DDL and DML as well as queries. The mycommand argument is replaced at
    ''' once, and errors propagate, which is how CreateTable and the migration helpers see failures.
    ''' </summary>
    Public Shared Sub CreateTable_Query(cnn As SQLiteConnection, mycommand As SQLiteCommand, myTableCreate As String)
        mycommand = New SQLiteCommand(cnn)
        mycommand.Connection = cnn
        mycommand.CommandText = myTableCreate
        Dim myreader As SQLiteDataReader = mycommand.ExecuteReader()
        myreader.Close()
        mycommand.Dispose()

    End Sub
    ''' <summary>
    ''' Runs a query on the shared connection, opening the database first if needed, and loads the
    ''' rows into a new DataTable. A query with no rows gives an empty table with no columns,
    ''' because Load is skipped. A DataException returns the table as filled so far, while any other
    ''' error, such as a SQL syntax error, returns Nothing.
    ''' </summary>
    Public Shared Function GetDataTable(sql As String) As DataTable

        CreateDB()

        Dim dt As New DataTable
        Dim cmd As SQLiteCommand = Nothing
        Dim reader As SQLiteDataReader = Nothing

        Try
            cmd = New SQLiteCommand(dbConnectionPtr)
            cmd.CommandText = sql
            reader = cmd.ExecuteReader()

            ' Callers index columns only after checking Rows.Count, because an empty result leaves
            ' dt without any schema.
            If reader.HasRows Then
                dt.Load(reader)
            End If
            reader.Close()
            cmd.Dispose()
        Catch e As DataException
            If reader IsNot Nothing Then reader.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            dt = Nothing
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Runs a statement on the shared connection and returns the number of affected rows. Unlike
    ''' GetDataTable it catches nothing, so SQL errors reach the caller;
    ''' UpdateOnenoteTargetNoteBookId relies on that to see constraint errors.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(sql As String) As Integer
        CreateDB()
        Using cmd As New SQLiteCommand(dbConnectionPtr)

            cmd.CommandText = sql
            Dim cnt As Integer = cmd.ExecuteNonQuery()

            Return cnt
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text, or an empty string when the query yields
    ''' no row. A NULL value comes back as DBNull, whose ToString is also empty, so the caller
    ''' cannot tell the two cases apart.
    ''' </summary>
    Public Shared Function ExecuteScalar(sql As String) As String
        CreateDB()

        Dim cmd As New SQLiteCommand(dbConnectionPtr)

        cmd.CommandText = sql
        Dim obj = cmd.ExecuteScalar()
        If Not obj Is Nothing Then
            Return obj.ToString
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Builds an UPDATE from column/value pairs and quotes every value as text. For the pairs
    ''' Name=a and Flag=True the set clause becomes Name = 'a', Flag = 'True' once the trailing
    ''' comma is cut. The where text is inserted as given. An execution error returns False, and an
    ''' empty dictionary produces an UPDATE with no assignments, which fails the same way.
    ''' </summary>
    Public Shared Function Update(tableName As String, data As Dictionary(Of String, String), where As String) As Boolean
        CreateDB()

        Dim vals As String = ""
        Dim result As Boolean = True
        If data.Count >= 1 Then
            For Each val As KeyValuePair(Of String, String) In data
                vals += String.Format(" {0} = '{1}',", val.Key.ToString(), val.Value.ToString())
            Next
            ' Drops the trailing comma the loop leaves.
            vals = vals.Substring(0, vals.Length - 1)
        End If
        Try
            ExecuteNonQuery(String.Format("update {0} set {1} where {2};", tableName, vals, where))
        Catch
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes the rows that match the raw where text. An error is shown to the user through
    ''' PNFMsgBox and reported as False.
    ''' </summary>
    Public Shared Function Delete(tableName As String, where As String) As Boolean
        CreateDB()

        Dim result As Boolean = True
        Try
            ExecuteNonQuery(String.Format("delete from {0} where {1};", tableName, where))
        Catch ex As Exception
            PNFMsgBox(ex.Message)
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Builds an INSERT with the dictionary keys as column names and its values as quoted text. One
    ''' enumeration fills both lists, so columns and values stay aligned. The dictionary needs at
    ''' least one entry, because with none the Substring calls throw before the Try is reached.
    ''' </summary>
    Public Shared Function Insert(tableName As String, data As Dictionary(Of String, String)) As Boolean
        CreateDB()

        Dim cols As String = ""
        Dim vals As String = ""
        Dim result As Boolean = True
        For Each val As KeyValuePair(Of String, String) In data
            cols += String.Format(" {0},", val.Key.ToString())
            vals += String.Format(" '{0}',", val.Value)
        Next
        cols = cols.Substring(0, cols.Length - 1)
        vals = vals.Substring(0, vals.Length - 1)
        Try
            ExecuteNonQuery(String.Format("insert into {0}({1}) values({2});", tableName, cols, vals))
        Catch ex As Exception
            PNFMsgBox(ex.Message)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Empties every table listed in sqlite_master but keeps the schema, so the migrations need not
    ''' run again. Any failure returns False and may leave some tables already cleared; that
    ''' includes GetDataTable returning Nothing.
    ''' </summary>
    Public Shared Function ClearDB() As Boolean
        CreateDB()
        Try
            Dim tbllist = GetDataTable("select NAME from SQLITE_MASTER where type='table' order by NAME;")
            For Each row As DataRow In tbllist.Rows
                ClearTable(row("NAME").ToString())
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes all rows of one table; the table name goes into the statement unquoted.
    ''' </summary>
    Public Shared Function ClearTable(table As String) As Boolean
        CreateDB()
        Try
            ExecuteNonQuery(String.Format("delete from {0};", table))
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds an empty in-memory table with the three string columns of User, for callers that fill
    ''' rows and pass them to InsertUserTable.
    ''' </summary>
    Public Shared Function SetUserTable() As DataTable

        Dim dtUserTable As New DataTable
        dtUserTable.Columns.Add("Email", System.Type.GetType("System.String"))
        dtUserTable.Columns.Add("TValue", System.Type.GetType("System.String"))
        dtUserTable.Columns.Add("TSecret", System.Type.GetType("System.String"))

        Return dtUserTable
    End Function

    ''' <summary>
    ''' The name sits inside a double-quoted SQL literal, so any double quotes in it are doubled to
    ''' keep it one literal.
    ''' </summary>
    Public Shared Function SelectBookIDByBookName(BookName As String) As DataTable
        Dim dtBookName As New DataTable

        Dim sql As String = "SELECT distinct  BookID  From File WHERE BookName = """ + BookName.Replace("""", """""") + """"

        dtBookName = GetDataTable(sql)

        Return dtBookName
    End Function

    ''' <summary>
    ''' Substring search on BookName. Quotes are doubled, and % and _ get a backtick prefix, which
    ''' the ESCAPE clause declares, so they match literally. For 50%_off the pattern becomes
    ''' %%50`%`_off%%; the doubled % at each end acts as one wildcard of any length.
    ''' </summary>
    Public Shared Function SelectBookNameLikeBookName(BookName As String) As DataTable
        Dim dtBookName As New DataTable
        Dim sql As String
        Dim escapedBookName As String = BookName.Replace("""", """""").Replace("%", "`%").Replace("_", "`_")
        sql = "SELECT DISTINCT BookName From File WHERE BookName like ""%%" + escapedBookName + "%%"" ESCAPE '`' ORDER BY BookName"

        dtBookName = GetDataTable(sql)

        Return dtBookName
    End Function

    ''' <summary>
    ''' Returns the first distinct BookName for the ID, or an empty string when the query has no row
    ''' or fails.
    ''' </summary>
    Public Shared Function SelectBookNameByBookId(BookId As String) As String
        Dim sql As String = String.Format("SELECT DISTINCT BookName From File WHERE BookID = '{0}'", BookId)

        Dim dt As DataTable = GetDataTable(sql)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0)(0)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns every Version row, or Nothing if the query fails.
    ''' </summary>
    Public Shared Function GetDBVersion() As DataTable

        Dim sql As String = "SELECT Version From Version"

        Dim dt As DataTable = GetDataTable(sql)

        Return dt
    End Function


    ''' <summary>
    ''' Adds a tag unless a tag with the same trimmed name exists. Name has no unique constraint, so
    ''' this lookup is what keeps names unique; OR ignore only guards the ID key. The result is True
    ''' whenever nothing throws.
    ''' </summary>
    Public Shared Function InsertTagDataTable(TagName As String) As Boolean

        TagName = TagName.Trim()
        TagName = TagName.Replace("""", """""")

        Dim dtTagName As DataTable
        Dim sql As String

        sql = "SELECT * From Tag WHERE Name = """ + TagName + """"

        dtTagName = GetDataTable(sql)

        If dtTagName.Rows.Count = 0 Then

            sql = "INSERT OR ignore INTO Tag (Name) VALUES (""" + TagName + """)"
            ExecuteNonQuery(sql)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes each Tag whose ID is linked to any worksheet of the book. The WorkSheetTag rows stay
    ''' in place; DeleteWorkSheetTagById removes them.
    ''' </summary>
    Public Shared Function DeleteTagDataTableByBookId(bookId As String) As Boolean
        Dim sql As String

        sql = String.Format("DELETE From Tag WHERE ID IN (SELECT TAGID FROM WORKSHEETTAG WHERE BOOKID = '{0}')", bookId)
        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Removes a tag and its links. The links go first because their subquery finds tag IDs by
    ''' name, so deleting the Tag row first would leave the links unmatched.
    ''' </summary>
    Public Shared Function DeleteTagDataTable(TagName As String) As Boolean

        TagName = TagName.Trim()
        TagName = TagName.Replace("""", """""")

        Dim sql As String

        sql = "DELETE From WorkSheetTag WHERE TagID IN (SELECT ID FROM Tag WHERE Name = """ + TagName + """)"
        ExecuteNonQuery(sql)

        sql = "DELETE From Tag WHERE Name = """ + TagName + """"
        ExecuteNonQuery(sql)
        Return True
    End Function

    ''' <summary>
    ''' Trims the name and doubles its double quotes the same way as InsertTagDataTable, so a lookup
    ''' matches the stored row.
    ''' </summary>
    Public Shared Function SelectTagDataTable(TagName As String) As DataTable

        Dim dtTagName As DataTable = Nothing
        Dim sql As String

        TagName = TagName.Trim()
        TagName = TagName.Replace("""", """""")

        sql = "SELECT * From Tag WHERE Name = """ + TagName + """"

        dtTagName = GetDataTable(sql)

        Return dtTagName
    End Function

    ''' <summary>
    ''' Predicts the next tag ID as the highest existing ID plus one, by reading all IDs in
    ''' ascending order and taking the last. With IDs 1, 2 and 5 it returns 6; with no tags it
    ''' returns 1.
    ''' </summary>
    Public Shared Function GetLastTagID() As Integer
        Dim dt As DataTable = GetDataTable("SELECT ID FROM Tag ORDER BY ID")
        Dim nCount As Integer = dt.Rows.Count
        If nCount > 0 Then
            Return dt.Rows(nCount - 1)("ID") + 1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Returns the ID of the first tag with the trimmed name, or an empty string when there is
    ''' none.
    ''' </summary>
    Public Shared Function GetTagID(tagName As String) As String
        tagName = tagName.Trim()
        tagName = tagName.Replace("""", """""")
        Dim dt As DataTable = GetDataTable(String.Format("SELECT ID FROM Tag WHERE NAME=""{0}""", tagName))

        Dim nCount As Integer = dt.Rows.Count
        If nCount > 0 Then
            Return dt.Rows(0)("ID")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Links a tag to a worksheet. After the WorkSheetTag key migration, an existing
    ''' (BookID,WorkSheetID,TagID) triple is ignored and not stored twice.
    ''' </summary>
    Public Shared Function InsertWorkSheetTagDataTable(bookId As String, workSheetId As String, tagId As String) As Boolean
        Dim sql As String = String.Format("INSERT OR ignore INTO WorkSheetTag (BookID,TagID,WorkSheetID) VALUES ('{0}','{1}','{2}')", bookId, tagId, workSheetId)
        ExecuteNonQuery(sql)
        Return True
    End Function

    ''' <summary>
    ''' Removes every tag link of a book. The overloads below narrow the delete first to one
    ''' worksheet, then to one tag on it.
    ''' </summary>
    Public Shared Function DeleteWorkSheetTagById(BookID As String) As Boolean

        Dim sql As String = String.Format("DELETE From WorkSheetTag WHERE BookID = '{0}'", BookID)

        ExecuteNonQuery(sql)

        Return True

    End Function
    Public Shared Function DeleteWorkSheetTagById(BookID As String, WorkSheetid As String) As Boolean
        Dim sql As String = String.Format("DELETE From WorkSheetTag WHERE BookID = '{0}' And WorkSheetID = '{1}'", BookID, WorkSheetid)
        ExecuteNonQuery(sql)

        Return True

    End Function
    Public Shared Function DeleteWorkSheetTagById(BookID As String, WorkSheetid As String, tagID As String) As Boolean
        Dim sql As String = String.Format("DELETE From WorkSheetTag WHERE BookID = '{0}' And WorkSheetID = '{1}' AND TAGID = '{2}'", BookID, WorkSheetid, tagID)

        ExecuteNonQuery(sql)

        Return True

    End Function

    ''' <summary>
    ''' Joins links to tag rows, so each result row carries the tag's name as TagName beside the
    ''' link IDs. Only worksheets with at least one tag produce rows.
    ''' </summary>
    Public Shared Function SelectWorkSheetTagDataTable(WorkSheetID As String) As DataTable

        Dim dtWorkSheet As New DataTable

        Dim sql As String = "SELECT BookID, TagID, WorkSheetID, ReferenceCount, Name AS TagName, ID " + _
            "From WorkSheetTag, Tag WHERE Tag.ID = WorkSheetTag.TagID " + _
            "And WorkSheetTag.WorkSheetID = """ + WorkSheetID.Replace("""", """""") + """"

        dtWorkSheet = GetDataTable(sql)

        Return dtWorkSheet
    End Function

    ''' <summary>
    ''' Substring search on worksheet titles, with the same backtick escaping as
    ''' SelectBookNameLikeBookName.
    ''' </summary>
    Public Shared Function SelectNameWorkSheetTagByName(WorkSheetName As String) As DataTable

        Dim dtWorkSheet As New DataTable

        Dim sql As String
        Dim escapedWorkSheetName As String = WorkSheetName.Replace("""", """""").Replace("%", "`%").Replace("_", "`_")
        sql = "SELECT BookName, WorkSheetName, WorkSheetID From File WHERE WorkSheetName like ""%%" + escapedWorkSheetName + "%%"" ESCAPE '`' ORDER BY WorkSheetName"

        dtWorkSheet = GetDataTable(sql)

        Return dtWorkSheet
    End Function
    ''' <summary>
    ''' Matches the text against tag names, not worksheet titles, and returns each worksheet that
    ''' carries a matching tag together with that tag's name. A worksheet with several matching tags
    ''' appears once per tag.
    ''' </summary>
    Public Shared Function SelectNameWorkSheetTagByTag(WorkSheetName As String) As DataTable

        Dim dtWorkSheet As New DataTable

        Dim sql As String
        Dim escapedWorkSheetName As String = WorkSheetName.Replace("""", """""").Replace("%", "`%").Replace("_", "`_")
        sql = "select a.bookname , a.worksheetname, a.worksheetid, c.name from file a, worksheettag b, tag c " + _
            "where a.worksheetid = b.worksheetid and b.tagid = c.id and c.name like ""%%" + escapedWorkSheetName + "%%"" ESCAPE '`' ORDER BY WorkSheetName"

        dtWorkSheet = GetDataTable(sql)

        Return dtWorkSheet
    End Function

    ''' <summary>
    ''' Replaces the stored sync list with the given names: the table is emptied first, then each
    ''' item is inserted on its own.
    ''' </summary>
    Public Shared Function InsertSyncListDataTable(SyncList As ArrayList) As Boolean
        DeleteSyncListDataTable()

        For Each item In SyncList
            Dim FileName As String = CType(item, String)
            Dim sql As String = "INSERT OR ignore INTO SyncList (FileName) VALUES (""" + FileName + """)"
            ExecuteNonQuery(sql)
        Next

        Return True
    End Function

    ''' <summary>
    ''' This overload clears the whole list; the next one deletes a single name.
    ''' </summary>
    Public Shared Function DeleteSyncListDataTable() As Boolean
        Dim sql As String

        sql = "DELETE From SyncList"

        ExecuteNonQuery(sql)

        Return True
    End Function
    Public Shared Function DeleteSyncListDataTable(FileName As String) As Boolean

        Dim sql As String

        sql = "DELETE From SyncList Where FileName = """ + FileName + """"

        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Returns all stored sync names. Each name whose File row exists, under a path made of a
    ''' backslash plus the name, is also added to the SyncList collection if it is not already
    ''' there. The File lookup runs twice per row: once to test and once to read FilePath.
    ''' </summary>
    Public Shared Function SelectSyncListDataTable() As DataTable

        Dim sql As String
        Dim dtSyncList As DataTable

        sql = "SELECT * From SyncList"

        dtSyncList = GetDataTable(sql)

        For Each row As DataRow In dtSyncList.Rows
            Dim strExist As String = String.Empty
            ' FilePath values begin with a backslash, so one is put in front of the stored bare
            ' name before the lookup.
            If SelectFileTableToFilePath("\" & row("FileName").ToString).Rows.Count <> 0 Then
                strExist = Path.GetFileName(CStr(SelectFileTableToFilePath("\" & row("FileName").ToString).Rows(0).Item("FilePath")))
            End If
            If Not String.IsNullOrEmpty(strExist) Then
                If Not SyncList.Contains(row("FileName")) Then
                    SyncList.Add(row("FileName"))
                End If
            End If
        Next

        Return dtSyncList
    End Function

    ''' <summary>
    ''' Same replace-all as InsertSyncListDataTable, for EverSyncList. The loop walks a ToArray
    ''' snapshot of the list.
    ''' </summary>
    Public Shared Function InsertEverSyncListDataTable(EverSyncList As ArrayList) As Boolean
        DeleteEverSyncListDataTable()

        For Each item In EverSyncList.ToArray()
            Dim FileName As String = CType(item, String)
            Dim sql As String = "INSERT OR ignore INTO EverSyncList (FileName) VALUES (""" + FileName + """)"
            ExecuteNonQuery(sql)
        Next

        Return True
    End Function

    Public Shared Function DeleteEverSyncListDataTable() As Boolean
        Dim sql As String

        sql = "DELETE From EverSyncList"

        ExecuteNonQuery(sql)

        Return True
    End Function
    Public Shared Function DeleteEverSyncListDataTable(FileName As String) As Boolean

        Dim sql As String

        sql = "DELETE From EverSyncList Where FileName = """ + FileName + """"

        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Same as SelectSyncListDataTable, but for the EverSyncList table and the EverSyncList
    ''' collection.
    ''' </summary>
    Public Shared Function SelectEverSyncListDataTable() As DataTable

        Dim sql As String
        Dim dtEverSyncList As DataTable

        sql = "SELECT * From EverSyncList"

        dtEverSyncList = GetDataTable(sql)

        For Each row As DataRow In dtEverSyncList.Rows
            Dim strExist As String = String.Empty
            If SelectFileTableToFilePath("\" & row("FileName").ToString).Rows.Count <> 0 Then
                strExist = Path.GetFileName(CStr(SelectFileTableToFilePath("\" & row("FileName").ToString).Rows(0).Item("FilePath")))
            End If
            If Not String.IsNullOrEmpty(strExist) Then
                If Not EverSyncList.Contains(row("FileName")) Then
                    EverSyncList.Add(row("FileName"))
                End If
            End If
        Next

        Return dtEverSyncList
    End Function

    ''' <summary>
    ''' Counts distinct BookIDs, leaving out files under \BroadCasts\ and \Imports\. A failed query
    ''' counts as 0; otherwise count(*) always yields one row.
    ''' </summary>
    Public Shared Function GetBookCount() As Integer
        Dim strSQL As String = "SELECT COUNT(DISTINCT BOOKID) FROM FILE WHERE FilePath NOT LIKE '\BroadCasts\%' AND FilePath NOT LIKE '\Imports\%'"
        Dim dt As DataTable = GetDataTable(strSQL)
        If dt Is Nothing Then
            Return 0
        End If
        Dim strCount As String = dt.Rows(0)(0)
        Return CInt(strCount)
    End Function

    ''' <summary>
    ''' Renames a book in every File row with its ID and sets BookModify to the string True. Single
    ''' quotes are doubled because the name sits inside a single-quoted literal.
    ''' </summary>
    Public Shared Function UpdateBookInfoTableByBookID(BookID As String, BookName As String) As Boolean

        BookName = BookName.Replace("'", "''")

        Dim sql As String = ""

        sql = String.Format("UPDATE FILE SET BOOKNAME = '{0}',BookModify ='True'  WHERE BOOKID ='{1}'", BookName, BookID)

        ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Same as UpdateBookInfoTableByBookID, for one worksheet title, and it marks WorkSheetModify
    ''' as True.
    ''' </summary>
    Public Shared Function UpdatePageTitleByWorkSheetID(WorkSheetID As String, WorkSheetName As String) As Boolean

        WorkSheetName = WorkSheetName.Replace("'", "''")

        Dim sql As String = ""

        sql = String.Format("UPDATE FILE SET WorkSheetName = '{0}',WorkSheetModify ='True'  WHERE WorkSheetID ='{1}'", WorkSheetName, WorkSheetID)

        ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Inserts or replaces one File row. BookName loses every quote character, while WorkSheetName
    ''' keeps its quotes with single quotes doubled. FilePath is changed to backslashes and one pass
    ''' collapses double backslashes, so Books//a.lol2 becomes Books\a.lol2. INSERT OR replace swaps
    ''' out any row with the same (WorkSheetID,BookID) key.
    ''' </summary>
    Public Shared Function InsertFileTable(FilePath As String, BookCoverIdx As String, BookID As String, WorkSheetID As String, BookRevision As String, BookModify As String, _
                                           BookName As String, WorkSheetRevision As String, WorkSheetModify As String, WorkSheetName As String, BookDelete As String, _
                                           WorkSheetDelete As String) As Boolean
        Dim sql As String = ""

        BookName = BookName.Trim()
        BookName = BookName.Replace("""", "").Replace("'", "")

        WorkSheetName = WorkSheetName.Trim()
        WorkSheetName = WorkSheetName.Replace("'", "''")
        FilePath = FilePath.Replace("/", "\").Replace("\\", "\")
        sql = String.Format("INSERT OR replace INTO File (FilePath, BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, " + _
                            "WorkSheetName, BookDelete, WorkSheetDelete) VALUES ('{0}',ifnull('{1}',0),'{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}','{11}')", EscapeQuote(FilePath), BookCoverIdx, BookID, _
                            WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete)
        ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Inserts or replaces each row of a File-shaped table through the single-row overload. Every
    ''' listed column must exist in the DataTable, or the row access throws.
    ''' </summary>
    Public Shared Function InsertFileTable(dtFileTable As DataTable) As Boolean
        Dim n As Integer = 1
        For Each row As DataRow In dtFileTable.Rows
            InsertFileTable(row("FilePath").ToString.Replace("\\", "\"), row("BookCoverIdx").ToString, row("BookID").ToString, row("WorkSheetID").ToString, row("BookRevision").ToString, row("BookModify").ToString, _
                            row("BookName").ToString(), row("WorkSheetRevision").ToString, row("WorkSheetModify").ToString, row("WorkSheetName").ToString, _
                            row("BookDelete").ToString, row("WorkSheetDelete").ToString)


        Next

        Return True
    End Function


    ''' <summary>
    ''' Adds a server entry or replaces the one with the same address; only the name has its quotes
    ''' escaped.
    ''' </summary>
    Public Shared Function InsertStreamOtherServer(sIPAddr As String, sName As String, sPort As String, sType As String) As Boolean
        Dim bReturn As Boolean

        Dim sql As String = ""

        sql = String.Format("INSERT OR replace INTO StreamOtherServer(IPAddr,Name,Port,Type) VALUES ( '{0}','{1}','{2}','{3}')", sIPAddr, EscapeQuote(sName), sPort, sType)
        ExecuteNonQuery(sql)

        Return bReturn
    End Function


    ''' <summary>
    ''' Inserts or replaces File rows using double-quoted literals; only BookName and WorkSheetName
    ''' have their double quotes escaped. BookCoverIdx is not in the column list, so a replaced row
    ''' loses its old value and reads back as 0 through the ifnull in the Select methods.
    ''' </summary>
    Public Shared Function UpdateFileTable(dtFileTable As DataTable) As Boolean
        For Each row As DataRow In dtFileTable.Rows
            Dim sql As String = ""
            sql = "INSERT OR replace INTO File (FilePath, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName," + _
                " BookDelete, WorkSheetDelete) VALUES (""" + row("FilePath").ToString.Replace("\\", "\") + """, """ + row("BookID").ToString + """,""" + row("WorkSheetID").ToString + """,""" + row("BookRevision").ToString + """,""" + _
                row("BookModify").ToString + """,""" + row("BookName").Replace(""""c, """""").ToString + """, """ + row("WorkSheetRevision").ToString + _
                """,""" + row("WorkSheetModify").ToString + """,""" + row("WorkSheetName").Replace(""""c, """""").ToString + """,""" + row("BookDelete").ToString + """,""" + row("WorkSheetDelete").ToString + _
                """)"

            ExecuteNonQuery(sql)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Clears BookModify on every File row, across all books at once.
    ''' </summary>
    Public Shared Function UpdateFileTableToBookModify() As Boolean
        Dim sql As String = ""

        sql = "UPDATE File SET BookModify = ""False"""

        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' Marks one worksheet as modified. SelectFileTableToWorkSheetModifyTrue and
    ''' SelectFileTableToUploadCount pick up such rows.
    ''' </summary>
    Public Shared Function UpdateFileTableModify(bookId As String, worksheetId As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("UPDATE File SET WorkSheetModify='True' WHERE BOOKID = '{0}'AND WORKSHEETID='{1}' ", bookId, worksheetId)

        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' Resets BookRevision to 0 on all rows of the book. The overload below instead stores a given
    ''' revision and clears BookModify.
    ''' </summary>
    Public Shared Function UpdateFileTableRevision(bookId As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("UPDATE File SET BookRevision = 0 WHERE BOOKID = '{0}'", bookId)

        ExecuteNonQuery(sql)

        Return True
    End Function
    Public Shared Function UpdateFileTableRevision(bookId As String, bookRevision As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("UPDATE File SET BookRevision = '{1}',BookModify='False' WHERE BOOKID = '{0}'", bookId, bookRevision)

        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' The path is changed the same way as in InsertFileTable, so the delete finds the row as it
    ''' was stored.
    ''' </summary>
    Public Shared Function DeleteFileTableToFilePath(FilePath As String) As Boolean

        Dim sql As String

        FilePath = FilePath.Replace("/", "\").Replace("\\", "\")
        sql = "DELETE From File WHERE FilePath = """ + FilePath + """"

        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' Deletes every File row of the book named in the table's first row; the other rows of dtFile
    ''' are not read. An empty table returns False without touching the database.
    ''' </summary>
    Public Shared Function DeleteFileTable(dtFile As DataTable) As Boolean
        If dtFile.Rows.Count = 0 Then
            Return False
        End If

        Dim sql As String = "DELETE From File WHERE BookID = """ + dtFile.Rows(0)("BookID").ToString + """"
        ExecuteNonQuery(sql)
        Return True
    End Function

    ''' <summary>
    ''' Removes all File rows of the book; the rows of other tables that refer to the book stay in
    ''' place.
    ''' </summary>
    Public Shared Function DeleteFileTableByBookID(BookID As String) As Boolean

        Dim sql As String = "DELETE From File WHERE BookID = """ + BookID + """"
        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' Removes one worksheet from File and from each table that refers to it by WorkSheetID: tag
    ''' links, target pages and send-save records. It matches that worksheet ID in every book and
    ''' for every user.
    ''' </summary>
    Public Shared Function DeleteFileTableByWorksheetID(WorkSheetid As String) As Boolean
        Dim sql As String = String.Format("DELETE From File WHERE WorkSheetID = '{0}'", WorkSheetid)
        ExecuteNonQuery(sql)
        sql = String.Format("DELETE From WorkSheetTag WHERE WorkSheetID = '{0}'", WorkSheetid)
        ExecuteNonQuery(sql)
        sql = String.Format("DELETE From OneNoteTargetPage WHERE WorkSheetID = '{0}'", WorkSheetid)
        ExecuteNonQuery(sql)
        sql = String.Format("DELETE From OneNoteSendSave WHERE WorkSheetID = '{0}'", WorkSheetid)
        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' One row per distinct (FilePath, BookID) pair across all File rows.
    ''' </summary>
    Public Shared Function SelectFilePathBookIDToFileTable() As DataTable

        Dim sql As String

        sql = "SELECT DISTINCT FilePath, BookID From File"

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Reads the rows for one path, changed the same way as in InsertFileTable. ifnull turns a
    ''' missing BookCoverIdx into 0.
    ''' </summary>
    Public Shared Function SelectFileTableToFilePath(FilePath As String) As DataTable

        Dim sql As String

        FilePath = FilePath.Replace("/", "\").Replace("\\", "\")
        sql = "SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE FilePath = """ + FilePath + """"

        Return GetDataTable(sql)

    End Function
    ''' <summary>
    ''' Lists the saved servers of one type; the two methods below list all servers or look one up
    ''' by address.
    ''' </summary>
    Public Shared Function SelectStreamOtherListByType(sType As String) As DataTable


        Dim sql As String = String.Format("SELECT IPAddr ,Name, Port, Type  From StreamOtherServer WHERE Type = '{0}'", sType)

        Return GetDataTable(sql)

    End Function

    Public Shared Function SelectStreamOtherList() As DataTable


        Dim sql As String = String.Format("SELECT IPAddr ,Name, Port, Type  From StreamOtherServer")

        Return GetDataTable(sql)

    End Function

    Public Shared Function SelectStreamOtherListByIP(sIP As String) As DataTable


        Dim sql As String = String.Format("SELECT IPAddr ,Name, Port, Type  From StreamOtherServer WHERE IPAddr = '{0}'", sIP)

        Return GetDataTable(sql)

    End Function

    ''' <summary>
    ''' Returns a server's port as text. localhost is answered without a query, and Return 8088
    ''' converts the number to the string 8088. An unknown address gives an empty string.
    ''' </summary>
    Public Shared Function SelectStreamOtherPOrtByIP(sIP As String) As String
        If sIP = "localhost" Then Return 8088
        Dim sql As String = String.Format("SELECT IPAddr ,Name, Port, Type  From StreamOtherServer WHERE IPAddr = '{0}'", sIP)



        Dim dt As DataTable = GetDataTable(sql)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0)("Port")
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Runs a DELETE through GetDataTable, which executes it like any other statement; the table
    ''' returned holds no rows.
    ''' </summary>
    Public Shared Function DeleteStreamOtherListAll() As DataTable


        Dim sql As String = String.Format("Delete From StreamOtherServer")

        Return GetDataTable(sql)

    End Function

    Public Shared Function DeleteStreamOtherList(sIP As String) As DataTable


        Dim sql As String = String.Format("Delete From StreamOtherServer WHERE IPAddr = '{0}'", sIP)

        Return GetDataTable(sql)

    End Function
    ''' <summary>
    ''' Returns every File row of one book, with the same column set as SelectFileTableToFilePath.
    ''' </summary>
    Public Shared Function SelectFileTableToBookID(BookID As String) As DataTable

        Dim sql As String

        Dim replacedBookID As String = BookID

        sql = "SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE BookID = """ + replacedBookID + """"

        Return GetDataTable(sql)

    End Function

    Public Shared Function SelectFileTableToBookName(BookName As String) As DataTable

        Dim sql As String

        Dim replacedBookName As String = BookName

        sql = "SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE BookName = """ + replacedBookName + """"

        Return GetDataTable(sql)
    End Function
    ''' <summary>
    ''' Looks up a book by name only among files whose path starts with \BroadCasts\; the folder
    ''' name is passed into the {1} placeholder.
    ''' </summary>
    Public Shared Function SelectFileTableToBookNameBroadcast(BookName As String) As DataTable

        Dim sql As String

        Dim replacedBookName As String = EscapeQuote(BookName)

        sql = String.Format("SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, " + _
                            "WorkSheetName, BookDelete, WorkSheetDelete From File WHERE BookName = '{0}'AND FilePath like '\{1}\%'", replacedBookName, "BroadCasts")
        Return GetDataTable(sql)


    End Function
    ''' <summary>
    ''' Matches the worksheet ID across all books; the two-argument overload below also requires the
    ''' book.
    ''' </summary>
    Public Shared Function SelectFileTableToWorkSheetID(WorkSheetID As String) As DataTable

        Dim sql As String

        Dim replacedWorkSheetID As String = WorkSheetID

        sql = "SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE WorkSheetID = """ + replacedWorkSheetID + """"

        Return GetDataTable(sql)
    End Function

    Public Shared Function SelectFileTableToWorkSheetID(BookId As String, WorkSheetID As String) As DataTable


        Dim sql = String.Format("SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE BookID = '{0}' AND WorkSheetID = '{1}'", BookId, WorkSheetID)

        Return GetDataTable(sql)
    End Function


    ''' <summary>
    ''' Returns the full File row of each modified worksheet, across all books.
    ''' </summary>
    Public Shared Function SelectFileTableToWorkSheetModifyTrue() As DataTable
        Dim sql As String
        Dim replaceWorkSheetModify As String = "True"
        sql = "SELECT FilePath, ifnull(BookCoverIdx,0) BookCoverIdx, BookID, WorkSheetID, BookRevision, BookModify, BookName, WorkSheetRevision, WorkSheetModify, WorkSheetName, BookDelete, WorkSheetDelete From File WHERE WorkSheetModify = """ + replaceWorkSheetModify + """"
        Return GetDataTable(sql)

    End Function

    ''' <summary>
    ''' Lists the modified worksheets of one book whose WorkSheetRevision is the text 0, as relative
    ''' paths. Book 12 with worksheet 34 gives /12.lol2/34.lol.
    ''' </summary>
    Public Shared Function SelectFileTableToWorkSheetModifyTrue(BookID As String) As List(Of String)
        Dim sql As String
        sql = String.Format("SELECT  BookID, WorkSheetID From File WHERE WorkSheetModify = 'True' AND BookID = '{0}' AND WORKSHEETREVISION='0'", BookID)
        Dim l As New List(Of String)
        For Each row As DataRow In GetDataTable(sql).Rows
            l.Add("/" + row("BookID") + ".lol2/" + row("WorkSheetID") + ".lol")
        Next

        Return l
    End Function

    ''' <summary>
    ''' One row per distinct FilePath.
    ''' </summary>
    Public Shared Function SelectFileTableToDisTinct() As DataTable
        Dim dtFile As New DataTable

        Dim sql As String = "SELECT DISTINCT FilePath From File "

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Returns one row per modified worksheet ID, so the row count is the number of worksheets to
    ''' upload.
    ''' </summary>
    Public Shared Function SelectFileTableToUploadCount() As DataTable
        Dim dtFile As New DataTable
        Dim sql As String = "SELECT DISTINCT WorkSheetID From File WHERE WorkSheetModify = 'True'"

        Return GetDataTable(sql)
    End Function
    ''' <summary>
    ''' Marks a worksheet as deleted instead of removing its row. It returns the number of rows
    ''' changed, 0 when the pair is unknown.
    ''' </summary>
    Public Shared Function UpdateFileTableToWorkSheetDelete(bookId As String, worksheetId As String) As Integer
        Dim sql As String = String.Format("Update File set WorkSheetDelete = 'True' WHERE BOOKID ='{0}' AND WorkSheetId = '{1}'", bookId, worksheetId)

        Return ExecuteNonQuery(sql)
    End Function
    ''' <summary>
    ''' Returns deleted worksheets whose book is not itself marked deleted. BookDelete != 'True' is
    ''' NULL when BookDelete is NULL, so such rows are not returned.
    ''' </summary>
    Public Shared Function SelectFileTableToWorkSheetDelete() As DataTable
        Dim dtFile As New DataTable
        Dim sql As String = "SELECT DISTINCT BookID, WorkSheetID From File WHERE WorkSheetDelete = 'True' AND BookDelete != 'True'"

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Same filter as above, limited to one book.
    ''' </summary>
    Public Shared Function SelectFileTableToWorkSheetDelete(BookID As String) As DataTable
        Dim dtFile As New DataTable
        Dim sql As String = "SELECT DISTINCT BookID, WorkSheetID From File WHERE BookID = """ + BookID + """" + "AND WorkSheetDelete = 'True' AND BookDelete != 'True'"

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' A File row for the path must exist; with none, Rows(0) throws.
    ''' </summary>
    Public Shared Function GetNoteBookName(FilePath As String) As String
        Dim dt As DataTable = SelectFileTableToFilePath(FilePath)

        Return dt.Rows(0)("BookName")
    End Function

    ''' <summary>
    ''' For each row, inserts a User entry when its Email is not stored yet; otherwise it runs the
    ''' UPDATE of TValue and TSecret.
    ''' </summary>
    Public Shared Function InsertUserTable(dtUserTable As DataTable) As Boolean

        For Each row As DataRow In dtUserTable.Rows
            Dim dt As DataTable = GetDataTable("SELECT Email From User WHERE Email = """ + row("Email") + """")
            Dim sql As String = ""
            If dt.Rows.Count = 0 Then
                sql = "INSERT OR ignore INTO User (Email, TValue, TSecret) VALUES (""" + row("Email").ToString + """, """ + row("TValue").ToString + """,""" + row("TSecret").ToString + """)"


            Else
                sql = "UPDATE User SET TValue = """ + row("TValue").ToString + """ , TSecret = """ + row("TSecret").ToString + """"
            End If

            ExecuteNonQuery(sql)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Empties User completely.
    ''' </summary>
    Public Shared Function DeleteUserTable() As Boolean
        Dim sql As String

        'Delete User Table
        sql = "DELETE From User"

        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Returns the first stored Email, or an empty string. The query runs twice, once for the count
    ''' and once for the value; the two methods below work the same way.
    ''' </summary>
    Public Shared Function SelectUserTableByEmail() As String
        Dim sql As String = "SELECT Email From User"

        If GetDataTable(sql).Rows.Count = 0 Then
            Return String.Empty
        End If

        Return GetDataTable(sql).Rows(0)("Email")
    End Function
    Public Shared Function SelectUserTableByTValue() As String
        Dim sql As String = "SELECT TValue From User"

        If GetDataTable(sql).Rows.Count = 0 Then
            Return String.Empty
        End If

        Return GetDataTable(sql).Rows(0)("TValue")
    End Function

    Public Shared Function SelectUserTableByTSecret() As String
        Dim sql As String = "SELECT TSecret From User"

        If GetDataTable(sql).Rows.Count = 0 Then
            Return String.Empty
        End If

        Return GetDataTable(sql).Rows(0)("TSecret")
    End Function

    ''' <summary>
    ''' Keeps EverNote to one row. It clears the table and inserts the notebook GUID with the fixed
    ''' strings Key and Secret in the other credential columns, leaving Email and authtoken NULL.
    ''' </summary>
    Public Shared Function UpdateEverNoteTableToNoteBookGuid(NoteBookGuid As String) As Boolean

        Dim sql As String = ""

        sql = "DELETE FROM EverNote "
        ExecuteNonQuery(sql)
        sql = String.Format("INSERT INTO EverNote (Key,Secret,NoteBookGuid) Values('{0}','{1}','{2}') ", "Key", "Secret", NoteBookGuid)
        ExecuteNonQuery(sql)
        Return True
    End Function

    ''' <summary>
    ''' Returns the stored GUID as text, or an empty string when the table is empty.
    ''' </summary>
    Public Shared Function SelectEverNoteTableByNoteBookGuid() As String

        Dim sql As String = "SELECT NoteBookGuid From EverNote"

        If GetDataTable(sql).Rows.Count = 0 Then
            Return String.Empty
        End If

        Return GetDataTable(sql).Rows(0)("NoteBookGuid").ToString
    End Function
    ''' <summary>
    ''' Stores one OneNote account, clearing the table first, so the SelectOneNoteTable methods and
    ''' every subquery on OneNote see only this user. Only usrName has its quotes escaped.
    ''' </summary>
    Public Shared Function InsertOneNoteTable(usrName As String, clientId As String, secret As String, access_token As String, refesh_token As String, usrId As String) As Boolean
        DeleteOneNoteTable()
        Dim sql As Object
        sql = String.Format("INSERT OR ignore INTO OneNote (UsrName, Key, Secret, authtoken,refreshtoken,UsrId) VALUES('{0}','{1}','{2}','{3}','{4}','{5}')",
                            EscapeQuote(usrName), clientId, secret, access_token, refesh_token, usrId)

        ExecuteNonQuery(sql)


        Return True
    End Function

    ''' <summary>
    ''' Inserts or replaces the section for a book, user and notebook. After the section key
    ''' migration, the replace key is (UsrId,BookId,NotebookId).
    ''' </summary>
    Public Shared Function UpdateOnenoteTargetSectionId(sectionId As String, BookId As String, notebookId As String, usrId As String) As Boolean
        Dim sql As String
        sql = String.Format("INSERT OR REPLACE INTO OneNoteTargetSection (SectionId,BookId,NoteBookId,usrId)  VALUES( '{0}' ,'{1}','{2}','{3}')",
                            sectionId, BookId, notebookId, usrId)
        ExecuteNonQuery(sql)
        Return True
    End Function
    ''' <summary>
    ''' Removes a user's section mapping together with the page mappings of every worksheet in books
    ''' mapped to that section. Pages go first, because their subquery reads OneNoteTargetSection to
    ''' find the books.
    ''' </summary>
    Public Shared Function DeleteOnenoteTargetSectionId(sectionId As String, usrId As String) As Boolean
        Dim sql As String
        sql = "DELETE FROM ONENOTETARgetPage" + vbCrLf
        sql = sql + "WHERE WORKSHEETID IN (" + vbCrLf
        sql = sql + "Select B.WORKSHEETID" + vbCrLf
        sql = sql + "FROM ONENOTETARgetSection A, FILE B " + vbCrLf
        sql = sql + "WHERE SECTIONID = '{0}'" + vbCrLf
        sql = sql + "AND A.BOOKID = B.BOOKID " + vbCrLf
        sql = sql + "AND A.USRID = '{1}')" + vbCrLf
        sql = String.Format(sql, sectionId, usrId)
        ExecuteNonQuery(sql)
        sql = String.Format("DELETE FROM OneNoteTargetSection  WHERE SectionId ='{0}' AND USRID='{1}'", sectionId, usrId)
        ExecuteNonQuery(sql)
        Return True
    End Function
    ''' <summary>
    ''' Sets the user's target notebook; the plain INSERT also sets CollectionAll to TRUE. If the
    ''' user already has a row, the UsrId key makes SQLite raise error code 19, its constraint
    ''' error, and only the notebook ID is updated, leaving CollectionAll unchanged. Returns the
    ''' affected row count, or the SQLite error code for any other failure.
    ''' </summary>
    Public Shared Function UpdateOnenoteTargetNoteBookId(notebookId As String, usrId As String) As Integer
        Dim sql As String
        Dim retValue As Integer
        sql = String.Format("INSERT INTO OneNoteTargetNotebook (NoteBookId,usrId,COLLECTIONALL)  VALUES( '{0}' ,'{1}','TRUE')",
                            notebookId, usrId)
        Try
            retValue = ExecuteNonQuery(sql)
        Catch e As SQLiteException
            If e.ErrorCode = 19 Then
                sql = String.Format("UPDATE OneNoteTargetNotebook SET NOTEBOOKID = '{0}' WHERE USRID = '{1}'",
                            notebookId, usrId)
                retValue = ExecuteNonQuery(sql)
            Else
                retValue = e.ErrorCode
            End If
        End Try
        Return retValue
    End Function
    ''' <summary>
    ''' Inserts or replaces the page mapping keyed on user, worksheet and notebook.
    ''' </summary>
    Public Shared Function UpdateOnenoteTargetPageId(pageId As String, sheetId As String, notebookId As String, usrId As String) As Boolean
        Dim sql As String
        sql = String.Format("INSERT OR REPLACE INTO OneNoteTargetPage (PageId,WorkSheetId,notebookId ,usrId)  VALUES( '{0}' ,'{1}','{2}','{3}')",
                           pageId, sheetId, notebookId, usrId)
        ExecuteNonQuery(sql)
        Return True
    End Function
    ''' <summary>
    ''' Removes only the mapping for this exact worksheet, user and notebook.
    ''' </summary>
    Public Shared Function DeleteOnenoteTargetPageId(sheetId As String, notebookId As String, usrId As String) As Boolean
        Dim sql As String
        sql = String.Format("DELETE FROM OneNoteTargetPage WHERE WORKSHEETID='{0}' AND USRID='{1}' AND NOTEBOOKID='{2}'", sheetId, usrId, notebookId)
        ExecuteNonQuery(sql)
        Return True
    End Function

    ''' <summary>
    ''' Empties OneNote. Afterwards every query that filters with IN (SELECT UsrId FROM OneNote)
    ''' matches nothing.
    ''' </summary>
    Public Shared Function DeleteOneNoteTable() As Boolean
        Dim sql As String

        'Delete OneNote Table
        sql = "DELETE From OneNote"

        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Each SelectOneNoteTableBy method reads one column of the single OneNote row and returns an
    ''' empty string when no account is stored.
    ''' </summary>
    Public Shared Function SelectOneNoteTableByUsrName() As String
        Dim sql As String = "SELECT UsrName From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("UsrName")
    End Function
    Public Shared Function SelectOneNoteTableByKey() As String
        Dim sql As String = "SELECT Key From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("Key")
    End Function

    Public Shared Function SelectOneNoteTableBySecret() As String
        Dim sql As String = "SELECT Secret From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("Secret")
    End Function

    Public Shared Function SelectOneNoteTableByauthtoken() As String
        Dim sql As String = "SELECT authtoken From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("authtoken")
    End Function

    Public Shared Function SelectOneNoteTableByrefreshtoken() As String
        Dim sql As String = "SELECT refreshtoken From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("refreshtoken")
    End Function

    Public Shared Function SelectOneNoteTableByUsrId() As String
        Dim sql As String = "SELECT UsrId From OneNote"
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)("UsrId").ToString
    End Function

    ''' <summary>
    ''' Returns the section mapped for a book in one notebook for one user, or an empty string when
    ''' there is none.
    ''' </summary>
    Public Shared Function SelectOneNoteTargetSectionId(bookId As String, notebookId As String, usrId As String) As String
        Dim sql As String = String.Format("SELECT SectionId From OneNoteTargetSection WHERE BookId = '{0}' AND usrId = '{1}' AND NotebookId = '{2}'", bookId, usrId, notebookId)
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If
        Return dt(0)("SectionId").ToString
    End Function

    ''' <summary>
    ''' Limited to the account currently stored in OneNote, so notebook rows of other users are not
    ''' returned.
    ''' </summary>
    Public Shared Function SelectOneNoteTargetNoteBookId() As String
        Dim sql As String = String.Format("SELECT NotebookId From OneNoteTargetNotebook WHERE usrId IN (SELECT UsrId FROM Onenote)")
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If
        Return dt(0)("NotebookId").ToString
    End Function

    Public Shared Function SelectOneNoteTargetPageId(sheetId As String, usrId As String, notebookId As String) As String
        Dim sql As String = String.Format("SELECT PageId From OneNoteTargetPage WHERE usrId ='{0}' AND WorkSheetId = '{1}' AND NotebookId = '{2}'", usrId, sheetId, notebookId)
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If
        Return dt(0)("PageId").ToString
    End Function
    ''' <summary>
    ''' Adds a book to a user's source collection; the (UsrId,BookId) key turns a repeat into a
    ''' no-op.
    ''' </summary>
    Public Shared Function InsertOneNoteSrcCollection(usrId As String, bookId As String, notebookId As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("INSERT OR ignore INTO OneNoteSrcCollection (usrId, bookId) Values ('{0}','{1}')", usrId, bookId)
        ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Clears one user's collection; the parameterless overload below clears it for the stored
    ''' account.
    ''' </summary>
    Public Shared Function DeleteOneNoteSrcCollection(usrId As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("Delete FROM OneNoteSrcCollection WHERE usrId = '{0}'", usrId)
        ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' True when the book is in the stored account's collection.
    ''' </summary>
    Public Shared Function SelectOneNoteSrcCollection(bookId As String) As Boolean
        Dim sql As String = ""

        sql = String.Format("SELECT  BOOKID FROM OneNoteSrcCollection WHERE usrId in (select usrId from Onenote) AND BOOKID='{0}'", bookId)
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Returns CollectionAll from the stored account's notebook row, or an empty string when there
    ''' is no such row.
    ''' </summary>
    Public Shared Function SelectOneNoteCollectionAll() As String
        Dim sql As String = ""
        sql = String.Format("SELECT  CollectionAll FROM OneNoteTargetNotebook WHERE usrId in ( select usrId from OneNote) ")
        Dim dt As DataRowCollection = GetDataTable(sql).Rows

        If dt.Count = 0 Then
            Return String.Empty
        End If

        Return dt(0)(0).ToString

    End Function

    ''' <summary>
    ''' Clears the collection of the stored account and returns the number of rows removed.
    ''' </summary>
    Public Shared Function DeleteOneNoteSrcCollection() As Integer
        Dim sql As String = ""


        sql = String.Format("DELETE FROM ONENOTESRCCOLLECTION WHERE USRID IN (SELECT USRID FROM ONENOTE) ")
        Return ExecuteNonQuery(sql)

    End Function
    ''' <summary>
    ''' Adds the book once for each account in OneNote. Unlike the three-argument overload this is a
    ''' plain INSERT, so a book already collected raises a constraint error from ExecuteNonQuery.
    ''' </summary>
    Public Shared Function InsertOneNoteSrcCollection(bookId As String) As Integer
        Dim sql As String = ""

        sql = String.Format("INSERT INTO ONENOTESRCCOLLECTION SELECT USRID, '{0}' FROM ONENOTE ", bookId)
        Return ExecuteNonQuery(sql)
    End Function
    ''' <summary>
    ''' Lists every book outside the BroadCasts, Imports and Conflict folders, with SELECTED set to
    ''' OK when the stored account has collected it and NONE otherwise. DISTINCT applies to name,
    ''' ID, cover and path together, so a book stored under several paths appears once per path.
    ''' </summary>
    Public Shared Function SelectOneNoteSrcCollectionCheck() As DataTable
        Dim sql As String = ""

        sql = "SELECT BOOKNAME, BOOKID,ifnull(A.COVERIDX,0) COVERIDX,FILEPATH , " + vbCrLf
        sql = sql + "IFNULL((SELECT 'OK' FROM ONENoteSrcCollection B WHERE A.BOOKID = B.BOOKID " + vbCrLf
        sql = sql + "AND USRID IN (SELECT USRID FROM ONENOTE )),'NONE') SELECTED" + vbCrLf
        sql = sql + "        FROM " + vbCrLf
        sql = sql + "( " + vbCrLf
        sql = sql + "SELECT DISTINCT BOOKNAME, BOOKID,ifnull(BOOKCOVERIDX,0) COVERIDX,FILEPATH " + vbCrLf
        sql = sql + "        FROM FILE " + vbCrLf
        sql = sql + " WHERE FILEPATH NOT LIKE '\BroadCasts\%'  AND FILEPATH NOT LIKE '\Imports\%' AND FILEPATH NOT LIKE '\Conflict\%'  " + vbCrLf
        sql = sql + ") A"

        Return GetDataTable(sql)


    End Function
    ''' <summary>
    ''' Finds worksheets not yet sent. With bAll set it takes every book outside the excluded
    ''' folders; otherwise only books in the stored account's collection. A worksheet is left out if
    ''' that account already has a target page for it in notebookId, or a send-save record for it.
    ''' String.Format fills the {0} placeholder with notebookId at the end.
    ''' </summary>
    Public Shared Function SelectOnenoteCollectionToLoad(bAll As Boolean, notebookId As String) As DataTable
        Dim sql As String = ""
        sql = "select ff.bookid, ff.worksheetid " + vbCrLf
        sql = sql + "from" + vbCrLf
        sql = sql + "(" + vbCrLf
        sql = sql + "select distinct bookid,worksheetid  " + vbCrLf
        sql = sql + "from file" + vbCrLf
        If bAll Then
            sql = sql + " WHERE FILEPATH NOT LIKE '\BroadCasts\%'  AND FILEPATH NOT LIKE '\Imports\%' AND FILEPATH NOT LIKE '\Conflict\%' " + vbCrLf
        Else
            sql = sql + "where bookid" + vbCrLf
            sql = sql + "in (select bookid from onenotesrcCollection a, onenote b " + vbCrLf
            sql = sql + "where a.usrid = b.usrid ) " + vbCrLf
            sql = sql + "AND FILEPATH NOT LIKE '\BroadCasts\%'  AND FILEPATH NOT LIKE '\Imports\%'  AND FILEPATH NOT LIKE '\Conflict\%' " + vbCrLf
        End If
        sql = sql + ") ff" + vbCrLf

        sql = sql + "where not exists (select 'x'" + vbCrLf
        sql = sql + "from onenotetargetPage a" + vbCrLf
        sql = sql + "where a.worksheetid = ff.worksheetid" + vbCrLf
        sql = sql + "and a.notebookId = '{0}'" + vbCrLf
        sql = sql + "and a.usrid in (select usrid from onenote ) )" + vbCrLf
        sql = sql + "and " + vbCrLf
        sql = sql + "not exists (select 'x'" + vbCrLf
        sql = sql + "from onenotesendSave b" + vbCrLf
        sql = sql + "        where b.worksheetid = ff.worksheetid" + vbCrLf
        sql = sql + "and b.usrid in (select usrid from onenote ) )"
        sql = String.Format(sql, notebookId)

        Return GetDataTable(sql)
    End Function
    ''' <summary>
    ''' Counts the books the stored account has collected; a failed or empty query counts as 0.
    ''' </summary>
    Public Shared Function SelectOneNoteSrcCollectionCnt() As Integer
        Dim sql As String = ""

        sql = "SELECT COUNT(*) CNT FROM ONENoteSrcCollection WHERE USRID IN (SELECT USRID FROM ONENOTE) "

        Dim dt As DataTable = GetDataTable(sql)
        If dt Is Nothing Then
            Return 0
        End If
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        Return CInt(dt.Rows(0)("CNT").ToString)

    End Function
    ''' <summary>
    ''' Sets CollectionAll for the stored account and returns the number of rows changed.
    ''' </summary>
    Public Shared Function UpdateOnenoteCollectionAll(updStr As String) As Integer
        Dim sql As String = ""

        sql = String.Format("UPDATE OneNoteTargetNotebook Set COLLECTIONALL = '{0}' WHERE USRID IN (SELECT USRID FROM ONENOTE) ", updStr)
        Return ExecuteNonQuery(sql)
    End Function

    ''' <summary>
    ''' Records a worksheet as sent or saved for a user; bookType is written as quoted text.
    ''' </summary>
    Public Shared Function InsertOnenoteSendSave(usrId As String, bookId As String, workSheetId As String, sendFlag As String, bookType As Integer) As Integer
        Dim sql As String = ""

        sql = String.Format("INSERT OR IGNORE INTO ONENOTESENDSAVE(USRID,BOOKID,WORKSHEETID,SendFlag,BookType) VALUES ('{0}','{1}','{2}','{3}','{4}') ", usrId, bookId, workSheetId, sendFlag, bookType)

        Return ExecuteNonQuery(sql)

    End Function
    ''' <summary>
    ''' ifnull reports BookType as 0 for rows stored before AddOnenoteSendSaveBookType added the
    ''' column.
    ''' </summary>
    Public Shared Function SelectOnenoteSendSave(usrId As String) As DataTable
        Dim dt As DataTable
        Dim sql As String = ""

        sql = String.Format("SELECT BOOKID,WORKSHEETID,SendFlag,ifnull(BookType,'{1}') BookType FROM ONENOTESENDSAVE WHERE USRID = '{0}'", usrId, 0)

        dt = GetDataTable(sql)

        Return dt
    End Function
    ''' <summary>
    ''' Removes every send-save record of one user and returns the count removed.
    ''' </summary>
    Public Shared Function DeleteOneNoteSendSave(usrId As String) As Integer
        Dim sql As String = ""

        sql = String.Format("Delete From OneNoteSendSave WHERE UsrId ='{0}'", usrId)
        Return ExecuteNonQuery(sql)

    End Function
    ''' <summary>
    ''' Remembers the last page opened in a book. The first time it inserts a row; after that it
    ''' updates the page, name and time. Updated comes from datetime('now'), a UTC text timestamp
    ''' whose text order matches time order, which GetLastOpenBookInfo relies on.
    ''' </summary>
    Public Shared Function InsertBookOpen(bookId As Long, bookName As String, pageNo As Integer) As Boolean
        Dim dt As DataTable = GetDataTable("SELECT pageNo From BookOpenInfo WHERE BookId = """ + bookId.ToString + """")
        Dim sql As String = ""
        If dt.Rows.Count = 0 Then
            sql = "INSERT OR ignore INTO BookOpenInfo (bookId,bookName,pageNo,Updated) VALUES (""" + bookId.ToString + """,""" + bookName.Replace("""", """""") + """, """ + _
                pageNo.ToString + """,datetime('now'))"

        Else
            sql = "UPDATE BookOpenInfo SET pageNo = """ + pageNo.ToString + """ , bookName = """ + bookName.Replace("""", """""") + """ , updated = datetime('now') WHERE BookId = """ + bookId.ToString + """"

        End If
        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Returns the stored page for the book, or -1 when the book was never opened.
    ''' </summary>
    Public Shared Function GetLastOpenPage(bookId As Long) As Integer
        Dim dt As DataTable = GetDataTable("SELECT pageNo From BookOpenInfo WHERE BookId = """ + bookId.ToString + """")
        Dim sql As String = ""
        If dt.Rows.Count = 0 Then
            Return -1
        Else
            Return dt.Rows(0)("pageNo")
        End If

    End Function

    ''' <summary>
    ''' LIMIT 0,1 keeps only the row updated most recently. When no book was ever opened it returns
    ''' Nothing instead of an empty table.
    ''' </summary>
    Public Shared Function GetLastOpenBookInfo() As DataTable
        Dim dt As DataTable = GetDataTable("SELECT * From BookOpenInfo Order by Updated desc limit 0,1")
        Dim sql As String = ""
        If dt.Rows.Count = 0 Then
            Return Nothing
        Else
            Return dt
        End If

    End Function


    ''' <summary>
    ''' Forgets the open position of one book.
    ''' </summary>
    Public Shared Function DeleteBookOpenInfoTableToBookID(BookID As String) As Boolean

        Dim sql As String = "DELETE From BookOpenInfo WHERE BookId = """ + BookID + """"
        ExecuteNonQuery(sql)

        Return True
    End Function
    ''' <summary>
    ''' Adds a Version row holding the given text.
    ''' </summary>
    Public Shared Function InsertEquilproVesrion(sVersion As String)

        Dim sql As String = String.Empty

        Dim reader As DataTable = GetDataTable(String.Format("SELECT DISTINCT * From Version WHERE Version = ""{0}""", sVersion))

        sql = String.Format("INSERT INTO Version (Version) VALUES (""{0}"")", sVersion)
        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Stores a book's cover version unless version 2 is already recorded. Existing rows are
    ''' deleted and the new value inserted, so a book at 1 moved to 2 returns True, and any later
    ''' call returns False without a change. A stored value that is not an integer makes
    ''' Integer.Parse throw.
    ''' </summary>
    Public Shared Function InsertCoverVersion(sBookID As String, sCoverVersion As String) As Boolean

        Dim sql As String = String.Empty
        Dim dt As DataTable
        dt = GetDataTable(String.Format("SELECT DISTINCT * From CoverVersion WHERE BOOKID = ""{0}""", sBookID))

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each row As DataRow In dt.Rows
                If Integer.Parse(row("CoverVersion").ToString) = 2 Then Return False
                row("CoverVersion") = "2"
            Next
            DeleteCoverVersionWithBookID(sBookID)

        End If

        sql = String.Format("INSERT INTO CoverVersion (BOOKID, CoverVersion) VALUES (""{0}"", ""{1}"")", sBookID, sCoverVersion)
        ExecuteNonQuery(sql)

        Return True
    End Function


    ''' <summary>
    ''' A book with no stored row reports version 1.
    ''' </summary>
    Public Shared Function SelectCoverVersionWithBookID(sBookID As String) As String

        Dim reader As DataTable
        Dim sql As String = String.Format("SELECT * From CoverVersion WHERE BOOKID = ""{0}""", sBookID)

        reader = GetDataTable(sql)
        If reader IsNot Nothing AndAlso reader.Rows.Count > 0 Then
            Return reader.Rows(0)("CoverVersion").ToString
        End If
        Return "1"
    End Function
    Public Shared Sub DeleteCoverVersionWithBookID(sBookID As String)

        Dim sql As String = String.Format("DELETE From CoverVersion WHERE BOOKID = ""{0}""", sBookID)
        ExecuteNonQuery(sql)

    End Sub
    ''' <summary>
    ''' Registers an imported file for a worksheet once. When the (FileName, WorkSheetID) pair is
    ''' new, it adds a DIImportFile row and a File row under \Imports\ named after the notebook plus
    ''' .lol2, with revision 0, every flag False and a worksheet title from PSMGetString. An
    ''' existing pair changes nothing, and the result is True either way.
    ''' </summary>
    Public Shared Function InsertDIImportFile(sNoteBook As String, sFile As String, workSheetID As String, bookID As String, bookName As String) As Boolean
        Dim sql As String = String.Empty
        Dim reader As DataTable
        reader = GetDataTable(String.Format("SELECT  * From DIImportFile WHERE FileName = '{0}' and WorkSheetID = '{1}'", EscapeQuote(sFile), workSheetID))

        If reader Is Nothing OrElse reader.Rows.Count <= 0 Then
            sql = String.Format("INSERT INTO DIImportFile (Notebook, WorkSheetID, FileName) VALUES (""{0}"", ""{1}"", ""{2}"")", sNoteBook, workSheetID, sFile)
            ExecuteNonQuery(sql)
            InsertFileTable("\Imports\" & sNoteBook & ".lol2", 0, bookID, workSheetID, "0", "False", bookName, "0", "False", PSMGetString(1135), "False", "False")
        End If


        Return True
    End Function
    ''' <summary>
    ''' Prunes import rows whose worksheet is gone from File before answering, so results only name
    ''' worksheets that still exist. The notebook lookup below does the same.
    ''' </summary>
    Public Shared Function SelectDIImportFileTableWithFileName(sFile As String) As DataTable

        DeleteDIIMportFileNotExistsFile()
        Dim sql As String


        sql = String.Format("SELECT * From DIImportFile WHERE FileName = ""{0}""", sFile)

        Return GetDataTable(sql)
    End Function

    Public Shared Function SelectDIImportFileTableWithNoteBook(sNoteBook As String) As DataTable

        DeleteDIIMportFileNotExistsFile()
        Dim sql As String


        sql = String.Format("SELECT * From DIImportFile WHERE Notebook = ""{0}""", sNoteBook)

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' True when the pruned lookup finds any import under that notebook name.
    ''' </summary>
    Public Shared Function IsExistDINoteBook(sNoteBook As String) As Boolean
        Dim reader As DataTable = SelectDIImportFileTableWithNoteBook(sNoteBook)

        If reader.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deletes the File rows of every imported worksheet before clearing DIImportFile, because the
    ''' File delete finds those worksheets through DIImportFile.
    ''' </summary>
    Public Shared Function DeleteDIImportFileTable() As Boolean
        Dim sql As String
        sql = "DELETE From File WHERE WORKSHEETID IN (SELECT WORKSHEETID FROM DIIMPORTFILE)"
        ExecuteNonQuery(sql)
        sql = "DELETE From DIImportFile"
        ExecuteNonQuery(sql)
    End Function

    ''' <summary>
    ''' The notebook name is the file name without folder or extension, so C:\in\Report.pdf targets
    ''' the notebook Report. File rows go first, for the same reason as in DeleteDIImportFileTable.
    ''' </summary>
    Public Shared Function DeleteDIImportFileTableWithFileName(sFile As String) As Boolean
        Dim sql As String
        Dim sFileName As String = EscapeQuote(Path.GetFileNameWithoutExtension(sFile))
        sql = String.Format("DELETE From File WHERE WORKSHEETID IN (SELECT WORKSHEETID FROM DIIMPORTFILE WHERE NOTEBOOK ='{0}')", sFileName)
        ExecuteNonQuery(sql)
        sql = String.Format("DELETE From DIImportFile WHERE Notebook = '{0}'", sFileName)
        ExecuteNonQuery(sql)
    End Function

    ''' <summary>
    ''' Removes the import record, then every row for the worksheet through
    ''' DeleteFileTableByWorksheetID.
    ''' </summary>
    Public Shared Function DeleteDIImportFileTableWithWorkSheet(sWorkSheetID As String) As Boolean
        Dim sql As String


        sql = String.Format("DELETE From DIImportFile WHERE WorkSheetID = ""{0}""", sWorkSheetID)
        ExecuteNonQuery(sql)
        DeleteFileTableByWorksheetID(sWorkSheetID)
    End Function

    ''' <summary>
    ''' Drops import rows whose worksheet no longer has a File row.
    ''' </summary>
    Public Shared Function DeleteDIIMportFileNotExistsFile() As Boolean
        Dim sql As String

        sql = String.Format("DELETE From DIImportFile  WHERE WORKSHEETID NOT IN (SELECT WORKSHEETID FROM FILE)")
        ExecuteNonQuery(sql)
    End Function


    ''' <summary>
    ''' Rewrites the StreamMember and StreamMaster rows stored under one fixed host string to the
    ''' host string that the key migrations assign.
    ''' </summary>
    Public Shared Function UpdateOldMeetingData()

        Dim sql As String = String.Empty
        sql = String.Format("Update StreamMember set ip = 'confhost.example' Where ip ='oldhost.example'")
        ExecuteNonQuery(sql)
        sql = String.Format("Update StreamMaster set ip = 'confhost.example' Where ip ='oldhost.example'")
        ExecuteNonQuery(sql)


        Return True
    End Function


    ''' <summary>
    ''' Returns lastSeq for a stream code under the domain that GetLoginDomain gives for nJoinType,
    ''' or 0 when none is stored.
    ''' </summary>
    Public Shared Function SelectStreamLastSeq(code As String, nJoinType As Int32) As Integer
        Dim reader As DataTable
        Dim sql As String = String.Empty
        Dim result As Integer


        sql = String.Format("SELECT lastSeq FROM STREAMMASTER WHERE CODE='{0}' AND ip = '{1}'", code, GetLoginDomain(nJoinType))
        reader = GetDataTable(sql)


        If reader IsNot Nothing AndAlso reader.Rows.Count > 0 Then

            result = reader.Rows(0)("lastSeq")
            Return result
        End If

        Return result
    End Function

    ''' <summary>
    ''' Inserts or replaces the sequence; the (code,ip) key makes the replace overwrite the earlier
    ''' value.
    ''' </summary>
    Public Shared Function InsertStreamingMaster(code As String, lastSeq As Integer, nJoinType As Int32) As Boolean
        Dim sql As String = String.Empty


        sql = String.Format("INSERT OR REPLACE INTO StreamMaster (code,lastSeq,ip) VALUES ('{0}', '{1}','{2}')", code, lastSeq, GetLoginDomain(nJoinType))
        ExecuteNonQuery(sql)

        Return True
    End Function


    ''' <summary>
    ''' Removes all members of the stream except userId, within the same domain.
    ''' </summary>
    Public Shared Function DeleteStreamingMemberExceptMe(userId As String, code As String, nJoinType As Int32) As Boolean
        Dim sql As String = String.Empty

        sql = String.Format("Delete From StreamMember Where code = '{0}' And userId <> '{1}' AND ip = '{2}'", code, userId, GetLoginDomain(nJoinType))
        ExecuteNonQuery(sql)

        Return True
    End Function


    ''' <summary>
    ''' Removes one member of the stream within the domain.
    ''' </summary>
    Public Shared Function DeleteStreamingMember(userId As String, code As String, nJoinType As Int32) As Boolean
        Dim sql As String = String.Empty

        sql = String.Format("Delete From StreamMember Where code = '{0}' And userId = '{1}' AND ip='{2}'", code, userId, GetLoginDomain(nJoinType))
        ExecuteNonQuery(sql)

        Return True
    End Function


    ''' <summary>
    ''' Inserts or replaces a member keyed on (code,userId,ip); only userName has its quotes
    ''' doubled.
    ''' </summary>
    Public Shared Function InsertStreamingMember(userId As String, code As String, BookID As String, userName As String, UserType As String, userImgPath As String, nJoinType As Int32) As Boolean
        Dim sql As String = String.Empty
        userName = userName.Replace("'", "''")
        sql = String.Format("INSERT OR REPLACE INTO StreamMember (BookID, code,userId,userName,userType,userImgPath,ip) VALUES ('{0}', '{1}', '{2}','{3}','{4}','{5}','{6}')", BookID, code, userId, userName, UserType, userImgPath, GetLoginDomain(nJoinType))
        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' The columns are renamed to usrid, usrname, usrtype and usrimgpath, and callers read them by
    ''' those names.
    ''' </summary>
    Public Shared Function SelectStreamingMember(code As String, nJoinType As Int32) As DataTable
        Dim sql As String = String.Empty


        sql = String.Format("SELECT userId usrid,userName usrname,userType usrtype,userImgPath  usrimgpath FROM STREAMMEMBER WHERE CODE='{0}' AND IP ='{1}'", code, GetLoginDomain(nJoinType))

        Return GetDataTable(sql)
    End Function
    ''' <summary>
    ''' Same aliases as SelectStreamingMember, for a single user.
    ''' </summary>
    Public Shared Function SelectStreamingMemberInfo(code As String, nJoinType As Int32, usrId As String) As DataTable
        Dim sql As String = String.Empty


        sql = String.Format("SELECT userName usrname,userType usrtype,userImgPath  usrimgpath FROM STREAMMEMBER WHERE CODE='{0}' AND IP ='{1}' AND USERID = '{2}'", code, GetLoginDomain(nJoinType), usrId)

        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Returns the member whose userType is O; if there are several, the first row SQLite yields.
    ''' </summary>
    Public Shared Function SelectStreamingHostMemberId(code As String, nJoinType As Int32) As String
        Dim reader As DataTable
        Dim sql As String = String.Empty


        sql = String.Format("SELECT userId usrid  FROM STREAMMEMBER WHERE CODE='{0}' AND IP ='{1}' and userType ='O'", code, GetLoginDomain(nJoinType))
        reader = GetDataTable(sql)
        If reader.Rows.Count > 0 Then
            Return reader.Rows(0)("usrid")
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Stores a session cookie. If the same user, code and domain are already stored, it returns
    ''' False without writing. A code that begins with 0 first removes every session for the domain.
    ''' sCode must not be empty, because Substring(0, 1) throws otherwise.
    ''' </summary>
    Public Shared Function InsertStreaming(sUsrId As String, sCode As String, sCookie As String, nJoinType As Int32) As Boolean
        Dim sql As String = String.Empty

        Dim reader As DataTable = GetDataTable(String.Format("SELECT DISTINCT * From Streaming WHERE userid = '{0}' and ip = '{1}' and code = '{2}'", sUsrId, GetLoginDomain(nJoinType), sCode))

        If reader IsNot Nothing AndAlso reader.Rows.Count > 0 Then
            Return False
        End If
        If sCode.Substring(0, 1) = "0" Then
            sql = String.Format("Delete From Streaming WHERE ip ='{0}'", GetLoginDomain(nJoinType))
            ExecuteNonQuery(sql)
        End If
        sql = String.Format("INSERT INTO Streaming (userid, code, cookie,ip) VALUES ('{0}', '{1}', '{2}','{3}')", sUsrId, sCode, sCookie, GetLoginDomain(nJoinType))
        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Returns the cookie for the user, code and domain, or an empty string when none is stored.
    ''' </summary>
    Public Shared Function GetStreamingCookie(sUsrId As String, sCode As String, nJoinType As Int32) As String
        Dim reader As DataTable
        Dim sql As String = String.Format("SELECT * From Streaming WHERE userid = '{0}' AND code = '{1}' AND ip='{2}'", sUsrId, sCode, GetLoginDomain(nJoinType))

        reader = GetDataTable(sql)
        If reader.Rows.Count > 0 Then
            Return reader.Rows(0)("cookie")
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns a code stored for the domain. With several rows it is the first one SQLite yields,
    ''' since the query has no ORDER BY.
    ''' </summary>
    Public Shared Function GetStreamingLastCode(ip As String) As String
        Dim reader As DataTable
        Dim sql As String = String.Format("SELECT code From Streaming WHERE ip = '{0}'", ip)

        reader = GetDataTable(sql)
        If reader.Rows.Count > 0 Then
            Return reader.Rows(0)("code")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Queues a pending delete. For a whole book, earlier queued entries for the book's worksheets
    ''' are removed first, so the single book entry replaces them. For a single worksheet, it
    ''' returns False if that worksheet is already queued. bBook is stored as the text True or
    ''' False.
    ''' </summary>
    Public Shared Function InsertDeleteSyncFile(sBookId As String, sWorkSheetId As String, bBook As Boolean) As Boolean

        Dim sql As String = String.Empty

        Dim reader As DataTable
        reader = GetDataTable(String.Format("SELECT DISTINCT * From DeleteSyncFile WHERE BookID = ""{0}""", sBookId))
        If reader IsNot Nothing Then
            If bBook Then
                For Each row As DataRow In reader.Rows
                    RemoveDeleteSyncFileWithWorkSheet(row("WorkSheetID"))
                Next
            Else
                For Each row As DataRow In reader.Rows
                    If row("WorkSheetID").Equals(sWorkSheetId) Then
                        Return False
                    End If
                Next
            End If
        End If

        sql = String.Format("INSERT INTO DeleteSyncFile (BookID, WorkSheetID, IsBook) VALUES (""{0}"", ""{1}"", ""{2}"")", sBookId, sWorkSheetId, bBook)

        ExecuteNonQuery(sql)

        Return True
    End Function

    ''' <summary>
    ''' Empties the whole delete queue.
    ''' </summary>
    Public Shared Function RemoveDeleteSyncFile() As Boolean
        Dim sql As String = String.Format("DELETE From DeleteSyncFile")
        ExecuteNonQuery(sql)
    End Function

    ''' <summary>
    ''' Removes the queued entries of one worksheet; InsertDeleteSyncFile calls it when a whole book
    ''' is queued.
    ''' </summary>
    Public Shared Function RemoveDeleteSyncFileWithWorkSheet(sWorkSheetID As String) As Boolean
        Dim sql As String = String.Format("DELETE From DeleteSyncFile WHERE WorkSheetID = ""{0}""", sWorkSheetID)
        ExecuteNonQuery(sql)
    End Function

    ''' <summary>
    ''' Returns the whole delete queue.
    ''' </summary>
    Public Shared Function GetDeleteSyncFiles() As DataTable
        Return GetDataTable(String.Format("SELECT * From DeleteSyncFile"))
    End Function
    ''' <summary>
    ''' These three methods run through GetDataTable, which executes writes as well as reads; the
    ''' DELETE and INSERT variants return a table with no rows.
    ''' </summary>
    Public Shared Function SelectDeleteCacheBook() As DataTable
        Dim sql As String = String.Format("SELECT bookId from DeleteCacheBook")
        Return GetDataTable(sql)
    End Function

    Public Shared Function DeleteDeleteCacheBook() As DataTable
        Dim sql As String = String.Format("Delete From DeleteCacheBook")
        Return GetDataTable(sql)
    End Function

    Public Shared Function InsertDeleteCacheBook(bookId As String) As DataTable
        Dim sql As String = String.Format("INSERT INTO DeleteCacheBook VALUES('{0}')", bookId)
        Return GetDataTable(sql)
    End Function

    ''' <summary>
    ''' Doubles single quotes for values placed inside single-quoted SQL literals, so it's becomes
    ''' it''s. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeQuote(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
End Class
