' Keeps the paper and board sizes, the saved manual rectangles, and the per-group default work
' area types. It turns a work area type into a calibration rectangle and back again, and decides
' whether a chosen area can be compared with the current default. The flow runs from a
' WorkAreaType through GetWorkAreaRect to a Rectangle. SetCaliWorkArea may then grow that
' Rectangle by WHITE_SPACE before passing its corners to SetCalibration_Top, SetCalibration_Bottom
' and SetCalibration_End, in that order. Most choices depend on shared globals: ObvanorModelCode,
' ObvanorModelCodeLast, CURRENT_MARKER_DIRECT and SmartMakerStationPosition. The same call can
' give different results when these change.
Imports System.Security.Cryptography
Imports Evernote.EDAM.Type
Imports System.Xml.Serialization

Module Module_Canvas
    ''' <summary>
    ''' The branches here test for the values 2 and 3 together and for 1 and 4 together. The default
    ''' lookups treat any other value, including the initial 0, like 2 and 3.
    ''' WORKAREA_RECT_MANUAL_LAST treats any other value like 1 and 4.
    ''' </summary>
    Public CURRENT_MARKER_DIRECT As Integer

    ''' <summary>
    ''' Only its Width and Height are read in this module, by GetWorkAreaCurrentSize for MANUAL.
    ''' </summary>
    Public WORKAREA_RECT_CURRENT As Rectangle

    ''' <summary>
    ''' SetCaliWorkArea sets this to the rectangle it was given, before any white space is added.
    ''' </summary>
    Public WORKAREA_RECT_CALIB_WS_OFF As Rectangle

    ''' <summary>
    ''' These are the three slots behind WORKAREA_RECT_MANUAL_LAST. Which one is read or written
    ''' depends on ObvanorModelCodeLast and CURRENT_MARKER_DIRECT at the time of the call.
    ''' </summary>
    Public WORKAREA_RECT_MANUAL_LAST_V As Rectangle
    Public WORKAREA_RECT_MANUAL_LAST_H As Rectangle
    Public WORKAREA_RECT_MANUAL_LAST_PEN As Rectangle

    ' The writing area of each paper and board, in the receiver's units of 0.1 mm from its top-left
    ' corner: the sizes that Options lists for them (the flip chart is 70 x 100 cm).
    Public Cali_LETTER As New Rectangle(0, 0, 2160, 2790)
    Public Cali_A4 As New Rectangle(0, 0, 2100, 2970)
    Public Cali_A5 As New Rectangle(0, 0, 1480, 2100)
    Public Cali_B5 As New Rectangle(0, 0, 1760, 2500)
    Public Cali_B6 As New Rectangle(0, 0, 1250, 1760)
    Public Cali_FT_6X4 As New Rectangle(0, 0, 18290, 12190)
    Public Cali_FT_6X5 As New Rectangle(0, 0, 18290, 15240)
    Public Cali_FT_8X4 As New Rectangle(0, 0, 24380, 12190)
    Public Cali_FT_8X5 As New Rectangle(0, 0, 24380, 15240)
    Public Cali_Flip_7X10 As New Rectangle(0, 0, 7000, 10000)

    ''' <summary>
    ''' The TFT rectangles equal the BFT rectangles below, field for field.
    ''' </summary>
    Public Cali_TFT_3X5 As New Rectangle(0, 0, 9140, 15240)
    Public Cali_TFT_3X6 As New Rectangle(0, 0, 9140, 18290)
    Public Cali_TFT_4X6 As New Rectangle(0, 0, 12190, 18290)

    ''' <summary>
    ''' Because these equal the TFT rectangles and GetWorkAreaType tests TFT first, GetWorkAreaType
    ''' returns the TFT type for any of these rectangles.
    ''' </summary>
    Public Cali_BFT_3X5 As New Rectangle(0, 0, 9140, 15240)
    Public Cali_BFT_3X6 As New Rectangle(0, 0, 9140, 18290)
    Public Cali_BFT_4X6 As New Rectangle(0, 0, 12190, 18290)

    ''' <summary>
    ''' The function returns True when workArea belongs to a different group than the stored
    ''' default, or for MANUAL when the worksheet's model, station or calibration rectangle does not
    ''' match. It compares the numeric value of GetDefaultWorkAreaType against the thresholds 6, 11
    ''' and 14, and also uses ObvanorModelCode, CURRENT_MARKER_DIRECT and the station position
    ''' passed in.
    ''' </summary>
    Public Function WorkAreaComparableWithDefault(workArea As WorkAreaType,
                                                  cSmartMarkerPosition As Integer,
                                                  wk As CWorkSheet) As Boolean
        Try
            Dim ret As Boolean = False
            Dim nDefaultWorkAreaType As Integer = GetDefaultWorkAreaType()

            Select Case workArea
                Case WorkAreaType.LETTER,
                     WorkAreaType.A4,
                     WorkAreaType.A5,
                     WorkAreaType.B5,
                     WorkAreaType.B6
                    ' For a paper type, the result is True only when the default's value is 6 or
                    ' more. For example, a default of 3 gives False.
                    If nDefaultWorkAreaType >= 6 Then
                        ret = True
                    End If
                Case WorkAreaType.FT_6X4,
                     WorkAreaType.FT_6X5,
                     WorkAreaType.FT_8X4,
                     WorkAreaType.FT_8X5,
                     WorkAreaType.FLIP_7X10

                    ' For a board type, the result is True when the default is below 6 or 11 and
                    ' over. With a default from 6 to 10 the result depends on the marker checks.
                    ' For example, a default of 8, ObvanorModelCode 4, direction 2 and position 1
                    ' gives True. Direction 1 with position 1 gives False. Any other model code
                    ' gives False.
                    If nDefaultWorkAreaType < 6 Then
                        ret = True
                    ElseIf nDefaultWorkAreaType >= 11 Then
                        ret = True
                    Else
                        If ObvanorModelCode = 4 Then
                            If CURRENT_MARKER_DIRECT = 3 Or CURRENT_MARKER_DIRECT = 2 Then
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                    ret = True
                                End If
                            Else
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                Else
                                    ret = True
                                End If
                            End If
                        End If
                    End If

                Case WorkAreaType.TFT_3X5,
                     WorkAreaType.TFT_3X6,
                     WorkAreaType.TFT_4X6
                    ' For a TFT type, a default of exactly 10 falls to the marker checks. The
                    ' result is True when the marker direction is in {2,3} and the position is in
                    ' {1,4}, or the direction is outside {2,3} and the position is outside {1,4}.
                    ' Otherwise the result is True when the default is below 11 or is 14 and over.
                    ' So a default from 11 to 13 gives False.
                    If nDefaultWorkAreaType = 10 Then
                        If ObvanorModelCode = 4 Then
                            If CURRENT_MARKER_DIRECT = 3 Or CURRENT_MARKER_DIRECT = 2 Then
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                    ret = True
                                End If
                            Else
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                Else
                                    ret = True
                                End If
                            End If
                        End If
                    ElseIf nDefaultWorkAreaType < 11 Or nDefaultWorkAreaType >= 14 Then
                        ret = True
                    End If
                Case WorkAreaType.BFT_3X5,
                     WorkAreaType.BFT_3X6,
                     WorkAreaType.BFT_4X6
                    ' BFT differs from TFT only outside 10: here a default below 14 gives True,
                    ' and 14 and over gives False.
                    If nDefaultWorkAreaType = 10 Then
                        If ObvanorModelCode = 4 Then
                            If CURRENT_MARKER_DIRECT = 3 Or CURRENT_MARKER_DIRECT = 2 Then
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                    ret = True
                                End If
                            Else
                                If cSmartMarkerPosition = 1 Or cSmartMarkerPosition = 4 Then
                                Else
                                    ret = True
                                End If
                            End If
                        End If
                    ElseIf nDefaultWorkAreaType < 14 Then
                        ret = True
                    End If

                Case WorkAreaType.MANUAL
                    ' For MANUAL, wk must not be Nothing. If it is, the exception is caught below
                    ' and the result is False. A model code that differs from the worksheet's
                    ' always gives True. The later checks apply only when the model code is 4.
                    If ObvanorModelCode <> wk.modelCode Then
                        ret = True
                    Else
                        If ObvanorModelCode = 4 Then
                            If SmartMakerStationPosition <> cSmartMarkerPosition Then
                                ret = True
                            ElseIf wk.calibrationRect.Top < 570 And wk.calibrationRect.Width < (Cali_LETTER.Width + 20) Then
                                ret = True
                            ElseIf wk.calibrationRect.Top < 570 And wk.calibrationRect.Height < (Cali_A4.Height + 20) Then
                                ret = True
                            End If
                        End If
                    End If

            End Select

            Return ret
        Catch ex As Exception
            ' Any exception, such as a null wk in the MANUAL branch, is reported as False.
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Stores workArea as the default for its group. Papers go to the SP slot, FT and flip boards
    ''' to SM_H, and TFT and BFT to SM_V. MANUAL is routed by model code and marker direction. AUTO
    ''' and unlisted values change nothing.
    ''' </summary>
    Public Function SetDefaultWorkAreaType(workArea As WorkAreaType) As Integer
        Select Case workArea
            Case WorkAreaType.LETTER,
                 WorkAreaType.A4,
                 WorkAreaType.A5,
                 WorkAreaType.B5,
                 WorkAreaType.B6
                gDefaultWorkAreaTypeForSP = workArea
            Case WorkAreaType.FT_6X4,
                 WorkAreaType.FT_6X5,
                 WorkAreaType.FT_8X4,
                 WorkAreaType.FT_8X5,
                 WorkAreaType.FLIP_7X10
                gDefaultWorkAreaTypeForSM_H = workArea
            Case WorkAreaType.MANUAL
                ' With model code 4, direction 0 counts as "not 1 or 4", so MANUAL is stored in
                ' the SM_H slot.
                If ObvanorModelCode = 4 Then
                    If Not (CURRENT_MARKER_DIRECT = 1 Or CURRENT_MARKER_DIRECT = 4) Then
                        gDefaultWorkAreaTypeForSM_H = workArea
                    Else
                        gDefaultWorkAreaTypeForSM_V = workArea
                    End If
                Else
                    gDefaultWorkAreaTypeForSP = workArea
                End If
            Case WorkAreaType.TFT_3X5,
                 WorkAreaType.TFT_3X6,
                 WorkAreaType.TFT_4X6,
                 WorkAreaType.BFT_3X5,
                 WorkAreaType.BFT_3X6,
                 WorkAreaType.BFT_4X6
                gDefaultWorkAreaTypeForSM_V = workArea
        End Select
        ' The return value is always 0 and carries no status.
        Return 0
    End Function

    Public Function GetDefaultWorkAreaType(Optional bStreaming As Boolean = False) As Integer
        ' This keys on ObvanorModelCodeLast rather than ObvanorModelCode. Streaming always uses the
        ' pen default, whatever the model.
        If ObvanorModelCodeLast = 4 And bStreaming = False Then
            Return GetDefaultWorkAreaTypeForSM()
        Else
            Return gDefaultWorkAreaTypeForSP
        End If
    End Function

    Public Function GetDefaultWorkAreaTypeForSM() As WorkAreaType
        Select Case CURRENT_MARKER_DIRECT
            Case 2, 3
                ' While bImporting is set, the SM_DI and nDIBoardVPaperSize values are returned
                ' instead of the SM_H and SM_V defaults.
                If bImporting Then
                    Return gDefaultWorkAreaTypeForSM_DI_H
                Else
                    Return gDefaultWorkAreaTypeForSM_H
                End If
            Case 1, 4
                If bImporting Then
                    Return nDIBoardVPaperSize
                Else
                    ' For direction 1, stored values 14, 15 and 16 are returned as TFT types. For
                    ' directions 2 to 4 (in practice 4), values 11, 12 and 13 are returned as BFT
                    ' types. Any other stored value is returned unchanged by the line after this
                    ' block.
                    Select Case CURRENT_MARKER_DIRECT
                        Case 1
                            Select Case gDefaultWorkAreaTypeForSM_V
                                Case 14
                                    Return WorkAreaType.TFT_3X5
                                Case 15
                                    Return WorkAreaType.TFT_3X6
                                Case 16
                                    Return WorkAreaType.TFT_4X6
                            End Select
                        Case Else
                            Select Case gDefaultWorkAreaTypeForSM_V
                                Case 11
                                    Return WorkAreaType.BFT_3X5
                                Case 12
                                    Return WorkAreaType.BFT_3X6
                                Case 13
                                    Return WorkAreaType.BFT_4X6
                            End Select
                    End Select
                    Return gDefaultWorkAreaTypeForSM_V
                End If
            Case Else
                Return gDefaultWorkAreaTypeForSM_H
        End Select
    End Function

    ''' <summary>
    ''' The setter discards its value, so the width follows ObvanorModelCodeLast alone.
    ''' </summary>
    Public Property WHITE_SPACE() As Double
        Get
            If ObvanorModelCodeLast = 4 Then
                Return 492
            Else
                Return 200
            End If
        End Get
        Set(value As Double)

        End Set
    End Property

    ''' <summary>
    ''' The getter works the value out again on every read, from GetDefaultWorkAreaType and then
    ''' GetWorkAreaRect. Assignments are discarded.
    ''' </summary>
    Public Property WORKAREA_RECT_DEFAULT() As Rectangle
        Get
            Return GetWorkAreaRect(GetDefaultWorkAreaType())
        End Get
        Set(value As Rectangle)
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter pick the slot with the same rule. A value written is read back only if
    ''' ObvanorModelCodeLast and CURRENT_MARKER_DIRECT have not changed in between.
    ''' </summary>
    Public Property WORKAREA_RECT_MANUAL_LAST() As Rectangle
        Set(value As Rectangle)
            If ObvanorModelCodeLast = 4 Then
                Select Case CURRENT_MARKER_DIRECT
                    Case 2, 3
                        WORKAREA_RECT_MANUAL_LAST_H = value
                    Case Else
                        WORKAREA_RECT_MANUAL_LAST_V = value
                End Select
            Else
                WORKAREA_RECT_MANUAL_LAST_PEN = value
            End If
        End Set
        Get
            If ObvanorModelCodeLast = 4 Then
                Select Case CURRENT_MARKER_DIRECT
                    Case 2, 3
                        Return WORKAREA_RECT_MANUAL_LAST_H
                    Case Else
                        Return WORKAREA_RECT_MANUAL_LAST_V
                End Select
            Else
                Return WORKAREA_RECT_MANUAL_LAST_PEN
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns a nominal size for the type. For papers it is one tenth of the matching Cali
    ''' rectangle, for example A4 210 x 297 against 2100 x 2970. For the boards the numbers are a
    ''' different scale from their Cali rectangles. Unknown types give Size.Empty.
    ''' </summary>
    Public Function GetWorkAreaCurrentSize(CaliWa As WorkAreaType) As Size
        Dim ret As Size = Size.Empty
        Select Case CaliWa
            Case WorkAreaType.AUTO
                ' AUTO gives the Letter size only when the default type's value is 1. Every other
                ' default gives A4.
                If GetDefaultWorkAreaType() = 1 Then
                    ret = New Size(216, 279)
                Else
                    ret = New Size(210, 297) 'A4
                End If
            Case WorkAreaType.LETTER
                ret = New Size(216, 279)
            Case WorkAreaType.A4
                ret = New Size(210, 297)
            Case WorkAreaType.A5
                ret = New Size(148, 210)
            Case WorkAreaType.B5
                ret = New Size(176, 250)
            Case WorkAreaType.B6
                ret = New Size(125, 176)

            Case WorkAreaType.TFT_3X5, WorkAreaType.BFT_3X5
                ret = New Size(300, 500)
            Case WorkAreaType.TFT_3X6, WorkAreaType.BFT_3X6
                ret = New Size(300, 600)
            Case WorkAreaType.TFT_4X6, WorkAreaType.BFT_4X6
                ret = New Size(400, 600)

            Case WorkAreaType.FT_6X4
                ret = New Size(600, 400)
            Case WorkAreaType.FT_6X5
                ret = New Size(600, 500)
            Case WorkAreaType.FT_8X4
                ret = New Size(800, 400)
            Case WorkAreaType.FT_8X5
                ret = New Size(800, 500)
            Case WorkAreaType.FLIP_7X10
                ret = New Size(700, 1000)
            Case WorkAreaType.MANUAL
                ' MANUAL takes WORKAREA_RECT_CURRENT's size as is, without the scaling used for
                ' the preset papers.
                ret = New Size(WORKAREA_RECT_CURRENT.Width, WORKAREA_RECT_CURRENT.Height)
            Case Else
                ret = Size.Empty
        End Select
        Return ret
    End Function


    ''' <summary>
    ''' Preset types return a copy of the matching Cali rectangle, since Rectangle is a structure.
    ''' Changing the result does not change the stored field.
    ''' </summary>
    Public Function GetWorkAreaRect(nWorkAreaType As WorkAreaType) As Rectangle
        Select Case nWorkAreaType
            Case WorkAreaType.LETTER
                Return Cali_LETTER
            Case WorkAreaType.A4
                Return Cali_A4
            Case WorkAreaType.A5
                Return Cali_A5
            Case WorkAreaType.B5
                Return Cali_B5
            Case WorkAreaType.B6
                Return Cali_B6
            Case WorkAreaType.FT_6X4
                Return Cali_FT_6X4
            Case WorkAreaType.FT_6X5
                Return Cali_FT_6X5
            Case WorkAreaType.FT_8X4
                Return Cali_FT_8X4
            Case WorkAreaType.FT_8X5
                Return Cali_FT_8X5
            Case WorkAreaType.FLIP_7X10
                Return Cali_Flip_7X10

            Case WorkAreaType.TFT_3X5
                Return Cali_TFT_3X5
            Case WorkAreaType.TFT_3X6
                Return Cali_TFT_3X6
            Case WorkAreaType.TFT_4X6
                Return Cali_TFT_4X6

            Case WorkAreaType.BFT_3X5
                Return Cali_BFT_3X5
            Case WorkAreaType.BFT_3X6
                Return Cali_BFT_3X6
            Case WorkAreaType.BFT_4X6
                Return Cali_BFT_4X6
            ' An empty saved manual rectangle falls back to a model and direction default. This
            ' check uses ObvanorModelCode, while the slot itself is chosen by ObvanorModelCodeLast.
            Case WorkAreaType.AUTO, WorkAreaType.MANUAL
                If WORKAREA_RECT_MANUAL_LAST.IsEmpty Then
                    If ObvanorModelCode = 4 Then
                        If CURRENT_MARKER_DIRECT = 2 Or CURRENT_MARKER_DIRECT = 3 Then
                            Return Cali_FT_8X5
                        Else
                            Return Cali_TFT_4X6
                        End If
                    Else
                        Return Cali_A4
                    End If
                Else
                    Return WORKAREA_RECT_MANUAL_LAST
                End If
            Case Else
                ' For a Rectangle, Nothing is the default structure value, which equals
                ' Rectangle.Empty.
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Matching needs exact equality of X, Y, Width and Height. Any offset, resize or empty
    ''' rectangle gives MANUAL. For example, Cali_A4 moved by one unit is no longer A4.
    ''' </summary>
    Public Function GetWorkAreaType(workArea As Rectangle) As WorkAreaType
        Dim defaultArea As Rectangle = workArea
        If defaultArea = Cali_LETTER Then
            Return WorkAreaType.LETTER
        ElseIf defaultArea = Cali_A4 Then
            Return WorkAreaType.A4
        ElseIf defaultArea = Cali_A5 Then
            Return WorkAreaType.A5
        ElseIf defaultArea = Cali_B5 Then
            Return WorkAreaType.B5
        ElseIf defaultArea = Cali_B6 Then
            Return WorkAreaType.B6

        ElseIf defaultArea = Cali_FT_6X4 Then
            Return WorkAreaType.FT_6X4
        ElseIf defaultArea = Cali_FT_6X5 Then
            Return WorkAreaType.FT_6X5
        ElseIf defaultArea = Cali_FT_8X4 Then
            Return WorkAreaType.FT_8X4
        ElseIf defaultArea = Cali_FT_8X5 Then
            Return WorkAreaType.FT_8X5
        ElseIf defaultArea = Cali_Flip_7X10 Then
            Return WorkAreaType.FLIP_7X10

        ElseIf defaultArea = Cali_TFT_3X5 Then
            Return WorkAreaType.TFT_3X5
        ElseIf defaultArea = Cali_TFT_3X6 Then
            Return WorkAreaType.TFT_3X6
        ElseIf defaultArea = Cali_TFT_4X6 Then
            Return WorkAreaType.TFT_4X6

        ElseIf defaultArea = Cali_BFT_3X5 Then
            Return WorkAreaType.BFT_3X5
        ElseIf defaultArea = Cali_BFT_3X6 Then
            Return WorkAreaType.BFT_3X6
        ElseIf defaultArea = Cali_BFT_4X6 Then
            Return WorkAreaType.BFT_4X6

        End If
        Return WorkAreaType.MANUAL
    End Function

    ''' <summary>
    ''' Gives the size of a white-space square of side wsLen, measured after calibration. It maps
    ''' the caliRect top-left corner and the point wsLen further along both axes through
    ''' GetCaliValue. It then returns the larger of the X and Y differences between the two results.
    ''' </summary>
    Function calcSmartMarkerEraseThick(isBig As Boolean, caliRect As RectangleF) As Single
        Dim tpX As Integer
        Dim tpY As Integer
        Dim btmX As Integer
        Dim btmY As Integer
        Dim wsLen As Integer = 492
        Dim ret As Single
        If Not (isBig) Then
            ' The small size uses 492 / 3. This Double result is stored in an Integer, giving 164.
            wsLen = wsLen / 3
        End If

        Dim sx = caliRect.Left
        Dim sy = caliRect.Top
        GetCaliValue(sx, sy, tpX, tpY)
        GetCaliValue(CInt(sx + wsLen), CInt(sy + wsLen), btmX, btmY)
        ret = Math.Max(Math.Abs(tpX - btmX), Math.Abs(tpY - btmY))
        Return ret
    End Function

    ''' <summary>
    ''' Records the given rectangle, then adds the white-space margin when it is a preset size or
    ''' bForceWhiteSpace is set. The corners of the result then go to the calibration calls. The
    ''' margin width comes from WHITE_SPACE, which follows ObvanorModelCodeLast, while the branch
    ''' here follows ObvanorModelCode.
    ''' </summary>
    Public Sub SetCaliWorkArea(rect As Rectangle, Optional bForceWhiteSpace As Boolean = False)
        WORKAREA_RECT_CALIB_WS_OFF = rect

        Dim nWorkAreaType = GetWorkAreaType(rect)

        ' A manual rectangle is passed through without a margin unless bForceWhiteSpace is set.
        ' When ObvanorModelCode is 4 and the station position is not 1 to 4, the rectangle is also
        ' unchanged, but the log line below is still written.
        If nWorkAreaType <> WorkAreaType.MANUAL Or bForceWhiteSpace Then
            If ObvanorModelCode = 4 Then
                Select Case SmartMakerStationPosition
                    Case 2, 3
                        ' This grows leftward. Cali_LETTER with a space of 492 becomes X -492 and
                        ' width 2652, and its right edge stays at 2160.
                        rect = New Rectangle(rect.X - WHITE_SPACE, rect.Top, rect.Width + WHITE_SPACE, rect.Height)
                    Case 1, 4
                        ' This grows upward. With top 300 and space 200, top becomes 100 and
                        ' height grows by 200. A top smaller than the space goes below 0, as the
                        ' left edge does for stations 2 and 3, and the bottom stays where it was.
                        rect = New Rectangle(rect.X, rect.Top - WHITE_SPACE, rect.Width, rect.Height + WHITE_SPACE)
                End Select
            Else
                rect = New Rectangle(rect.X, rect.Top - WHITE_SPACE, rect.Width, rect.Height + WHITE_SPACE)
            End If
            ConsoleWriteLine("SetCaliWorkArea WhiteSpace={0} CalibRect={1}", {WHITE_SPACE, rect})
        End If

        ' The top-left corner goes first, then the bottom-right, then SetCalibration_End. Right
        ' and Bottom are X + Width and Y + Height.
        SetCalibration_Top(rect.Left, rect.Top)
        SetCalibration_Bottom(rect.Right, rect.Bottom)
        SetCalibration_End()
    End Sub
End Module
