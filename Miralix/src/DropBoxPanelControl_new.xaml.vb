Partial Public Class DropBoxPanelControl

    Inherits System.Windows.Controls.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Every control field is declared Friend WithEvents, so any method in the class can attach
    ''' handlers to it with a Handles clause. Assigning a new instance to one of these fields moves
    ''' those handlers to the new instance, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents btnNewCollection As System.Windows.Controls.Button
    Friend WithEvents btnDeleteCollection As System.Windows.Controls.Button
    Friend WithEvents btnExpand As System.Windows.Controls.Button
    Friend WithEvents btnExpandImage As System.Windows.Controls.Image
    Friend WithEvents NoteBookPanelMiddle As System.Windows.Controls.Grid
    ''' <summary>
    ''' CollectionArrow, ImportsArrow and BroadCastArrow are ToggleButtons, so each keeps its own
    ''' checked state. Their IsChecked value is a nullable Boolean that may be True, False or
    ''' Nothing.
    ''' </summary>
    Friend WithEvents CollectionArrow As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents lblCollectionTitle As System.Windows.Controls.Label
    Friend WithEvents NoteBookFileCount As System.Windows.Controls.TextBlock
    Friend WithEvents NoteBookPanelTreeView As System.Windows.Controls.Grid
    Friend WithEvents DIImports As System.Windows.Controls.Grid
    Friend WithEvents ImportLabelGrid As System.Windows.Controls.Grid
    Friend WithEvents ImportsArrow As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents lblImportTitle As System.Windows.Controls.Label
    Friend WithEvents ImportFileCount As System.Windows.Controls.TextBlock
    Friend WithEvents DINewNotes As System.Windows.Controls.Grid
    Friend WithEvents ImportLoadingBar As System.Windows.Controls.Image
    Friend WithEvents DINewNotesCount As System.Windows.Controls.Label
    Friend WithEvents DINewNoteLabel As System.Windows.Controls.Label
    ''' <summary>
    ''' Start, pause and cancel are separate ToggleButtons rather than a grouped set, so WPF does
    ''' not uncheck one when another is checked.
    ''' </summary>
    Friend WithEvents btnImports As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnImports_Stop As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents btnImports_Cancel As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents ImportNoteGrid As System.Windows.Controls.Grid
    ''' <summary>
    ''' ImportFileList and BroadCastList share the FilePathTreeViewControl type, so a change to that
    ''' control affects both the import and broadcast lists.
    ''' </summary>
    Friend WithEvents ImportFileList As Global.Miralix.FilePathTreeViewControl
    Friend WithEvents BroadcastsMainGrid As System.Windows.Controls.Grid
    Friend WithEvents BroadCastLabelGrid As System.Windows.Controls.Grid
    Friend WithEvents BroadCastArrow As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents lblBroadCastsTitle As System.Windows.Controls.Label
    Friend WithEvents BroadFileCount As System.Windows.Controls.TextBlock
    Friend WithEvents BroadcastGrid As System.Windows.Controls.Grid
    Friend WithEvents BroadCastList As Global.Miralix.FilePathTreeViewControl

    ''' <summary>
    ''' A plain Boolean field, so it starts as False for each new instance of the control.
    ''' </summary>
    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Members take the implicit values 0 to 3 in declaration order (Convert = 0, Modify = 3).
    ''' Inserting or reordering members changes the number behind any state stored as an integer.
    ''' </summary>
    Public Enum DownLoadState

        ''' <summary>
        ''' Being nested, the enum is named DropBoxPanelControl.DownLoadState outside this class. A
        ''' DownLoadState variable that is never assigned holds Convert, the zero value.
        ''' </summary>
        Convert
        NewFile
        Conflict
        Modify

    End Enum


End Class
