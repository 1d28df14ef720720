' Declares the options form's shared state: links to the ground form and MDI parent, paired
' original and current values for gesture, pen and threshold settings, Evernote and OneNote target
' lists, board-thumbnail drawing and mouse state, and two sets of paper-size display labels.
#Region "参照"

Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports EvernoteSDK
Imports System.Net.Json
Imports System.Drawing.Imaging

#End Region

Partial Public Class frmOption

#Region "変数"
    Private bChangeLanguage As Boolean

    Public frmGr As frmGround
    Public frmMDI As MDIParent1forWPF

    Private originCircleClockwise As Integer
    Private originCircleCounterClockwise As Integer
    Private originComboDoubleClick As Integer

    ''' <summary>
    ''' Pen position margin and pen delay each have an origin field and a current field, the same
    ''' pairing used by originThreshold and ChangeThreshold further down.
    ''' </summary>
    Private originPenPosMargin As Integer
    Private originPenDelay As Integer
    Private CurrentPenPosMargin As Integer
    Private CurrentPenDelay As Integer

    Private notebooklist As List(Of ENNotebook)

    Public m_Caller As String
    'ShowAudioSettingForm
    Private bAudioMode As Byte
    ''' <summary>
    ''' Like the mode above, the volume is a Byte, so it can only hold 0 through 255.
    ''' </summary>
    Private bAudioVolume As Byte

    'ShowOnenoteSyncSettingForm
    Private OnenoteTargetList As ArrayList ' It will have Notebook Id + name

#Region "Board Thumbnail"
    Public m_GrMain As System.Drawing.Graphics
    Private renderIdx As Integer
    Private renderIdxSave As Integer
    Private m_pRec As _pen_rec
    Private m_Stroke As CPNFStroke
    Private m_bDrag As Boolean
    Private m_bMouseDown As Boolean
    ''' <summary>
    ''' The mouse-down, mouse-up and mouse-move points are PointF, so thumbnail tracking keeps
    ''' floating-point coordinates rather than whole pixels.
    ''' </summary>
    Private m_ptMouseDown As PointF
    Private m_ptMouseUp As PointF
    Private m_ptMouseMove As PointF
#End Region


    Public originThreshold As Integer
    Public ChangeThreshold As Integer

    ''' <summary>
    ''' The America labels give paper sizes in inches, while the Other labels below give the same
    ''' papers in millimetres.
    ''' </summary>
    Private Const Letter_America As String = "Letter (8.5 x 11 in)"
    Private Const A4_America As String = "A4 (8.3 x 11.7 in)"
    Private Const A5_America As String = "A5 (5.8 x 8.3 in)"
    Private Const B5_America As String = "B5 (6.9 x 9.8 in)"
    Private Const B6_America As String = "B6 (4.9 x 6.9 in)"
    Private Const FT6X4_America As String = "6' x 4' (1.8m x 1.2m)"
    Private Const FT6X5_America As String = "6' x 5' (1.8m x 1.5m)"
    Private Const FT8X4_America As String = "8' x 4' (2.4m x 1.2m)"
    Private Const FT8X5_America As String = "8' x 5' (2.4m x 1.5m)"
    Private Const FT3X5_America As String = "3' x 5' (0.9m x 1.5m)"
    Private Const FT3X6_America As String = "3' x 6' (0.9m x 1.8m)"
    Private Const FT4X6_America As String = "4' x 6' (1.2m x 1.8m)"

    Private Const Letter_Other As String = "Letter (213 x 279 mm)"
    Private Const A4_Other As String = "A4 (210 x 297 mm)"
    Private Const A5_Other As String = "A5 (148 x 210 mm)"
    Private Const B5_Other As String = "B5 (176 x 250 mm)"
    Private Const B6_Other As String = "B6 (125 x 176 mm)"
    ''' <summary>
    ''' The board-size labels match the America set character for character, so only the paper
    ''' labels differ between the two sets.
    ''' </summary>
    Private Const FT6X4_Other As String = "6' x 4' (1.8m x 1.2m)"
    Private Const FT6X5_Other As String = "6' x 5' (1.8m x 1.5m)"
    Private Const FT8X4_Other As String = "8' x 4' (2.4m x 1.2m)"
    Private Const FT8X5_Other As String = "8' x 5' (2.4m x 1.5m)"
    Private Const FT3X5_Other As String = "3' x 5' (0.9m x 1.5m)"
    Private Const FT3X6_Other As String = "3' x 6' (0.9m x 1.8m)"
    Private Const FT4X6_Other As String = "4' x 6' (1.2m x 1.8m)"

    ''' <summary>
    ''' frmSyncFileList mode for the OneNote source books (1 is Dropbox, 2 is Evernote).
    ''' </summary>
    Private Const TOG_OPTION_ONENOTE_SRC_COLLCNT As Integer = 3

    Public bRestart As Boolean
    Public bFirmUpdate As Boolean
#End Region

End Class
