'***********************************************************************************
'　H7816RS 旅行手配別予約実績一覧　帳票
'　gintPrintType　1:表示(プレビュー)　2:即印字　3:ＰＤＦ(gobjCommDB.mstrCSV_Write_File_Name)
'　gdtbMain を(並べ替え済みのまま)Ａ４横に一頁 mintLINE_MAX 行で描く。
'***********************************************************************************
Public Class mFrmRptPrint
    Inherits Form

    ''' <summary>
    ''' EndPrint sets it to the last page printed, and subPDF_Write sets it after each page, so the
    ''' caller can read it once the form has closed.
    ''' </summary>
    Public mintPageCnt As Integer               '最後に描き終えた頁数

    ''' <summary>
    ''' Drives both the page count in Load and the row range in FncPage_Draw; 105 + 35 × 19 = 770
    ''' puts the last row's bottom rule at 789, inside the 827-high page.
    ''' </summary>
    Const mintLINE_MAX As Integer = 35          '一頁の明細行数
    Const mintLINE_H As Integer = 19            '行の高さ(1/100インチ)
    Const mintDPI As Integer = 200              '頁の画像の解像度

    ''' <summary>
    ''' Shared by the preview and direct print; its BeginPrint, PrintPage and EndPrint handlers do
    ''' all the drawing for both.
    ''' </summary>
    Private WithEvents mobjPrintDoc As New System.Drawing.Printing.PrintDocument
    Private WithEvents mtmrStart As New Timer With {.Interval = 100}
    Private mobjPreview As PrintPreviewControl
    Private mlblPage As Label
    ''' <summary>
    ''' Page counter for one print run, reset in BeginPrint and advanced in PrintPage; it is
    ''' separate from the preview's zero-based StartPage.
    ''' </summary>
    Private mintPage As Integer                 '描いている頁
    Private mintPageMax As Integer              '全頁数
    Private mstrTenpo As String                 '店舗
    Private mstrDate As String                  '作成日
    Private mobjFont As Font
    Private mobjFontTitle As Font

    '列の幅(1/100インチ)
    Private mintColW() As Integer = {72, 56, 40, 127, 120, 85, 35, 92, 70, 100, 70, 55, 55, 55, 55}

    '**********************************************************************************
    '　機能：フォームの設定(ハンドルを作り直す設定は Load ですると Mono では Load がもう一度来る)
    '**********************************************************************************
    Public Sub New()
        ' Lets the form's KeyDown see Escape, PageUp and PageDown while the preview control has
        ' the focus.
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub
    '**********************************************************************************
    '　機能：初期処理。用紙・プリンター・フォントを決め、表示以外は mtmrStart で処理して閉じる
    '**********************************************************************************
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objPaper As System.Drawing.Printing.PaperSize

        ' Sizes are in hundredths of an inch, so 22 for the title is 22 / 100 × 72 ≈ 15.8 pt.
        mobjFont = FncFont_Get(12.5, FontStyle.Regular)
        mobjFontTitle = FncFont_Get(22, FontStyle.Bold)
        mstrDate = "作成日：" & Format(Now, "yyyy/MM/dd HH:mm")
        mstrTenpo = "店舗："
        ' Every page's header shows the store of the first row; with no rows the label stays as
        ' the bare prefix.
        If gdtbMain.Rows.Count > 0 Then
            ' The code is padded to five digits, so 12 prints as 00012, followed by the name from
            ' the TENPO master.
            mstrTenpo = mstrTenpo & Format(CInt(gdtbMain.Rows(0).Item("TENPO")), "00000") & "　" & _
                        gFncTenpo_NM_Get(CLng(gdtbMain.Rows(0).Item("TENPO")))
        End If
        ' Ceiling division: 70 rows gives (70 + 34) \ 35 = 2 pages, 71 gives 3, and 0 rows gives
        ' 1, so an empty report still prints one page of headings.
        mintPageMax = Math.Max(1, (gdtbMain.Rows.Count + mintLINE_MAX - 1) \ mintLINE_MAX)

        With mobjPrintDoc
            .DocumentName = gHeaderTitle
            ' An empty name leaves the document on the system default printer.
            If gstrPrinterNm <> "" Then
                .PrinterSettings.PrinterName = gstrPrinterNm
            End If
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                'Mono は横を CUPS の landscape で渡し、２頁目から回ってしまうので、横長の用紙で縦のまま
                .DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("A4", 1169, 827)
            Else
                ' The printer's own A4 entry is searched for; if it lists none, its default paper
                ' size stays in place.
                .DefaultPageSettings.Landscape = True
                For Each objPaper In .PrinterSettings.PaperSizes
                    If objPaper.Kind = System.Drawing.Printing.PaperKind.A4 Then
                        .DefaultPageSettings.PaperSize = objPaper
                        Exit For
                    End If
                Next
            End If
        End With

        Me.Text = gHeaderTitle
        ' Preview builds the viewer now and stays open; every other value shows a small caption
        ' window and leaves the work to the timer.
        If gintPrintType = 1 Then
            subPreview_Set()
        Else
            Me.ClientSize = New Size(300, 60)
            Me.Controls.Add(New Label With {.Text = gHeaderTitle, .Dock = DockStyle.Fill, _
                                            .TextAlign = ContentAlignment.MiddleCenter})
            mtmrStart.Start()
        End If
    End Sub
    '**********************************************************************************
    '　機能：即印字・ＰＤＦ。モーダルのループに入ってから(Mono は Shown がハンドル作成前)処理して閉じる
    '**********************************************************************************
    Private Sub mtmrStart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtmrStart.Tick
        ' Stopping first makes the tick run once even when printing takes longer than the 100 ms
        ' interval.
        mtmrStart.Stop()
        Select Case gintPrintType
            Case 2  '即印字
                ' StandardPrintController sends the pages without the default progress dialog.
                mobjPrintDoc.PrintController = New System.Drawing.Printing.StandardPrintController
                mobjPrintDoc.Print()
            Case 3  'ＰＤＦ
                subPDF_Write(gobjCommDB.mstrCSV_Write_File_Name)
        End Select
        ' The form closes after the work is done, so ShowDialog returns as soon as printing or the
        ' PDF has finished.
        Me.Close()
    End Sub
    Private Sub mFrmRptPrint_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The timer, document and both fonts belong to this form and are released here; the fonts
        ' were created in Load.
        mtmrStart.Dispose()
        mobjPrintDoc.Dispose()
        mobjFont.Dispose()
        mobjFontTitle.Dispose()
    End Sub
    '**********************************************************************************
    '　機能：表示。プレビューと頁送り(PageUp/PageDown・ボタン)、Esc・閉じるで終了
    '**********************************************************************************
    Private Sub subPreview_Set()
        Dim pnlTop As New Panel With {.Dock = DockStyle.Top, .Height = 34}
        Dim btnPrev As New Button With {.Text = "前頁", .Location = New Point(8, 4), .Size = New Size(80, 26)}
        Dim btnNext As New Button With {.Text = "次頁", .Location = New Point(94, 4), .Size = New Size(80, 26)}
        Dim btnClose As New Button With {.Text = "閉じる", .Location = New Point(200, 4), .Size = New Size(80, 26)}

        mlblPage = New Label With {.Location = New Point(300, 9), .AutoSize = True}
        AddHandler btnPrev.Click, Sub() subPage_Move(-1)
        AddHandler btnNext.Click, Sub() subPage_Move(1)
        AddHandler btnClose.Click, Sub() Me.Close()
        pnlTop.Controls.AddRange(New Control() {btnPrev, btnNext, btnClose, mlblPage})

        ' Because the preview uses mobjPrintDoc, it runs BeginPrint, PrintPage and EndPrint itself
        ' to render every page.
        mobjPreview = New PrintPreviewControl With {.Dock = DockStyle.Fill, .Document = mobjPrintDoc, .AutoZoom = True}
        ' Adding the Fill control before the Top panel lets the panel dock first, so the preview
        ' fills only the space below the button strip.
        Me.Controls.Add(mobjPreview)
        Me.Controls.Add(pnlTop)
        Me.Bounds = Screen.PrimaryScreen.WorkingArea
        ' A step of 0 only sets the label for the first page.
        subPage_Move(0)
    End Sub
    Private Sub subPage_Move(ByVal intStep As Integer)
        ' StartPage is zero-based, while the label shows pages from 1.
        Dim intPage As Integer = mobjPreview.StartPage + intStep

        ' The page is clamped to the valid range: with 3 pages, Next on the last page gives 3,
        ' which is clamped back to 2 and shown as 3 / 3.
        intPage = Math.Max(0, Math.Min(mintPageMax - 1, intPage))
        mobjPreview.StartPage = intPage
        mlblPage.Text = (intPage + 1) & " / " & mintPageMax & " ページ"
    End Sub
    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.PageDown
                ' The page keys act only in preview mode, the only mode in which mobjPreview and
                ' mlblPage are created.
                If gintPrintType = 1 Then subPage_Move(1)
            Case Keys.PageUp
                If gintPrintType = 1 Then subPage_Move(-1)
        End Select
    End Sub
    '**********************************************************************************
    '　機能：PrintDocument(表示・即印字)の頁ごとの描画。描いた画像を 1/100インチ単位で貼る
    '**********************************************************************************
    Private Sub mobjPrintDoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles mobjPrintDoc.BeginPrint
        ' Preview and direct print each run the document again, so without this reset page numbers
        ' and row ranges would carry on from the last run.
        mintPage = 0
    End Sub
    Private Sub mobjPrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles mobjPrintDoc.PrintPage
        mintPage = mintPage + 1
        ' Each page is first drawn at full resolution as an image and then scaled onto the printer
        ' page.
        Using bmpPage As Bitmap = FncPage_Draw(mintPage)
            ' The 2338 × 1654 pixel image is drawn into 1169 × 827 of the printer Graphics'
            ' default hundredths of an inch, filling the A4 landscape sheet.
            e.Graphics.DrawImage(bmpPage, 0, 0, 1169, 827)
        End Using
        ' Stops after mintPageMax pages, so an empty report still prints its one heading page.
        e.HasMorePages = mintPage < mintPageMax
    End Sub
    Private Sub mobjPrintDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles mobjPrintDoc.EndPrint
        mintPageCnt = mintPage
        If gintPrintType = 1 Then
            'Mono はプレビュー作成中の「Printing」画面にキー入力が残るので、プレビューに戻す
            Me.BeginInvoke(New MethodInvoker(Sub() mobjPreview.Focus()))
        End If
    End Sub
    '**********************************************************************************
    '　機能：ＰＤＦ。一頁一画像で書出す
    '**********************************************************************************
    Private Sub subPDF_Write(ByVal strFileName As String)
        ' All pages are kept in memory, and the file is written once by Save at the end.
        Dim objPdf As New PdfSharp.Pdf.PdfDocument
        Dim objPdfPage As PdfSharp.Pdf.PdfPage
        Dim intPage As Integer

        objPdf.Info.Title = gHeaderTitle
        For intPage = 1 To mintPageMax
            Using bmpPage As Bitmap = FncPage_Draw(intPage)
                Using stmPng As New IO.MemoryStream
                    ' The PNG is rewound so that XImage.FromStream reads it from its first byte.
                    bmpPage.Save(stmPng, System.Drawing.Imaging.ImageFormat.Png)
                    stmPng.Position = 0
                    objPdfPage = objPdf.AddPage()
                    ' Each PDF page is 297 × 210 mm, and the image is stretched over its full
                    ' width and height in points.
                    objPdfPage.Width = PdfSharp.Drawing.XUnit.FromMillimeter(297)
                    objPdfPage.Height = PdfSharp.Drawing.XUnit.FromMillimeter(210)
                    Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(objPdfPage), _
                          objImage As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(stmPng)
                        gfx.DrawImage(objImage, 0, 0, objPdfPage.Width.Point, objPdfPage.Height.Point)
                    End Using
                End Using
            End Using
            ' Updated per page, so after an exception it still shows how many pages were built.
            mintPageCnt = intPage
        Next
        objPdf.Save(strFileName)
    End Sub
    '**********************************************************************************
    '　機能：一頁を mintDPI の画像に描く。表示・即印字・ＰＤＦ共通
    '　　　　座標は 1/100インチ、Ａ４横 1169×827。(Mono の印刷の Graphics は枠付きの
    '　　　　DrawString を正しく描かないので、どれも画像に描いてから使う)
    '　引数：intPage :頁(1～)
    '**********************************************************************************
    Private Function FncPage_Draw(ByVal intPage As Integer) As Bitmap
        ' At 200 dpi this is 2338 × 1654 pixels, one A4 landscape page.
        Dim bmpPage As New Bitmap(1169 * mintDPI \ 100, 827 * mintDPI \ 100)
        Dim g As Graphics
        ' LineLimit shows only lines that fit whole in the cell, and character trimming cuts long
        ' text instead of spilling it into the next column; sfRight never wraps.
        Dim sfLeft As New StringFormat With {.FormatFlags = StringFormatFlags.LineLimit, .Trimming = StringTrimming.Character}
        Dim sfRight As New StringFormat With {.FormatFlags = StringFormatFlags.NoWrap, .Alignment = StringAlignment.Far}
        Dim sfCenter As New StringFormat With {.Alignment = StringAlignment.Center}
        Dim dtrTarget As DataRow
        Dim strItem() As String
        Dim intI As Integer
        Dim intY As Integer
        Dim intLeft As Integer = 40
        Dim intRight As Integer = 1129

        bmpPage.SetResolution(mintDPI, mintDPI)
        g = Graphics.FromImage(bmpPage)
        g.Clear(Color.White)
        ' Pixel units scaled by mintDPI / 100 (2.0 here) let every coordinate below be given in
        ' hundredths of an inch, whatever mintDPI is.
        g.PageUnit = GraphicsUnit.Pixel
        g.ScaleTransform(mintDPI / 100, mintDPI / 100)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '見出し
        g.DrawString(gHeaderTitle, mobjFontTitle, Brushes.Black, New RectangleF(intLeft, 35, intRight - intLeft, 35), sfCenter)
        ' Date and page number are right-aligned on two lines, at y 40 and 40 + 19 = 59.
        g.DrawString(mstrDate, mobjFont, Brushes.Black, New RectangleF(intLeft, 40, intRight - intLeft, mintLINE_H), sfRight)
        g.DrawString(intPage & " ページ", mobjFont, Brushes.Black, New RectangleF(intLeft, 40 + mintLINE_H, intRight - intLeft, mintLINE_H), sfRight)
        g.DrawString(mstrTenpo, mobjFont, Brushes.Black, intLeft, 80)

        '項目名
        With gudt帳票ヘッダー項目Data(1)
            ' The first 15 names of entry 1 are the column heads, matching the 15 widths in
            ' mintColW and the 15 fields of each detail row.
            strItem = New String() {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, _
                                    .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9, .mstrHeaderNm10, _
                                    .mstrHeaderNm11, .mstrHeaderNm12, .mstrHeaderNm13, .mstrHeaderNm14, .mstrHeaderNm15}
        End With
        intY = 105
        ' Rules at 103 above the headings and at 124 below them frame the heading row.
        g.DrawLine(Pens.Black, intLeft, intY - 2, intRight, intY - 2)
        subLine_Draw(g, intY, strItem, sfLeft, sfRight)
        g.DrawLine(Pens.Black, intLeft, intY + mintLINE_H, intRight, intY + mintLINE_H)

        '明細
        For intI = (intPage - 1) * mintLINE_MAX To Math.Min(intPage * mintLINE_MAX, gdtbMain.Rows.Count) - 1
            dtrTarget = gdtbMain.Rows(intI)
            ' The first detail row sits at 124, and each later row is 19 lower.
            intY = intY + mintLINE_H
            ' An eight-digit integer is split by the format into 4/2/2 digits.
            strItem = New String() {Format(CInt(dtrTarget.Item("R_DATE")), "0000/00/00"), _
                                    CStr(dtrTarget.Item("YOUBI")), _
                                    Format(CInt(dtrTarget.Item("RS_TIME")) \ 100, "00:00"), _
                                    CStr(dtrTarget.Item("DANNAME1")), _
                                    CStr(dtrTarget.Item("RYOKOU_NM")), _
                                    CStr(dtrTarget.Item("SITEN_NM")), _
                                    Format(CInt(dtrTarget.Item("KYAKU")), "#0"), _
                                    CStr(dtrTarget.Item("TEN_TEL")), _
                                    CStr(dtrTarget.Item("TEN_NM")), _
                                    CStr(dtrTarget.Item("SYO1_NM")), _
                                    CStr(dtrTarget.Item("BUS_NM")), _
                                    CStr(dtrTarget.Item("TYPE_NM")), _
                                    CStr(dtrTarget.Item("PAT_NM")), _
                                    CStr(dtrTarget.Item("STATUS_NM")), _
                                    CStr(dtrTarget.Item("KUBN_NM"))}
            subLine_Draw(g, intY, strItem, sfLeft, sfRight)
        Next intI
        ' Closing rule under the last row; on a page with no rows intY is still 105, so it falls
        ' on the heading's own bottom rule at 124.
        g.DrawLine(Pens.Black, intLeft, intY + mintLINE_H, intRight, intY + mintLINE_H)
        g.Dispose()
        ' The caller owns the bitmap; both callers dispose of it with Using.
        Return bmpPage
    End Function
    '**********************************************************************************
    '　機能：一行を列の幅で描く(人数は右寄せ)
    '**********************************************************************************
    Private Sub subLine_Draw(ByVal g As Graphics, ByVal intY As Integer, ByVal strItem() As String, _
                             ByVal sfLeft As StringFormat, ByVal sfRight As StringFormat)
        Dim intI As Integer
        ' Columns start at the 40 margin; the widths add up to 1087, so the last column ends at
        ' 1127, just inside the 1129 right edge.
        Dim intX As Integer = 40

        For intI = 0 To strItem.Length - 1
            ' Each cell is inset by 2 on each side; column index 6, the KYAKU count, is the only
            ' one drawn right-aligned.
            g.DrawString(strItem(intI), mobjFont, Brushes.Black, _
                         New RectangleF(intX + 2, intY + 2, mintColW(intI) - 4, mintLINE_H), _
                         IIf(intI = 6, sfRight, sfLeft))
            intX = intX + mintColW(intI)
        Next intI
    End Sub
    '**********************************************************************************
    '　機能：日本語フォント。Windows の ＭＳ ゴシック、無ければ IPAGothic(Debian)
    '　大きさは描く単位(1/100インチ)で指定する。9pt = 12.5
    '**********************************************************************************
    Private Function FncFont_Get(ByVal sngSize As Single, ByVal intStyle As FontStyle) As Font
        Dim strName As String
        Dim objFont As Font

        '無いフォントは別のフォントになる(Mono は DejaVu Sans)ので名前で確かめる
        For Each strName In New String() {"ＭＳ ゴシック", "IPAGothic"}
            ' GraphicsUnit.World makes the size follow the scaled units of the Graphics it is
            ' drawn on, that is, hundredths of an inch.
            objFont = New Font(strName, sngSize, intStyle, GraphicsUnit.World)
            ' The family may also report its English name, which is accepted as a match.
            If objFont.Name = strName OrElse objFont.Name = "MS Gothic" Then
                Return objFont
            End If
            ' A font whose family did not match is released before the next name is tried.
            objFont.Dispose()
        Next
        ' When neither family exists, the generic sans serif is used at the same size and style.
        Return New Font(FontFamily.GenericSansSerif, sngSize, intStyle, GraphicsUnit.World)
    End Function
End Class
