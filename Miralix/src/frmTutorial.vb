' Shows a paged tutorial in a WebBrowser, where each page uses a numbered JPEG from a track folder
' under the startup path as its background and lays localized strings over it in generated HTML.
' Load counts the files in every track folder to get each track's last page, then renders page 1.
' Next and Prev change curPage, then call SetTutImage, which dispatches on tutType to one
' renderer, and then SetButtonStatus. On the last welcome page, a click inside one of three
' rectangles switches tutType and restarts at page 1.
Imports BizCom.CBizCom

Public Class frmTutorial

    ''' <summary>
    ''' Subfolder of the application's startup folder that holds one folder of numbered page images
    ''' per track. Every path built below starts from it.
    ''' </summary>
    Const tutBasePath As String = "Tutorial"
    ''' <summary>
    ''' Selects which track the form shows. Load reads it, so a caller sets it before showing the
    ''' form; left unset it is WELCOME, the enum's first member. WndProc can change it later while
    ''' the form is open.
    ''' </summary>
    Public tutType As EnumTutType
    ''' <summary>
    ''' Current 1-based page of the active track. It names the background image file, and it picks
    ''' the text and layout case in each renderer.
    ''' </summary>
    Dim curPage As Integer
    ''' <summary>
    ''' Page counts per track, taken from the number of files in each track folder at load. An
    ''' Integer field starts at 0, so a count that was never filled leaves its track with no pages.
    ''' </summary>
    Dim lastWPage, lastSMPage, lastSP1Page, lastSP2Page As Integer
    ''' <summary>
    ''' Hit areas in form client coordinates, tested by WndProc on the last welcome page. A click
    ''' inside one switches to the SP2, SM or SP1 track respectively.
    ''' </summary>
    Dim rectSP2, rectSM, rectSP As Rectangle
    Public frmMDI As MDIParent1forWPF

    ''' <summary>
    ''' Folder name for the track currently held in tutType.
    ''' </summary>
    Function TutFolder() As String
        Return TutFolder(tutType)
    End Function

    ''' <summary>
    ''' Maps a track to its folder name, and only the welcome track has a locale variant. A value
    ''' outside the four cases returns an empty string, so the paths built from it end at the
    ''' tutorial base folder.
    ''' </summary>
    Function TutFolder(in_tutType As EnumTutType) As String
        Dim result As String = ""
        Select Case in_tutType
            Case EnumTutType.WELCOME
                ' Compares the locale string exactly with Arabic; the renderers use the same test
                ' to choose their mirrored layouts.
                If CBizCom.GetLocale() = "Arabic" Then
                    result = "Welcome_Arab"
                Else
                    result = "Welcome"
                End If

            Case EnumTutType.SM
                result = "SM"
            Case EnumTutType.SP1
                result = "SP1"
            Case EnumTutType.SP2
                result = "SP2"
        End Select
        Return result
    End Function

    Function TutFullPath() As String
        Return TutFullPath(tutType)
    End Function

    ''' <summary>
    ''' Joins the startup folder, Tutorial and the track folder with backslashes, with no trailing
    ''' separator. SetTutLastPage passes each track explicitly, so all four can be counted whatever
    ''' tutType holds.
    ''' </summary>
    Function TutFullPath(in_tutType As EnumTutType) As String
        Dim result As String = ""
        result = Application.StartupPath & "\" & tutBasePath & "\" & TutFolder(in_tutType)
        Return result
    End Function

    ''' <summary>
    ''' The background image for the current page is a file named by the page number plus .jpg. For
    ''' example, tutType SP1 and curPage 3 give &lt;startup folder&gt;\Tutorial\SP1\3.jpg, so page
    ''' files must be named 1.jpg up to the track's count.
    ''' </summary>
    Function TutFullPathPage() As String
        Dim result As String = ""
        result = Application.StartupPath & "\" & tutBasePath & "\" & TutFolder() & "\" & Me.curPage.ToString & ".jpg"
        Return result
    End Function

    ''' <summary>
    ''' Returns the page count of the current track, which btnNext_Click and SetButtonStatus treat
    ''' as the last page number. If that count stayed 0, page 1 already counts as the last page, so
    ''' the exit button shows and Next closes the form.
    ''' </summary>
    Function TutLastPage() As Integer
        Dim result As Integer
        Select Case tutType
            Case EnumTutType.SM
                result = lastSMPage
            Case EnumTutType.SP1
                result = lastSP1Page
            Case EnumTutType.SP2
                result = lastSP2Page
            Case EnumTutType.WELCOME
                result = lastWPage
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Sets fixed colours and localized captions, then prepares page 1 and the page counts. Both
    ''' must be ready before the first render, because SetTutImage reads curPage and SetButtonStatus
    ''' compares it with TutLastPage.
    ''' </summary>
    Private Sub frmTutorial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Opaque background: alpha 255 with red 76, green 83 and blue 96.
        Me.BackColor = Color.FromArgb(255, 76, 83, 96)
        Me.Text = PSMGetString(1551)
        Me.lblPrev.Text = PSMGetString(1007)
        Me.lblNext.Text = PSMGetString(1008)
        ' Places the Next label so its right edge sits 2 pixels left of btnNext, using the label's
        ' current width. SetButtonStatus later changes the text but not this position.
        lblNext.Left = btnNext.Left - lblNext.Width - 2
        curPage = 1
        SetTutLastPage()

        ' Leaving here skips the first render and the button setup, so the browser stays empty and
        ' the buttons keep their designer state.
        If lastSMPage = -1 Or lastSP1Page = -1 Or lastSP2Page = -1 Or lastWPage = -1 Then
            ConsoleWriteLine("Invalid Tutorial")
            Exit Sub
        End If

        ' Renders first and then updates the buttons; each navigation handler repeats this order.
        SetTutImage()

        SetButtonStatus()


    End Sub

    ''' <summary>
    ''' Counts the files in each track folder and stores each count as that track's last page, in
    ''' the order welcome, SM, SP1, SP2. Every file in a folder is counted, not only .jpg files, so
    ''' an extra file adds a page whose image does not exist.
    ''' </summary>
    Sub SetTutLastPage()
        ' If a folder is missing or unreadable, GetFiles throws and the empty Catch stops counting
        ' there. That track and every track after it keep their previous values, which are 0 on
        ' the first call.
        Try
            ' Declared as Object, so files.count is resolved at run time against the returned
            ' collection.
            Dim files As Object
            Dim pathTut As String = TutFullPath(EnumTutType.WELCOME)
            files = My.Computer.FileSystem.GetFiles(pathTut)
            lastWPage = files.count

            pathTut = TutFullPath(EnumTutType.SM)
            files = My.Computer.FileSystem.GetFiles(pathTut)
            lastSMPage = files.count

            pathTut = TutFullPath(EnumTutType.SP1)
            files = My.Computer.FileSystem.GetFiles(pathTut)
            lastSP1Page = files.count

            pathTut = TutFullPath(EnumTutType.SP2)
            files = My.Computer.FileSystem.GetFiles(pathTut)
            lastSP2Page = files.count

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches to the renderer for the active track: SP1 is drawn by SetTutImageSP and the
    ''' welcome track by SetTutImageIntro. A tutType outside the four cases renders nothing.
    ''' </summary>
    Sub SetTutImage()
        Select Case tutType
            Case EnumTutType.SM
                SetTutImageSM()
            Case EnumTutType.SP1
                SetTutImageSP()
            Case EnumTutType.SP2
                SetTutImageSP2()
            Case EnumTutType.WELCOME
                SetTutImageIntro()
        End Select

    End Sub

    ''' <summary>
    ''' Renders one page of the SM track in two passes: the first Select picks the localized title
    ''' and up to six text strings for curPage, and the second appends the table layout for that
    ''' page. Pages outside 1 to 20 get the stylesheet and background but an empty table.
    ''' </summary>
    Sub SetTutImageSM()
        ' ObvanorModelCodeLast is changed only while it is still 999. Each track writes its own
        ' value: SM writes 4, SP2 writes 3 and SP1 writes 2.
        If ObvanorModelCodeLast = 999 Then ObvanorModelCodeLast = 4

        ' Defaults to the numbered page image; only page 20 in the Arabic locale replaces it.
        Dim imgPath As String = TutFullPathPage()

        Dim txtMain As String
        Dim mainColor As Color = Color.FromArgb(255, 218, 67, 72)
        Dim textColor As Color = Color.FromArgb(255, 68, 68, 68)
        Dim txtTitle As String = ""
        Dim txt1, txt2, txt3, txt4, txt5, txt6 As String
        txt1 = "" : txt2 = "" : txt3 = "" : txt4 = "" : txt5 = "" : txt6 = ""
        ' Page numbers match the image file names 1.jpg to 20.jpg in the SM folder. A page number
        ' with no case leaves the title and text empty.
        Select Case curPage
            Case 1
                txtTitle = PSMGetString(1513)
                txt1 = PSMGetString(1514)

            Case 2
                txtTitle = PSMGetString(1513)
                txt1 = PSMGetString(1515)
                txt2 = PSMGetString(1461)

            ' Page 3 takes its title from 1580 instead of 1513, and the layout prints it in bold
            ' inside an h2.
            Case 3
                txtTitle = PSMGetstring(1580)
                txt1 = PSMGetString(1582)

            Case 4
                txtTitle = PSMGetString(1513)
                txt1 = PSMGetString(1518)
                txt2 = PSMGetString(1519)
                txt3 = PSMGetString(1520)

            ' Pages 5 to 11 use title 1523. Pages 5, 7 and 9 are section headers that add a
            ' literal Windows version suffix, while 6, 8, 10 and 11 reuse shared body strings.
            Case 5
                txtTitle = PSMGetString(1523) & " - Windows 10"
                txt1 = PSMGetString(1524)
            Case 6
                txtTitle = PSMGetString(1523)
                txt1 = PSMGetString(1525)
                txt2 = PSMGetString(1528)
            Case 7
                txtTitle = PSMGetString(1523) & " - Windows 8"
                txt1 = PSMGetString(1524)
            Case 8
                txtTitle = PSMGetString(1523)
                txt1 = PSMGetString(1525)
                txt2 = PSMGetString(1528)

            Case 9
                txtTitle = PSMGetString(1523) & " - Windows 7/XP/Vista"
                txt1 = PSMGetString(1524)
            ' Pages 10 and 11 load the same two strings, but the layout shows txt1 on page 10 and
            ' only txt2 on page 11, so one pair of strings spans two background images.
            Case 10, 11
                txtTitle = PSMGetString(1523)
                txt1 = PSMGetString(1550)
                txt2 = PSMGetString(1528)
            Case 12
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1530)
            Case 13
                txtTitle = PSMGetstring(1529)
                txt1 = PSMGetString(1531)
                txt2 = PSMGetString(1532)
                ' The [IMG1] to [IMG4] tokens in this string are removed rather than replaced, so
                ' they do not appear as literal text over the background image.
                txt2 = txt2.Replace("[IMG1]", "")
                txt2 = txt2.Replace("[IMG2]", "")
                txt2 = txt2.Replace("[IMG3]", "")
                txt2 = txt2.Replace("[IMG4]", "")
            Case 14
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1534)
                txt2 = PSMGetString(1536)
                txt3 = PSMGetString(1537)
                txt4 = PSMGetString(1538)
            Case 15
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1535)
                txt2 = PSMGetString(1539)
                txt3 = PSMGetString(1540)
                txt4 = PSMGetString(1541)
            Case 16
                txtTitle = PSMgetString(1562)
                txt1 = PSMGetstring(1563)
                txt2 = PSMGetstring(1564)
            ' Page 17 sets no title, and its layout prints only txt1.
            Case 17
                txt1 = PSMGetstring(1565)
            Case 18
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1543)
                txt2 = PSMGetString(1544)
                txt3 = PSMGetString(1548)
            Case 19
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1545)
                txt2 = PSMGetString(1546)
                txt3 = PSMGetString(1549)
                txt4 = PSMGetString(1547)
                ' txt5 is used only on this page, where the layout prefixes it with the reference
                ' mark.
                txt5 = PSMGetString(1601)
            Case 20
                ' In the Arabic locale the closing page uses the shared Last_Arab\SM.jpg image
                ' instead of 20.jpg. The page is reachable only if the SM folder holds at least 20
                ' files, since curPage cannot pass that count.
                If CBizCom.GetLocale() = "Arabic" Then
                    imgPath = Application.StartupPath & "\" & tutBasePath & "\Last_Arab\SM.jpg"
                End If
                ' The closing page reuses string 1514, the body of page 1, as its title. It also
                ' uses the same 1481 to 1483 trio that closes the SP1 and SP2 tracks.
                txtTitle = PSMGetString(1514)
                txt1 = PSMGetString(1481)
                txt2 = PSMGetString(1482)
                txt3 = PSMGetString(1483)
                txt2 = txt2.Replace("[IMG1]", "")
                txt2 = txt2.Replace("[IMG2]", "")
                txt1 = txt1.Replace("[IMG1]", "")
                txt1 = txt1.Replace("[IMG2]", "")
        End Select

        ' The markup is written into the browser's current document rather than loaded from a
        ' file. The browser is first pointed at a blank page, and if it holds no document at all,
        ' the write is skipped and only Refresh runs.
        WebBrowser1.Navigate("about:blank")
        txtMain = "<html>" & vbCrLf
        txtMain += "<head>" & vbCrLf
        txtMain += "<style>" & vbCrLf
        ' Every heading uses the text grey rgb(68,68,68) at normal weight; the level sets the size
        ' at 30, 22, 16 or 12 pixels.
        txtMain += "h1   {color:rgb(68,68,68);font-weight: normal;font-size: 30px;}" & vbCrLf
        ' Arabic right-aligns only h2 and h3; h1, h4 and h5 keep the default alignment.
        If CBizCom.GetLocale() = "Arabic" Then
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;text-align:right;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;text-align:right;}" & vbCrLf
        Else
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        End If
        txtMain += "h4   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        txtMain += "h5   {color:rgb(68,68,68);font-weight: normal;font-size: 12px;}" & vbCrLf
        txtMain += "</style>" & vbCrLf
        txtMain += "</head>" & vbCrLf
        ' The page image is the body's background and the table that follows only positions text
        ' over it. The empty cells with fixed heights and widths act as spacers that line text up
        ' with areas of the image.
        txtMain += "<body background='" & imgPath & "' border=0>" & vbCrLf
        txtMain += "<table width=100%  border=0>" & vbCrLf
        ' The layout pass uses the same page number as the text pass above. A page added to one
        ' Select needs a matching case in the other, or its text is loaded but never placed.
        Select Case curPage
            Case 1
                ' Page 1 is the title layout: a 74 pixel title row, a spacer row that fixes the 6
                ' and 20 pixel left columns, then txt1 spanning the last two columns. Pages 5, 7,
                ' 9 and 12 repeat this shape with different spacing.
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=15 width=6></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 2
                txtMain += "<tr><td height=40 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=30 width=6></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=15 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=30></td><td>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 3
                txtMain += "<tr><td height=40 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=30 width=6></td><td>" & vbCrLf
                txtMain += "<h2><b>" & txtTitle & "</b></h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=150></td><td align=left><table><tr><td width=250>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr></table></td></tr>" & vbCrLf

            Case 4
                txtMain += "<tr><td height=40 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td>" & vbCrLf
                ' String 1581 is a bold label written directly into the layout, ahead of txt1.
                txtMain += "<h2><b>" & PSMGetString(1581) & "</b>: " & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=150></td><td valign=top align=right>" & vbCrLf
                txtMain += "<table width=350><tr><td><h3>" & txt2 & "</h3></td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=100></td><td aign=center>" & vbCrLf
                txtMain += "<table width=70% border=0><tr><td width=270></td><td><h4>" & txt3 & "</h4></td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 5
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=6></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 6
                ' Pages 6 and 8 split txt1 and txt2 into two side columns, 280 pixels wide and the
                ' rest, separated by a 56 pixel gap.
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 7
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=6></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 8
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 9
                ' Page 9 shortens the title row to 54 pixels, where pages 5 and 7 use 74.
                txtMain += "<tr><td colspan=2></td><td height=54>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=6></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 10
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 11
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 12
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=15 width=6></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 13
                txtMain += "<tr><td height=20 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=30></td><td width=295 valign=top>" & vbCrLf
                txtMain += "<h3>" & txt1 & "</h3>" & vbCrLf
                txtMain += "</td><td height=25 width=40></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 14
                txtMain += "<tr><td height=15 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=150></td><td valign=top align=right>" & vbCrLf
                txtMain += "<table width=350><tr><td>" & vbCrLf
                txtMain += "<h4>" & txt2 & "</h4>" & vbCrLf
                txtMain += "<h4>" & txt3 & "</h4>" & vbCrLf
                txtMain += "<h4>" & txt4 & "</h4>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 15
                txtMain += "<tr><td height=30 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=150 width=6></td><td valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=60 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=100 colspan=2>" & vbCrLf
                ' The three notes are staggered: the second starts one line break lower and the
                ' third two line breaks lower, which gives a stepped layout over the image.
                txtMain += "<table width=100%  height=100% border=0><tr>" & vbCrLf
                txtMain += "<td width=100></td>" & vbCrLf
                txtMain += "<td width=180 valign=top><h4>" & txt2 & "</h4></td>" & vbCrLf
                txtMain += "<td width=160 valign=top><br><h4>" & txt3 & "</h4></td>" & vbCrLf
                txtMain += "<td width=140 valign=top><br><br><h4>" & txt4 & "</h4></td>" & vbCrLf
                txtMain += "<td width=*></td>" & vbCrLf
                ' ChrW(&H203B) is the reference mark, printed ahead of footnote string 1583.
                txtMain += "<tr><td height=30 colspan=3><h5>" & ChrW(&H203B) & PSMGetString(1583) & "</h5></td></tr>" & vbCrLf
                txtMain += "</tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 16
                txtMain += "<tr><td height=40 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=6></td><td>" & vbCrLf
                txtMain += "<h2>" & txtTitle & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=100></td><td valign=top align=left>" & vbCrLf
                txtMain += "<table width=300 border=0><tr><td><h3>" & txt1 & "</h3></td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td colspan=2 height=25></td></tr>" & vbCrLf
                txtMain += "<tr><td width=6></td><td><h3>" & txt2 & "</h3></td></tr>" & vbCrLf

            Case 17
                txtMain += "<tr><td height=30 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=150 width=6></td><td valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 18
                txtMain += "<tr><td height=40 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=30 width=6></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=100></td><td valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=100></td><td valign=middle>" & vbCrLf
                txtMain += "<table width=100% height=100% border=0><tr><td width=290></td>" & vbCrLf
                txtMain += "<td><br><br><br><h4>" & txt3 & "</h4></td>" & vbCrLf
                txtMain += "</tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 19
                txtMain += "<tr><td height=5 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=16 width=6></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=16></td><td valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=160></td><td valign=top>" & vbCrLf
                txtMain += "<table width=100% height=100% border=0>" & vbCrLf
                txtMain += "<tr><td width=190></td>" & vbCrLf
                txtMain += "<td width=120 valign=bottom><h4>" & txt3 & "</h4></td>" & vbCrLf
                txtMain += "<td valign=top><h3>" & txt4 & "</h3></td>" & vbCrLf
                txtMain += "</tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=58></td><td valign=bottom></td></tr>" & vbCrLf
                txtMain += "<tr><td ></td><td valign=top>" & vbCrLf
                ' The same reference mark as on page 15, here ahead of txt5.
                txtMain += "<h5>" & ChrW(&H203B) & txt5 & "</h5>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 20
                ' The closing page opens a nested table 90% high, with its text cell
                ' bottom-aligned beside a 330 pixel spacer. Arabic puts the spacer on the right
                ' and other locales put it on the left, which mirrors the layout.
                txtMain += "<table width=100% height=90% border=0><tr>" & vbCrLf
                If CBizCom.GetLocale() = "Arabic" Then
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td><td width=330></td></tr></table>" & vbCrLf
                Else
                    txtMain += "<td width=330></td>" & vbCrLf
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td></tr></table>" & vbCrLf
                End If

        End Select
        ' Closes the outer table; both branches of the closing page already closed their own
        ' nested table.
        txtMain += "</table>" & vbCrLf
        txtMain += "</body>" & vbCrLf
        txtMain += "<html>"
        ' The same Navigate, Write and Refresh sequence ends all four renderers.
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write(txtMain)
        WebBrowser1.Refresh()


    End Sub

    ''' <summary>
    ''' Renders one page of the SP2 track, pages 1 to 14, in the same two passes as SetTutImageSM:
    ''' strings for curPage first, then its table layout. Several body strings are shared with
    ''' SetTutImageSP, which differs mainly in its titles.
    ''' </summary>
    Sub SetTutImageSP2()
        If ObvanorModelCodeLast = 999 Then ObvanorModelCodeLast = 3

        Dim imgPath As String = TutFullPathPage()

        Dim txtMain As String
        Dim mainColor As Color = Color.FromArgb(255, 218, 67, 72)
        Dim textColor As Color = Color.FromArgb(255, 68, 68, 68)
        Dim txtTitle As String = ""
        Dim txt1, txt2, txt3, txt4 As String
        txt1 = "" : txt2 = "" : txt3 = "" : txt4 = ""
        Select Case curPage
            Case 1
                txtTitle = PSMGetString(1484)
                txt1 = PSMGetString(1485)
                txt2 = PSMGetString(1486)
                txt3 = PSMGetString(1487)
                txt4 = PSMGetString(1488)
            Case 2
                ' Pages 2, 4 and 6 are per-Windows-version headers that use title 1489 plus a
                ' literal suffix. Pages 3, 5, 7 and 8 show the matching steps.
                txtTitle = PSMGetString(1489) & " -Windows 10"
                txt1 = PSMGetString(1490)
            Case 3
                txtTitle = PSMGetString(1489)
                txt1 = PSMGetString(1491)
                txt2 = PSMGetString(1492)
            Case 4
                txtTitle = PSMGetString(1489) & " -Windows 8"
                txt1 = PSMGetString(1490)
            Case 5
                txtTitle = PSMGetString(1489)
                txt1 = PSMGetString(1491)
                txt2 = PSMGetString(1492)
            Case 6
                txtTitle = PSMGetString(1489) & " -Windows 7/XP/Vista"
                txt1 = PSMGetString(1490)
            ' Pages 7 and 8 share their strings; the layout shows txt1 on page 7 and txt2 on page
            ' 8.
            Case 7, 8
                txtTitle = PSMGetString(1489)
                txt1 = PSMGetString(1550)
                txt2 = PSMGetString(1492)
            Case 9
                txtTitle = PSMGetString(1495)
                txt1 = PSMGetString(1496)
            Case 10
                txtTitle = PSMGetString(1495)
                txt1 = PSMGetString(1497)
                txt2 = PSMGetString(1498)
            ' Page 11 uses string 1501 both as the title and as txt1. The layout prints only txt1
            ' to txt4, so the title itself is not shown.
            Case 11
                txtTitle = PSMGetString(1501)
                txt1 = PSMGetString(1501)
                txt2 = PSMGetString(1502)
                txt3 = PSMGetString(1505)
                txt4 = PSMGetString(1503)


            Case 12
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1504)
                txt2 = PSMGetString(1507)
                txt3 = PSMGetString(1508)
                ' Only txt1 carries image tokens here, and they are stripped so they do not show
                ' as text.
                txt1 = txt1.Replace("[IMG1]", "")
                txt1 = txt1.Replace("[IMG2]", "")
                txt1 = txt1.Replace("[IMG3]", "")
                txt1 = txt1.Replace("[IMG4]", "")
            ' Page 13 reuses strings 1545 to 1547 and 1549 from page 19 of the SM track, without
            ' the footnote.
            Case 13
                txtTitle = PSMGetString(1529)
                txt1 = PSMGetString(1545)
                txt2 = PSMGetString(1546)
                txt3 = PSMGetString(1549)
                txt4 = PSMGetString(1547)
            Case 14
                ' In the Arabic locale, Last_Arab\SP2.jpg replaces the numbered image for the
                ' closing page.
                If CBizCom.GetLocale() = "Arabic" Then
                    imgPath = Application.StartupPath & "\" & tutBasePath & "\Last_Arab\SP2.jpg"
                End If
                txtTitle = PSMGetString(1514)
                txt1 = PSMGetString(1481)
                txt2 = PSMGetString(1482)
                txt3 = PSMGetString(1483)
                txt1 = txt1.Replace("[IMG1]", "")
                txt1 = txt1.Replace("[IMG2]", "")
                txt2 = txt2.Replace("[IMG1]", "")
                txt2 = txt2.Replace("[IMG2]", "")
        End Select

        WebBrowser1.Navigate("about:blank")
        txtMain = "<html>" & vbCrLf
        txtMain += "<head>" & vbCrLf
        txtMain += "<style>" & vbCrLf
        txtMain += "h1   {color:rgb(68,68,68);font-weight: normal;font-size: 30px;}" & vbCrLf
        If CBizCom.GetLocale() = "Arabic" Then
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;text-align:right;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;text-align:right;}" & vbCrLf
        Else
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        End If
        ' There is no h5 rule here, since no SP2 layout uses h5.
        txtMain += "h4   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        txtMain += "</style>" & vbCrLf
        txtMain += "</head>" & vbCrLf
        txtMain += "<body background='" & imgPath & "' border=0>" & vbCrLf
        txtMain += "<table width=100%  border=0>" & vbCrLf
        Select Case curPage
            Case 1
                ' Page 1 puts the title in a nested table with a 25 pixel indent and places txt1
                ' and txt2 in two columns. The right column then holds txt3 and, seven line breaks
                ' further down, a right-aligned txt4.
                txtMain += "<tr><td></td><td  colspan=3 height=80>" & vbCrLf
                txtMain += "<table width=100% border=0><tr><td width=25></td><td>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                txtMain += "<tr><td height=25 width=52></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                txtMain += "<tr><td height=25 ></td><td width=280 valign=top>" & vbCrLf
                txtMain += "</td><td width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<table width=100% border=0><tr><td width=25></td><td>" & vbCrLf
                txtMain += "<h3>" & txt3 & "</h3>" & vbCrLf
                txtMain += "<br><br><br><br><br><br><br><h3 align=right>" & txt4 & "</h3>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 2
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 3
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 4
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 5
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 6
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 7
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                ' Pages 7 and 8 print a single wide cell that spans three columns.
                txtMain += "<tr><td height=25 width=56></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td></tr>" & vbCrLf

            Case 8
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td></tr>" & vbCrLf

            Case 9
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=15 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 10
                txtMain += "<tr><td height=15 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=60 width=56></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=150></td><td valign=top align=right>" & vbCrLf
                txtMain += "<table width=350><tr><td>" & vbCrLf
                ' The align attribute on this h3 right-aligns txt2 in every locale, not only
                ' Arabic.
                txtMain += "<h3 align=right>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 11
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=30></td><td width=300 valign=top>" & vbCrLf
                txtMain += "<h3>" & txt1 & "</h3>" & vbCrLf
                txtMain += "</td><td height=25 width=10></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                ' The second row of page 11 puts txt3 at the top of a 270 pixel row under txt1,
                ' and txt4 bottom-aligned under txt2.
                txtMain += "<tr><td height=270 ></td><td   valign=top>" & vbCrLf
                txtMain += "<h3>" & txt3 & "</h3>" & vbCrLf
                txtMain += "</td><td ></td><td width=* valign=bottom>" & vbCrLf
                txtMain += "<h3>" & txt4 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 12
                txtMain += "<tr><td height=20 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=46></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h3>" & txt1 & "</h3>" & vbCrLf
                txtMain += "</td><td height=25 width=70></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "<h3>" & txt3 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 13
                txtMain += "<tr><td height=30 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=20 width=56></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                txtMain += "<tr><td height=20></td><td>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                txtMain += "<tr><td height=200></td><td valign=top>" & vbCrLf
                txtMain += "<table width=100% border=0><tr>" & vbCrLf
                ' txt3 sits at the bottom of a 210 pixel cell, and txt4 at the top of the next
                ' cell.
                txtMain += "<td height=210 valign=bottom width=300><h4>" & txt3 & "</h4></td>" & vbCrLf
                txtMain += "<td valign=top><h3>" & txt4 & "</h3></td>" & vbCrLf
                txtMain += "</tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 14
                ' The closing page uses the same mirrored nested table as the last SM page.
                txtMain += "<table width=100% height=90% border=0><tr>" & vbCrLf
                If CBizCom.GetLocale() = "Arabic" Then
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td><td width=330></td></tr></table>" & vbCrLf
                Else
                    txtMain += "<td width=330></td>" & vbCrLf
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td></tr></table>" & vbCrLf
                End If

        End Select
        txtMain += "</table>" & vbCrLf
        txtMain += "</body>" & vbCrLf
        txtMain += "<html>"
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write(txtMain)
        WebBrowser1.Refresh()


    End Sub

    ''' <summary>
    ''' Renders one page of the SP1 track, pages 1 to 12, in the same two passes as the other track
    ''' renderers. Its body strings for pages 1 to 10 are the ones SetTutImageSP2 uses, under titles
    ''' 1460 and 1471.
    ''' </summary>
    Sub SetTutImageSP()
        If ObvanorModelCodeLast = 999 Then ObvanorModelCodeLast = 2

        Dim imgPath As String = TutFullPathPage()

        Dim txtMain As String
        Dim mainColor As Color = Color.FromArgb(255, 218, 67, 72)
        Dim textColor As Color = Color.FromArgb(255, 68, 68, 68)
        Dim txtTitle As String = ""
        Dim txt1, txt2, txt3, txt4 As String
        txt1 = "" : txt2 = "" : txt3 = "" : txt4 = ""
        Select Case curPage
            Case 1
                ' Uses the same four body strings as page 1 of SP2; only the title string differs.
                txtTitle = PSMGetString(1460)
                txt1 = PSMGetString(1485)
                txt2 = PSMGetString(1486)
                txt3 = PSMGetString(1487)
                txt4 = PSMGetString(1488)
            Case 2
                txtTitle = PSMGetString(1460) & " -Windows 10"
                txt1 = PSMGetString(1490)
            Case 3
                txtTitle = PSMGetString(1460)
                txt1 = PSMGetString(1491)
                txt2 = PSMGetString(1492)
            Case 4
                txtTitle = PSMGetString(1460) & " -Windows 8"
                txt1 = PSMGetString(1490)
            Case 5
                txtTitle = PSMGetString(1460)
                txt1 = PSMGetString(1491)
                txt2 = PSMGetString(1492)
            Case 6
                txtTitle = PSMGetString(1460) & " -Windows 7/XP/Vista"
                txt1 = PSMGetString(1490)
            Case 7, 8
                txtTitle = PSMGetString(1460)
                txt1 = PSMGetString(1550)
                txt2 = PSMGetString(1492)
            Case 9
                txtTitle = PSMGetString(1471)
                txt1 = PSMGetString(1496)
            Case 10
                txtTitle = PSMGetString(1471)
                txt1 = PSMGetString(1497)
                txt2 = PSMGetString(1498)
            ' As in SP2, the title string is also txt1, and only txt1 to txt3 are laid out.
            Case 11
                txtTitle = PSMGetString(1477)
                txt1 = PSMGetString(1477)
                txt2 = PSMGetString(1479)
                txt3 = PSMGetString(1478)
                ' Strips the image tokens from txt2 so they do not appear as text.
                txt2 = txt2.Replace("[IMG1]", "")
                txt2 = txt2.Replace("[IMG2]", "")
                txt2 = txt2.Replace("[IMG3]", "")
                txt2 = txt2.Replace("[IMG4]", "")
            Case 12
                If CBizCom.GetLocale() = "Arabic" Then
                    ' In the Arabic locale, Last_Arab\SP1.jpg replaces the numbered image for the
                    ' closing page.
                    imgPath = Application.StartupPath & "\" & tutBasePath & "\Last_Arab\SP1.jpg"
                End If
                txtTitle = PSMGetString(1514)
                txt1 = PSMGetString(1481)
                txt2 = PSMGetString(1482)
                txt3 = PSMGetString(1483)
                txt1 = txt1.Replace("[IMG1]", "")
                txt1 = txt1.Replace("[IMG2]", "")
                txt2 = txt2.Replace("[IMG1]", "")
                txt2 = txt2.Replace("[IMG2]", "")
        End Select

        WebBrowser1.Navigate("about:blank")
        txtMain = "<html>" & vbCrLf
        txtMain += "<head>" & vbCrLf
        txtMain += "<style>" & vbCrLf
        txtMain += "h1   {color:rgb(68,68,68);font-weight: normal;font-size: 30px;}" & vbCrLf
        If CBizCom.GetLocale() = "Arabic" Then
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;text-align:right;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;text-align:right;}" & vbCrLf
        Else
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;}" & vbCrLf
            txtMain += "h3   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        End If
        txtMain += "h4   {color:rgb(68,68,68);font-weight: normal;font-size: 16px;}" & vbCrLf
        txtMain += "</style>" & vbCrLf
        txtMain += "</head>" & vbCrLf
        txtMain += "<body background='" & imgPath & "' border=0>" & vbCrLf
        txtMain += "<table width=100%  border=0>" & vbCrLf
        Select Case curPage
            Case 1
                txtMain += "<tr><td></td><td  colspan=3 height=80>" & vbCrLf
                txtMain += "<table width=100% border=0><tr><td width=25></td><td>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                txtMain += "<tr><td height=25 width=52></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

                ' The right column of page 1 nests two tables, with txt3 in a 24 pixel row and
                ' txt4 at the bottom of a 170 pixel row. SP2 uses line breaks and a right-aligned
                ' h3 there instead.
                txtMain += "<tr><td height=25></td><td valign=top>" & vbCrLf
                txtMain += "</td><td  ></td><td width=* valign=top>" & vbCrLf
                txtMain += "<table width=100% border=0><tr><td width=20></td><td>" & vbCrLf
                txtMain += "<table border=0 width=100% height=100%><tr><td height=24>" & vbCrLf
                txtMain += "<h3>" & txt3 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=170 valign=bottom>" & vbCrLf
                txtMain += "<h4>" & txt4 & "</h4>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf


            Case 2
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 3
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 4
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 5
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=280 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 6
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=5 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 7
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td></tr>" & vbCrLf

            Case 8
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=56></td><td width=* colspan=3 valign=top>" & vbCrLf
                txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                txtMain += "</td><td height=25 width=56></td></tr>" & vbCrLf

            Case 9
                txtMain += "<tr><td colspan=2></td><td height=74>" & vbCrLf
                txtMain += "<h1>" & txtTitle & "</h1>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=15 width=50></td><td width=20></td><td></td></tr>" & vbCrLf
                txtMain += "<tr><td height=40></td><td colspan=2>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 10
                txtMain += "<tr><td height=15 colspan=2></td></tr>" & vbCrLf
                txtMain += "<tr><td height=60 width=56></td><td>" & vbCrLf
                txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                txtMain += "<tr><td height=150></td><td valign=top align=right>" & vbCrLf
                txtMain += "<table width=350><tr><td>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr></table>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf

            Case 11
                txtMain += "<tr><td height=40 colspan=4></td></tr>" & vbCrLf
                txtMain += "<tr><td height=25 width=30></td><td width=300 valign=top>" & vbCrLf
                txtMain += "<h3>" & txt1 & "</h3>" & vbCrLf
                txtMain += "</td><td height=25 width=55></td><td width=* valign=top>" & vbCrLf
                txtMain += "<h3>" & txt2 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf
                ' txt3 spans the three right-hand columns at the bottom of a 270 pixel row.
                txtMain += "<tr><td height=270 ></td><td   valign=bottom colspan=3>" & vbCrLf
                txtMain += "<h3>" & txt3 & "</h3>" & vbCrLf
                txtMain += "</td></tr>" & vbCrLf


            ' The closing page is laid out like the final SM and SP2 pages.
            Case 12
                txtMain += "<table width=100% height=90% border=0><tr>" & vbCrLf
                If CBizCom.GetLocale() = "Arabic" Then
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td><td width=330></td></tr></table>" & vbCrLf
                Else
                    txtMain += "<td width=330></td>" & vbCrLf
                    txtMain += "<td width=* valign=bottom>" & vbCrLf
                    txtMain += "<h2>" & txt1 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt2 & "</h2>" & vbCrLf
                    txtMain += "<h2>" & txt3 & "</h2>" & vbCrLf
                    txtMain += "</td></tr></table>" & vbCrLf
                End If

        End Select
        txtMain += "</table>" & vbCrLf
        txtMain += "</body>" & vbCrLf
        txtMain += "<html>"
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write(txtMain)
        WebBrowser1.Refresh()


    End Sub

    ''' <summary>
    ''' Renders a welcome page, with the title and text chosen by curPage. The title is centred in
    ''' the accent red, and the text sits in a 242 pixel column beside a 410 pixel spacer. Page 9
    ''' adds a row of three hand-cursor cells above the text.
    ''' </summary>
    Sub SetTutImageIntro()

        Dim imgPath As String = TutFullPathPage()
        Dim txtMain As String
        Dim mainColor As Color = Color.FromArgb(255, 218, 67, 72)
        Dim textColor As Color = Color.FromArgb(255, 68, 68, 68)

        ' The default title and text are literal strings that remain only when curPage is outside
        ' 1 to 10; every page from 1 to 10 replaces both.
        Dim txtTitle As String
        txtTitle = "환영합니다!"
        Dim text1 As String
        text1 = "<b>Obvanor Smartpen</b>과 <br><br><b>Obvanor Smartmarker</b>는<br><br> 종이 또는<br><br> 화이트보드에 쓴 노트를<br><br> 디지털화하고, 가치를<br><br> 높여주며, 정리하고 공유할 <br><br>수 있도록 해 줍니다."
        ' Only the WELCOME case is handled, and SetTutImage calls this method only for that track.
        Select Case tutType
            Case EnumTutType.WELCOME
                Select Case curPage
                    Case 1
                        txtTitle = PSMGetString(1428)
                        text1 = PSMGetString(1429)
                    Case 2
                        txtTitle = PSMGetString(1430)
                        text1 = PSMGetString(1431)
                        text1 += "<br><br>" & PSMGetString(1432)
                    Case 3
                        txtTitle = PSMGetString(1433)
                        text1 = PSMGetString(1434)
                        text1 += "<br><br>" & PSMGetString(1435)
                    Case 4
                        txtTitle = PSMGetString(1436)
                        text1 = PSMGetString(1437)
                        text1 += "<br><br>" & PSMGetString(1438)
                    Case 5
                        txtTitle = PSMGetString(1439)
                        text1 = PSMGetString(1440)
                        text1 += "<br><br>" & PSMGetString(1441)
                    Case 6
                        txtTitle = PSMGetString(1442)
                        text1 = PSMGetString(1443)
                        text1 += "<br><br>" & PSMGetString(1444)
                        text1 += "<br><br>" & PSMGetString(1445)
                    Case 7
                        txtTitle = PSMGetString(1446)
                        text1 = PSMGetString(1447)
                        text1 += "<br><br>" & PSMGetString(1448)
                    Case 8
                        txtTitle = PSMGetString(1449)
                        text1 = PSMGetString(1450)
                        text1 += "<br><br>" & PSMGetString(1452)
                    Case 9
                        txtTitle = PSMGetString(1453)
                        text1 = PSMGetString(1454)
                        ' Page 9 joins its two strings with one line break, where the other pages
                        ' use two.
                        text1 += "<br>" & PSMGetString(1455)
                    Case 10
                        txtTitle = PSMGetString(1456)
                        ' Page 10 reuses 1431, the opening body string of page 2.
                        text1 = PSMGetString(1431)
                        text1 += "<br><br>" & PSMGetString(1458)
                        text1 += "<br><br>" & PSMGetString(1459)
                End Select

        End Select

        WebBrowser1.Navigate("about:blank")
        txtMain = "<html>" & vbCrLf
        txtMain += "<head>" & vbCrLf
        txtMain += "<style>" & vbCrLf
        ' Welcome titles use the accent red rgb(218,67,72), where the track pages use grey.
        txtMain += "h1   {color:rgb(218,67,72);font-weight: normal;font-size: 30px;}" & vbCrLf
        If CBizCom.GetLocale() = "Arabic" Then
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;text-align:right;}" & vbCrLf
        Else
            txtMain += "h2   {color:rgb(68,68,68);font-weight: normal;font-size: 22px;}" & vbCrLf
        End If
        txtMain += "</style>" & vbCrLf
        txtMain += "</head>" & vbCrLf
        txtMain += "<body background='" & imgPath & "'>" & vbCrLf
        ' In the outer table, the first row holds the centred title in a 90 pixel cell that spans
        ' all three columns.
        txtMain += "<table width=100%  border=0>" & vbCrLf
        txtMain += "<tr><td height=90 colspan=3>" & vbCrLf
        txtMain += "<h1 align=center>" & txtTitle & "</h1>" & vbCrLf
        txtMain += "</td></tr>" & vbCrLf

        ' On page 9, a 572 by 164 table of three empty cells shows a hand cursor. The cells hold
        ' no links, because track switching happens in WndProc on the last welcome page. This
        ' layout therefore serves as the chooser only when the welcome folder holds exactly 9
        ' files.
        If curPage = 9 Then
            txtMain += "<tr><td colspan=3 height=200 align=center>" & vbCrLf
            txtMain += "<table width=572 height=164 border=0>" & vbCrLf
            txtMain += "<tr><td style=""cursor:pointer;cursor:hand"" ></td>" & vbCrLf
            txtMain += "<td style=""cursor:pointer;cursor:hand""></td>" & vbCrLf
            txtMain += "<td style=""cursor:pointer;cursor:hand""></td>" & vbCrLf
            txtMain += "</tr>" & vbCrLf
            txtMain += "</table>" & vbCrLf
            txtMain += "</td></tr>" & vbCrLf
            txtMain += "<tr><td width=10></td><td align='center'>" & vbCrLf
            txtMain += "<h2>" & vbCrLf
            txtMain += text1 & vbCrLf
            txtMain += "</h2>" & vbCrLf
            txtMain += "</td><td width=10></td></tr>" & vbCrLf
        Else

            txtMain += "<tr><td colspan=3 height=20></td></tr>" & vbCrLf
            ' Arabic puts the text column first and the 410 pixel spacer after it, while other
            ' locales put the spacer first, which mirrors the layout.
            If CBizCom.GetLocale() = "Arabic" Then
                txtMain += "<tr><td width=242>" & vbCrLf
                txtMain += "<h2>" & vbCrLf
                txtMain += text1 & vbCrLf
                txtMain += "</h2>" & vbCrLf
                txtMain += "</td><td width=410></td><td width=*></td></tr>" & vbCrLf
            Else
                txtMain += "<tr><td width=410></td><td width=242>" & vbCrLf
                txtMain += "<h2>" & vbCrLf
                txtMain += text1 & vbCrLf
                txtMain += "</h2>" & vbCrLf
                txtMain += "</td><td width=*></td></tr>" & vbCrLf
            End If
        End If
        txtMain += "</table>" & vbCrLf
        txtMain += "</body>" & vbCrLf
        txtMain += "<html>"
        If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write(txtMain)
        WebBrowser1.Refresh()

    End Sub

    ''' <summary>
    ''' Draws text inside rect, then advances rect past it by adding the measured width of the drawn
    ''' range to X and taking it from Width. For example, rect X 10 and Width 200 with a string
    ''' measuring 48 pixels leave X 58 and Width 152. Because rect is ByRef, a caller can draw
    ''' several pieces in a row.
    ''' </summary>
    Private Sub DrawString(ByVal g As Graphics, ByVal brush As Brush, ByRef rect As Rectangle, ByVal format As StringFormat, ByVal text As String, ByVal font As Font)
        ' The measuring range is set on a clone, so the caller's StringFormat is neither changed
        ' nor disposed.
        Using formatClone As StringFormat = CType(format.Clone, StringFormat)
            'フォーマットの測定可能な文字範囲を指定する。
            formatClone.SetMeasurableCharacterRanges(New CharacterRange() {New CharacterRange(0, text.Length)})
            '文字範囲の座標を取得する。
            Dim regions() As System.Drawing.Region = g.MeasureCharacterRanges(text, font, rect, formatClone)
            '文字列を描画する。
            g.DrawString(text, font, brush, rect, format)

            '描画した文字列の幅を求める。
            Dim stringWidth As Integer = CInt(regions(0).GetBounds(g).Width)
            '描画領域を減じる。
            rect.X += stringWidth
            rect.Width -= stringWidth
        End Using
    End Sub

    Public Sub LoadTextIntro()

    End Sub

    ''' <summary>
    ''' Handles both the button and its label. On the last page or beyond, it closes the form;
    ''' otherwise it advances one page, renders it and refreshes the buttons. For example, if the SM
    ''' folder has 20 files, a click on page 20 closes the form.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click, lblNext.Click
        ' Uses >= so that a page count of 0 still ends the tutorial on the first click.
        If curPage >= TutLastPage() Then
            Me.Close()
        Else
            curPage += 1
            SetTutImage()
            SetButtonStatus()
        End If

    End Sub

    ''' <summary>
    ''' The lower bound relies on SetButtonStatus, which hides both previous controls on page 1 so
    ''' they receive no clicks there.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click, lblPrev.Click
        curPage -= 1
        SetTutImage()
        SetButtonStatus()
    End Sub

    ''' <summary>
    ''' Keeps the controls in step with curPage, so call it after every page change. On the last
    ''' page the Next label reads string 1015 and btnNext shows the exit image, matching
    ''' btnNext_Click, which closes the form; otherwise the label reads 1008 and shows the next
    ''' image.
    ''' </summary>
    Sub SetButtonStatus()
        If curPage >= TutLastPage() Then
            lblNext.Text = PSMGetString(1015)
            ' Right alignment keeps the end of the caption next to btnNext, since the label's
            ' position was fixed at load.
            lblNext.TextAlign = ContentAlignment.TopRight
            btnNext.BackgroundImage = My.Resources.exit_btn
        Else
            lblNext.Text = PSMGetString(1008)
            lblNext.TextAlign = ContentAlignment.TopLeft
            btnNext.BackgroundImage = My.Resources.next_btn
        End If

        ' Prev is hidden only on page 1, where every track starts, including after a switch in
        ' WndProc.
        If curPage = 1 Then
            btnPrev.Visible = False
            lblPrev.Visible = False
        Else
            btnPrev.Visible = True
            lblPrev.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows a hand cursor for the form while the pointer is over btnNext or its label.
    ''' </summary>
    Private Sub btnNext_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.MouseEnter, lblNext.MouseEnter

        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub btnNext_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.MouseLeave, lblNext.MouseLeave

    End Sub

    ''' <summary>
    ''' Shows a hand cursor for the form while the pointer is over btnPrev or its label.
    ''' </summary>
    Private Sub btnPrev_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.MouseEnter,
lblPrev.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub btnPrev_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.MouseLeave,
    lblPrev.MouseLeave
    End Sub

    ''' <summary>
    ''' Track identifiers. WELCOME is 0, so it is the default value of tutType, and folder names
    ''' come from TutFolder rather than from these names.
    ''' </summary>
    Enum EnumTutType
        WELCOME
        SP1
        SP2
        SM
    End Enum


    ''' <summary>
    ''' Lets the last welcome page act as a chooser. WM_MOUSEACTIVATE reaches the form when a button
    ''' is pressed over it or, through default handling, over a child such as the browser. The
    ''' pointer position is converted to client coordinates and tested against rectSP2, rectSM and
    ''' rectSP in that order, so the first hit wins where they overlap.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case &H21 'WM_MOUSEACTIVATE
                ' Acts only on the welcome track's last page; on any other page the message goes
                ' straight to the base handler.
                If tutType = EnumTutType.WELCOME And Me.curPage = lastWPage Then
                    Dim pt As Point = Me.PointToClient(Control.MousePosition())
                    ' Logs the client coordinates of each click on that page.
                    ConsoleWriteLine("mouseX = " & pt.X.ToString & " Y=" & pt.Y.ToString)
                    If rectSP2.Contains(pt) Then
                        tutType = EnumTutType.SP2
                        ' Resetting the page before rendering is needed because curPage still
                        ' holds the welcome page number, which would otherwise pick a page of the
                        ' new track.
                        curPage = 1
                        SetTutImage()
                        SetButtonStatus()
                    ElseIf rectSM.Contains(pt) Then
                        tutType = EnumTutType.SM
                        curPage = 1
                        SetTutImage()
                        SetButtonStatus()
                    ElseIf rectSP.Contains(pt) Then
                        tutType = EnumTutType.SP1
                        curPage = 1
                        SetTutImage()
                        SetButtonStatus()

                    End If
                End If

        End Select
        ' Every message, including the handled activation, still goes to the base handler, so
        ' normal activation and click processing continue.
        MyBase.WndProc(m)
    End Sub

End Class
