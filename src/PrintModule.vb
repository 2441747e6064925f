' Prints or previews the contents of the DataGridView held in dgvPrint: a paged table, or, when
' that grid is named "dgvGraphName", a one-page chart of records over dates with a colour legend.
' SetpdDocument loads the saved paper, orientation and margins into the shared pdDocument and
' attaches the page handler, PrintSetupDialogShow lets the user change and save those settings,
' and Print runs the print dialog and the job. Every page passes through pdDocument_PrintPage,
' which checks the printer's hardware margins from GetPrtMargin, calls DrawData and, in preview,
' paints out strips the printer cannot reach. The calls share module state: CurrentPage and
' MaximumPage drive paging, PreviewFlag separates preview from a real print, and dgvPrint, its Tag
' string array and miPrint supply the data. GetFont shrinks a font until each caption or cell text
' fits its rectangle.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Module PrintModule

    ''' <summary>
    ''' Win32 GDI call that returns one capability of the device behind hdc, chosen by one of the
    ''' index constants below.
    ''' </summary>
    Public Declare Auto Function GetDeviceCaps Lib "gdi32.dll" Alias "GetDeviceCaps" (ByVal Phdc As IntPtr, ByVal cIndex As Integer) As Integer

    ''' <summary>
    ''' Offset from the physical paper edge to the start of the printable area, in device units.
    ''' </summary>
    Public Const PHYSICALOFFSETX As Integer = 112
    Public Const PHYSICALOFFSETY As Integer = 113

    ''' <summary>
    ''' Full paper size in device units; HORZRES and VERTRES give the printable area in device
    ''' pixels.
    ''' </summary>
    Public Const PHYSICALWIDTH As Integer = 110
    Public Const PHYSICALHEIGHT As Integer = 111
    Public Const HORZRES As Integer = 8
    Public Const VERTRES As Integer = 10

    ''' <summary>
    ''' Printable area in millimetres; GetPrtMargin divides the pixel counts by these to get pixels
    ''' per millimetre.
    ''' </summary>
    Public Const HORZSIZE As Integer = 4
    Public Const VERTSIZE As Integer = 6

    ''' <summary>
    ''' Paper size and the unprintable strip on each edge, all in whole millimetres, as filled in by
    ''' GetPrtMargin.
    ''' </summary>
    Public Structure PrintMargin

        Public Top As Integer
        Public Left As Integer

        Public Right As Integer
        Public Bottom As Integer

        Public PaperWidth As Integer
        Public PaperHeight As Integer

    End Structure

    ''' <summary>
    ''' Reads the printer's resolution, printable size, physical offset and paper size from the
    ''' page's device context and turns them into millimetres. For example, 4800 pixels across 200
    ''' mm gives 24 pixels per mm; an offset of 144 pixels becomes Left 6 mm; a physical width of
    ''' 5040 becomes PaperWidth 210 mm; Right is then 210 - 6 - 200 = 4 mm. Results are rounded to
    ''' whole millimetres because the fields are Integer.
    ''' </summary>
    Public Function GetPrtMargin(ByVal pe As PrintPageEventArgs) As PrintMargin

        ' While the handle is held the Graphics cannot be drawn on, so it is released before
        ' returning and before DrawData uses the same Graphics.
        Dim hdc As IntPtr = pe.Graphics.GetHdc()
        Dim PrtMargin As PrintMargin
        Dim OffsetX, OffsetY As Integer

        Dim SizeX, SizeY As Integer
        Dim ResX, ResY As Integer
        Dim ResRatioX, ResRatioY As Single
        '//プリンタ解像度
        ResX = GetDeviceCaps(hdc, HORZRES)
        ResY = GetDeviceCaps(hdc, VERTRES)

        '//デバイス上のサイズ(mm)
        SizeX = GetDeviceCaps(hdc, HORZSIZE)
        SizeY = GetDeviceCaps(hdc, VERTSIZE)

        'デバイス(ページ)サイズの解像度(dpix, dpiy)を求める
        ResRatioX = ResX / SizeX
        ResRatioY = ResY / SizeY

        '//左・上ページ余白を求める
        OffsetX = GetDeviceCaps(hdc, PHYSICALOFFSETX)
        OffsetY = GetDeviceCaps(hdc, PHYSICALOFFSETY)

        '//ミリに変換
        OffsetX /= ResRatioX
        OffsetY /= ResRatioY

        PrtMargin.Left = OffsetX
        PrtMargin.Top = OffsetY

        Dim PhysicalSizeX, PhysicalSizeY As Integer

        '//デバイス上の物理的ページ サイズを求める
        PhysicalSizeX = GetDeviceCaps(hdc, PHYSICALWIDTH)
        PhysicalSizeY = GetDeviceCaps(hdc, PHYSICALHEIGHT)

        '//ミリに変換
        PrtMargin.PaperWidth = PhysicalSizeX / ResRatioX
        PrtMargin.PaperHeight = PhysicalSizeY / ResRatioY

        '//右下の余白を求める
        PrtMargin.Right = PrtMargin.PaperWidth - _
                                PrtMargin.Left - _
                                SizeX

        ' Bottom is worked out the same way as Right: paper height minus the top offset minus the
        ' printable height, which leaves the unprintable strip at the bottom edge.
        PrtMargin.Bottom = PrtMargin.PaperHeight - _
                                PrtMargin.Top - _
                                SizeY

        ' Released before the margins are returned, so the caller can draw on e.Graphics again.
        pe.Graphics.ReleaseHdc(hdc)

        Return PrtMargin

    End Function

    ''' <summary>
    ''' Returns either TextFont itself or a new Font built from it. Text is measured with
    ''' MeasureString on the page's own Graphics, so the fit holds in the units that page draws in.
    ''' For example, if width grows in step with size, a 10 pt text 120 units wide in a 100-unit
    ''' rectangle needs about 17 steps, ending near 8.3 pt.
    ''' </summary>
    Public Function GetFont(ByVal e As PrintPageEventArgs, ByVal pString As String, ByVal TextFont As Font, ByVal Rect As RectangleF) As Font

        Dim dFont As Font = TextFont

        ' Shrinks by 0.1 pt until the width fits, then does the same for the height. It stops once
        ' another step would go below zero. A font that already fits is returned unchanged. Shrunk
        ' fonts are built from name and size only, so the style of TextFont is not kept.
        Do While Rect.Width < e.Graphics.MeasureString(pString, dFont).Width
            If dFont.Size - 0.1 < 0 Then Exit Do

            Dim oldFont As Font = dFont
            dFont = New Font(dFont.Name, dFont.Size - 0.1)
            ' Only fonts made inside this loop are disposed; the caller's TextFont is left for the
            ' caller.
            If oldFont IsNot TextFont Then oldFont.Dispose()

        Loop

        ' The height pass starts from the font the width pass ended with, so the result fits both
        ' ways as far as the size floor allows.
        Do While Rect.Height < e.Graphics.MeasureString(pString, dFont).Height
            If dFont.Size - 0.1 < 0 Then Exit Do

            Dim oldFont As Font = dFont
            dFont = New Font(dFont.Name, dFont.Size - 0.1)
            If oldFont IsNot TextFont Then oldFont.Dispose()

        Loop

        Return dFont

    End Function


    ''' <summary>
    ''' Table font family and base size, used as they are when Rate is 1; CellHeightPer is row
    ''' height as a multiple of the font height when counting rows per page.
    ''' </summary>
    Public Const FontType As String = "Arial"
    Public Const FontBaseSize As Single = 10
    Public Const CellHeightPer As Single = 1.5
    ''' <summary>
    ''' CellInnerMargin is the inset on each side of every table cell's text; InfoRowCount row
    ''' heights are kept above the header for the title lines; NoCellWidth is the grid-unit width of
    ''' the row-number column.
    ''' </summary>
    Public Const CellInnerMargin As Single = 2.5
    Public Const InfoRowCount As Integer = 4
    Public Const TitlePower As Single = 1.2
    Public Const NoCellWidth As Single = 40

    ''' <summary>
    ''' CurrentPage is 1-based and only advances on a real print. MaximumPage is set by the
    ''' table layout, and is 1 for the graph.
    ''' </summary>
    Public MaximumPage As Integer
    Public CurrentPage As Integer

    ''' <summary>
    ''' Print resets FontTextFontSize to 0 before every real print.
    ''' </summary>
    Public FontTextFontSize As Single
    Public FontNameFontSize As Single

    ''' <summary>
    ''' The one PrintDocument used by the module: settings, handlers and dialogs all work on this
    ''' object.
    ''' </summary>
    Public pdDocument As New PrintDocument()
    ''' <summary>
    ''' Name chooses table or graph layout in DrawData; Tag must hold a String array whose first
    ''' item is the title text and whose further items are the second info line in a table, or the
    ''' start month, end month and the two record bounds for the graph.
    ''' </summary>
    Public dgvPrint As DataGridViewEX
    ''' <summary>
    ''' Its checked drop-down items, except the last two, pick the event IDs (held in Tag) that
    ''' DrawGraph plots.
    ''' </summary>
    Public miPrint As ToolStripMenuItem


    ''' <summary>
    ''' Stays True except while Print's job runs, so page rendering started anywhere else skips the
    ''' margin question and does not move CurrentPage.
    ''' </summary>
    Public PreviewFlag As Boolean = True

    ' Mono prints, previews and lists papers otherwise than .NET where this is True (see its users).
    Private ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    ''' <summary>
    ''' Returns False and warns the user when the printer name equals the fixed text in the
    ''' condition; Print and PrintSetupDialogShow stop at once in that case.
    ''' </summary>
    Public Function CheckPrinter() As Boolean
        If pdDocument.PrinterSettings.PrinterName = "既定のプリンタが設定されていません。" Then
            MessageBox.Show("プリンタがインストールされていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the saved page settings into pdDocument and attaches the handlers; it has to run
    ''' before Print or any preview so that pages get drawn at all.
    ''' </summary>
    Public Sub SetpdDocument()

        Dim ptrPaperSize As Integer = Settings.Instance.PrintKind
        Dim paps As System.Drawing.Printing.PaperSize = Nothing

        ' The first listed paper whose Kind matches the saved kind is used.
        For Each pap As System.Drawing.Printing.PaperSize In pdDocument.PrinterSettings.PaperSizes

            ' Under Mono the saved name must match too: it lists most papers as Custom, the first of them 0×0.
            If pap.Kind = ptrPaperSize AndAlso (Not OnMono OrElse pap.PaperName = Settings.Instance.PrintPaperName) Then
                paps = pap
                Exit For
            End If

        Next

        ' If no paper size of the saved kind (and name) is listed, paps stays Nothing and is assigned
        ' as it is.
        pdDocument.DefaultPageSettings.PaperSize = paps
        pdDocument.DefaultPageSettings.Landscape = Settings.Instance.PrintLandscape
        ' Margins takes left, right, top and bottom in hundredths of an inch, the same units
        ' PrintSetupDialogShow saved them in.
        pdDocument.DefaultPageSettings.Margins = New Margins(Settings.Instance.PrintLeftMargin, _
                                                             Settings.Instance.PrintRightMargin, _
                                                             Settings.Instance.PrintTopMargin, _
                                                             Settings.Instance.PrintBottomMargin)

        AddHandler pdDocument.PrintPage, AddressOf pdDocument_PrintPage
        ' The page-settings handler is attached only under Mono, where landscape pages need the
        ' turned-paper treatment.
        If OnMono Then AddHandler pdDocument.QueryPageSettings, AddressOf pdDocument_QueryPageSettings

    End Sub

    ''' <summary>
    ''' Mono only: it gives a landscape page the bounds of the upright paper (PageBounds, the preview's page), so
    ''' the page gets the paper turned, upright. The printer's landscape page is made from DefaultPageSettings
    ''' before this.
    ''' </summary>
    Public Sub pdDocument_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
        If Not e.PageSettings.Landscape Then Exit Sub
        ' Width and height are swapped, so a paper listed as 827×1169 becomes 1169×827, an upright
        ' page already as wide as the landscape one.
        e.PageSettings.PaperSize = New PaperSize(e.PageSettings.PaperSize.PaperName, e.PageSettings.PaperSize.Height, e.PageSettings.PaperSize.Width)
        ' Landscape is switched off so the turn is not applied a second time on top of the swapped
        ' size.
        e.PageSettings.Landscape = False
    End Sub

    ''' <summary>
    ''' Draws one page: it reads the hardware margins, asks about margins outside the printable area
    ''' on a real print, draws the content with DrawData, and in preview whites out what the printer
    ''' could not print.
    ''' </summary>
    Public Sub pdDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        ' Hardware margins in millimetres; below, dividing by 0.254 turns them into hundredths of
        ' an inch (0.254 mm each), the unit of MarginBounds and PageBounds.
        Dim myMargin As PrintMargin = GetPrtMargin(e)

        ' Compares each hardware strip with the user's margin; the right and bottom user margins
        ' are derived from the page size. For example, a 6 mm left strip is CInt(23.6) = 24 and
        ' passes against MarginBounds.Left 25; 7 mm would be 28 and trigger the question. The test
        ' is made on every page of a real print.
        If (Not PreviewFlag) And _
            (CInt(myMargin.Left / 0.254) > e.MarginBounds.Left Or _
            CInt(myMargin.Right / 0.254) > e.PageBounds.Width - e.MarginBounds.Right Or _
            CInt(myMargin.Top / 0.254) > e.MarginBounds.Top Or _
            CInt(myMargin.Bottom / 0.254) > e.PageBounds.Height - e.MarginBounds.Bottom) Then

            ' Answering Yes draws the page anyway with the margins as set.
            If MessageBox.Show("余白が印刷可能なページ範囲外に設定されています。印刷を継続しますか？", "印刷確認", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                ' Cancel ends the whole print job, not just this page. Mono sends the job all the same: with no
                ' copies CUPS refuses it (Print gives the copies back).
                e.Cancel = True
                If OnMono Then pdDocument.PrinterSettings.Copies = 0
                Exit Sub
            End If

        End If

        ' Mono's printer page places text in points and lines in 1/100 in, and clips text drawn into a
        ' rectangle without converting: in points scaled to 1/100 in, both go where they belong. Mono hands
        ' every page the same Graphics: the next page starts from the state before.
        Dim gs As Drawing2D.GraphicsState = e.Graphics.Save()
        If OnMono And Not PreviewFlag Then
            ' One point is 1/72 in, so 100 units scaled by 0.72 become 72 points, one inch:
            ' coordinates in hundredths of an inch land where they would on .NET.
            e.Graphics.PageUnit = GraphicsUnit.Point
            e.Graphics.ScaleTransform(0.72, 0.72)
        End If

        Call DrawData(e)
        ' Restored before the preview strips are painted, so those fills use the default units
        ' again.
        e.Graphics.Restore(gs)

        ' Each strip is painted only when the hardware margin is wider than the user's margin, and
        ' it covers from the paper edge to the hardware limit, hiding any content the printer
        ' would drop.
        If PreviewFlag Then

            If CInt(myMargin.Left / 0.254) > e.MarginBounds.Left Then
                '左部分の外白
                e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, 0, myMargin.Left / 0.254, e.PageBounds.Height))
            End If

            If CInt(myMargin.Right / 0.254) > e.PageBounds.Width - e.MarginBounds.Right Then
                '右部分の外白
                e.Graphics.FillRectangle(Brushes.White, New RectangleF(e.PageBounds.Width - myMargin.Right / 0.254, _
                                                                       0, _
                                                                       myMargin.Right / 0.254, _
                                                                       e.PageBounds.Height))
            End If

            If CInt(myMargin.Top / 0.254) > e.MarginBounds.Top Then
                '上部分の外白
                e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, _
                                                                       0, _
                                                                       e.PageBounds.Width, _
                                                                       myMargin.Top / 0.254))
            End If

            If CInt(myMargin.Bottom / 0.254) > e.PageBounds.Height - e.MarginBounds.Bottom Then
                '下部分の外白
                e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, _
                                                                       e.PageBounds.Height - myMargin.Bottom / 0.254, _
                                                                       e.PageBounds.Width, _
                                                                       myMargin.Bottom / 0.254))
            End If

        End If

    End Sub


    ''' <summary>
    ''' Draws the page body. A grid with any name other than "dgvGraphName" is drawn as a scaled
    ''' table whose row count per page sets MaximumPage; that name draws the chart through DrawGraph
    ''' with a title and legend, always on one page. Both paths end with the same paging logic.
    ''' </summary>
    Public Sub DrawData(ByVal e As PrintPageEventArgs)

        Dim leftMargin As Single = e.MarginBounds.Left
        Dim rightMargin As Single = e.MarginBounds.Right
        Dim topMargin As Single = e.MarginBounds.Top
        Dim BottomMargin As Single = e.MarginBounds.Bottom

        ' First the total width of the visible columns plus the row-number column, in grid units.
        If dgvPrint.Name <> "dgvGraphName" Then
            Dim GridWidth As Single = NoCellWidth
            Dim Col As DataGridViewColumn
            For Each Col In dgvPrint.Columns
                If Not Col.Visible Then
                Else
                    GridWidth += Col.Width

                End If
            Next

            ' Scale from grid units to the printable width, capped at 1 so a narrow table is never
            ' enlarged. For example, columns of 100, 200 and 500 plus the 40-wide number column
            ' give 840; a 650-wide margin gives Rate 0.774 and a 7.74 pt font.
            Dim Rate As Single = e.MarginBounds.Width / GridWidth
            If Rate > 1 Then Rate = 1

            Using DrawFont As New Font(FontType, FontBaseSize * Rate)

                ' Rows that fit at one and a half font heights each, rounded to the nearest whole
                ' number. For example, 900 / (12 × 1.5) = 50.
                Dim MaxRowCount As Integer = CInt(e.MarginBounds.Height / (DrawFont.Height * CellHeightPer)) '1ページに表示できる行数
                ' No room for any row: the page stays empty and the paging code at the end is
                ' skipped, so HasMorePages stays False and the job ends with this page.
                If MaxRowCount = 0 Then Exit Sub

                ' Pages needed for the grid rows; with AllowUserToAddRows the blank new row
                ' counted in Rows.Count is left out. For example, 120 rows at 50 per page give 119
                ' \ 50 + 1 = 3; 101 rows including the new row give 99 \ 50 + 1 = 2.
                MaximumPage = (dgvPrint.Rows.Count - 1) \ MaxRowCount + 1
                If dgvPrint.AllowUserToAddRows Then MaximumPage = (dgvPrint.Rows.Count - 2) \ MaxRowCount + 1

                ' Row height recomputed so the info rows, the header and MaxRowCount data rows
                ' fill the margin height exactly: 900 / (50 + 1 + 4) is about 16.36.
                Dim PerCellHeight As Single = e.MarginBounds.Height / (MaxRowCount + 1 + InfoRowCount)

                '行
                For i As Integer = InfoRowCount To (MaxRowCount + 1 + InfoRowCount)

                    ' Horizontal rules from the top of the header row (row index InfoRowCount)
                    ' down to the bottom margin, across the scaled table width; with 50 rows that
                    ' is indexes 4 to 55, 52 lines.
                    e.Graphics.DrawLine(Pens.Black, _
                                        leftMargin, topMargin + Convert.ToSingle(i) * PerCellHeight, _
                                        leftMargin + GridWidth * Rate, topMargin + Convert.ToSingle(i) * PerCellHeight)

                Next

                ' Left border of the table, from the header row down to the bottom margin.
                e.Graphics.DrawLine(Pens.Black, _
                            leftMargin, topMargin + PerCellHeight * InfoRowCount, _
                            leftMargin, BottomMargin)

                ' GridWidth is reused as a running x offset in scaled units, starting after the
                ' row-number column.
                GridWidth = NoCellWidth * Rate

                e.Graphics.DrawLine(Pens.Black, _
                                leftMargin + GridWidth, topMargin + PerCellHeight * InfoRowCount, _
                                leftMargin + GridWidth, BottomMargin)

                Dim Col2 As DataGridViewColumn
                ' A vertical rule at the right edge of each visible column.
                For Each Col2 In dgvPrint.Columns
                    If Not Col2.Visible Then
                    Else
                        GridWidth += Col2.Width * Rate
                        e.Graphics.DrawLine(Pens.Black, _
                                leftMargin + GridWidth, topMargin + PerCellHeight * InfoRowCount, _
                                leftMargin + GridWidth, BottomMargin)

                    End If
                Next

                Dim sf As New StringFormat
                sf.LineAlignment = StringAlignment.Center

                ' Title area: product name and PrintInfo(0) in the first info row, then
                ' PrintInfo(1) on the left and the page counter on the right in row InfoRowCount \
                ' 2, the third row.
                If True Then

                    Dim PrintInfo As String() = dgvPrint.Tag
                    Dim Title As String

                    Title = My.Application.Info.ProductName & " - " & PrintInfo(0)

                    sf.Alignment = StringAlignment.Near

                    Dim rectf As New RectangleF(leftMargin, topMargin, e.MarginBounds.Width, PerCellHeight)

                    ' Each string gets its own fitted font, shrunk from DrawFont to the full
                    ' margin width and one row height.
                    e.Graphics.DrawString(Title, GetFont(e, Title, DrawFont, rectf), Brushes.Black, rectf, sf)

                    Title = PrintInfo(1)

                    rectf = New RectangleF(leftMargin, _
                                           topMargin + PerCellHeight * (InfoRowCount \ 2), _
                                           e.MarginBounds.Width, PerCellHeight)

                    e.Graphics.DrawString(Title, GetFont(e, Title, DrawFont, rectf), Brushes.Black, rectf, sf)

                    sf.Alignment = StringAlignment.Far

                    ' MaximumPage was just worked out from this page's layout, so the counter
                    ' matches the page count used for paging.
                    Title = CStr(CurrentPage) & " / " & CStr(MaximumPage) & " ページ"

                    e.Graphics.DrawString(Title, GetFont(e, Title, DrawFont, rectf), Brushes.Black, rectf, sf)

                End If

                ' Reset the running x offset for the text pass.
                GridWidth = NoCellWidth * Rate
                Dim str As String = "No."

                sf.Alignment = StringAlignment.Far
                ' "No." header in the header row; the negative inflate takes CellInnerMargin off
                ' each side, 5 units in total each way.
                Dim rectinfo As New RectangleF(leftMargin, topMargin + CSng(InfoRowCount) * PerCellHeight, GridWidth, PerCellHeight)
                rectinfo.Inflate(-CellInnerMargin, -CellInnerMargin)
                e.Graphics.DrawString(str, GetFont(e, str, DrawFont, rectinfo), Brushes.Black, rectinfo, sf)

                '番号
                For i As Integer = 0 To MaxRowCount - 1

                    ' One-based row number across pages: page 2 with 50 rows per page starts at
                    ' 51. Every one of the MaxRowCount slots is numbered, whatever the number of
                    ' grid rows left.
                    Dim Row As Integer = (CurrentPage - 1) * MaxRowCount + i + 1
                    str = Row.ToString
                    rectinfo = New RectangleF(leftMargin, topMargin + CSng(InfoRowCount + i + 1) * PerCellHeight, GridWidth, PerCellHeight)
                    rectinfo.Inflate(-CellInnerMargin, -CellInnerMargin)

                    e.Graphics.DrawString(str, GetFont(e, str, DrawFont, rectinfo), Brushes.Black, rectinfo, sf)

                Next

                ' Columns are visited in display order, so the printout follows the column order
                ' the user sees; hidden columns add no width.
                For i As Integer = 0 To dgvPrint.Columns.Count - 1
                    Dim Col3 As DataGridViewColumn = dgvPrint.GetColumnFromDisplayIndex(i)

                    ' Header and cells each map alignment the same way: only MiddleLeft gives Near
                    ' and only MiddleCenter gives Center; every other alignment gives Far.
                    If Not Col3.Visible Then
                    Else
                        '見出し
                        If Col3.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft Then
                            sf.Alignment = StringAlignment.Near
                        Else
                            If Col3.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter Then
                                sf.Alignment = StringAlignment.Center
                            Else
                                sf.Alignment = StringAlignment.Far
                            End If
                        End If

                        str = Col3.HeaderText

                        rectinfo = New RectangleF(leftMargin + GridWidth, topMargin + CSng(InfoRowCount) * PerCellHeight, Rate * Col3.Width, PerCellHeight)
                        rectinfo.Inflate(-CellInnerMargin, -CellInnerMargin)

                        e.Graphics.DrawString(str, GetFont(e, str, DrawFont, rectinfo), Brushes.Black, rectinfo, sf)

                        'セル
                        If Col3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft Then
                            sf.Alignment = StringAlignment.Near
                        Else
                            If Col3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter Then
                                sf.Alignment = StringAlignment.Center
                            Else
                                sf.Alignment = StringAlignment.Far
                            End If
                        End If

                        For j As Integer = 0 To MaxRowCount - 1
                            ' Zero-based grid index of the slot: page 2, slot 0 is row 50. The
                            ' loop stops at the end of the grid, so the last page may be partly
                            ' filled.
                            Dim Row As Integer = (CurrentPage - 1) * MaxRowCount + j

                            If Row >= dgvPrint.Rows.Count Then Exit For

                            ' FormattedValue gives the text as the grid shows it, with its
                            ' formatting applied.
                            str = Convert.ToString(dgvPrint.Rows(Row).Cells(Col3.Index).FormattedValue)
                            ' Empty cells draw nothing.
                            If str = "" Then Continue For

                            rectinfo = New RectangleF(leftMargin + GridWidth, topMargin + CSng(InfoRowCount + j + 1) * PerCellHeight, Rate * Col3.Width, PerCellHeight)
                            rectinfo.Inflate(-CellInnerMargin, -CellInnerMargin)

                            e.Graphics.DrawString(str, GetFont(e, str, DrawFont, rectinfo), Brushes.Black, rectinfo, sf)

                        Next

                        ' Advance past this column for the next one.
                        GridWidth += Col3.Width * Rate

                    End If
                Next

            End Using

        Else

            ' The chart always fits one page, so paging stops after the first page.
            MaximumPage = 1
            Dim dMarginX As Integer = 15
            Dim dMarginY As Integer = 5

            ' Area left for DrawGraph after keeping the left 15% of the margin width for the
            ' legend and the top 5% for the title. For example, a 600×900 margin at (50, 50) gives
            ' (140, 95, 510, 855), whose right and bottom edges meet the margin's.
            Dim GraphRect As New Rectangle(leftMargin + e.MarginBounds.Width * dMarginX / 100, topMargin + e.MarginBounds.Height * dMarginY / 100, e.MarginBounds.Width * (100 - dMarginX) / 100, e.MarginBounds.Height * (100 - dMarginY) / 100)

            DrawGraph(e.Graphics, GraphRect)

            ' Anything DrawGraph drew outside its rectangle is painted over before the title and
            ' legend are drawn into the freed space.
            e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, 0, GraphRect.Left, e.PageBounds.Height))
            e.Graphics.FillRectangle(Brushes.White, New RectangleF(GraphRect.Right, 0, e.PageBounds.Width - GraphRect.Right, e.PageBounds.Height))
            e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, 0, e.PageBounds.Width, GraphRect.Top))
            e.Graphics.FillRectangle(Brushes.White, New RectangleF(0, GraphRect.Bottom, e.PageBounds.Width, e.PageBounds.Height - GraphRect.Bottom))


            ' The legend and title start from the base size without Rate; GetFont shrinks each
            ' string to its own rectangle.
            Using DrawFont As New Font(FontType, FontBaseSize)

                Dim sf As New StringFormat
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Near


                If True Then

                    Dim PrintInfo As String() = dgvPrint.Tag
                    Dim Title As String

                    Title = My.Application.Info.ProductName & " - " & PrintInfo(0)

                    ' The title runs across the 5% strip between the top margin and the graph.
                    Dim r As New Rectangle(CInt(leftMargin), CInt(topMargin), _
                                           e.MarginBounds.Width, CInt(GraphRect.Top - topMargin))

                    e.Graphics.DrawString(Title, GetFont(e, Title, DrawFont, r), Brushes.Black, r, sf)

                End If

                ' Legend column: the left 15% strip beside the graph, trimmed by 1% of its height
                ' at top and bottom. For a height of 855, CInt(-8.55) = -9 takes 9 off each end,
                ' leaving 837.
                Dim Rect As New Rectangle(CInt(leftMargin), CInt(topMargin + e.MarginBounds.Height * dMarginY / 100), CInt(e.MarginBounds.Width * dMarginX / 100), CInt(e.MarginBounds.Height * (100 - dMarginY) / 100))
                Rect.Inflate(0, CInt(Rect.Height * -1 / 100))


                ' Count of checked rows, clamped to 30..50 so each legend entry is between 1/50
                ' and 1/30 of the column high. For example, 12 checked rows count as 30, giving
                ' 837 / 30 ≈ 27.9 per entry.
                Dim RowsCount As Integer = dgvPrint.Rows.Count

                '行数の調整
                For Each r As DataGridViewRow In dgvPrint.Rows
                    If CBool(Not r.Cells("チェック").FormattedValue) Then RowsCount -= 1
                Next


                If RowsCount < 30 Then
                    RowsCount = 30
                Else
                    If 50 < RowsCount Then RowsCount = 50
                End If

                Dim CellHeight As Single = CSng(Rect.Height) / CSng(RowsCount)
                ' dMarginX is reused: within the legend, 25% of the width is the colour swatch and
                ' the rest is the name.
                dMarginX = 25
                Dim startY As Single = Rect.Y
                Dim r2 As Rectangle

                ' Unchecked rows are skipped without moving startY, so the checked entries stack
                ' with no gaps.
                For i As Integer = 0 To RowsCount - 1

                    If dgvPrint.Rows.Count <= i Then Exit For
                    If CBool(Not dgvPrint.Rows(i).Cells("チェック").FormattedValue) Then Continue For

                    '色
                    r2 = New Rectangle(Rect.X, CInt(startY), CInt(Rect.Width * dMarginX / 100), CInt(CellHeight))

                    ' Shrinks the swatch by 30% of its size on each side: a 22×28 cell becomes
                    ' 8×12.
                    r2.Inflate(CInt(r2.Width * -0.3), CInt(r2.Height * -0.3))

                    ' The colour is looked up by name from the text in the "色" cell, the same way
                    ' DrawGraph colours that row's line.
                    Using brColor As New SolidBrush(Color.FromName(CStr(dgvPrint.Rows(i).Cells("色").Value)))
                        e.Graphics.FillRectangle(brColor, r2)
                    End Using


                    '選手名
                    r2 = New Rectangle(CInt(Rect.X + Rect.Width * dMarginX / 100), CInt(startY), CInt(Rect.Width * (100 - dMarginX) / 100), CInt(CellHeight))
                    r2.Inflate(-2, -2)

                    Dim s As String = dgvPrint.Rows(i).Cells("氏名").Value.ToString


                    e.Graphics.DrawString(s, GetFont(e, s, DrawFont, r2), Brushes.Black, r2, sf)

                    startY += CellHeight

                Next

            End Using

        End If

        ' HasMorePages is cleared first and set again only by the checks below.
        e.HasMorePages = False

        If Not PreviewFlag Then

            ' Example: with 3 pages and all pages chosen, after page 1 CurrentPage is 2, not 4, so
            ' more pages follow; after page 3 it is 4 and printing ends. The chart, with
            ' MaximumPage 1, stops after its first page. In preview CurrentPage stays put and
            ' HasMorePages stays False, so preview shows the single page CurrentPage names.
            CurrentPage += 1

            ' For all pages, printing continues until CurrentPage passes MaximumPage. For a range,
            ' it continues through ToPage.
            If e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages And _
                MaximumPage + 1 <> CurrentPage Then e.HasMorePages = True
            If e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages And _
                CurrentPage <= e.PageSettings.PrinterSettings.ToPage Then e.HasMorePages = True

        End If

    End Sub

    ''' <summary>
    ''' Outlines the top three quarters of DrawRectF and centres the text in it with a fitted font;
    ''' with OffsetFlag the caller's rectangle moves down by its full height, so calls in a row
    ''' stack downward.
    ''' </summary>
    Private Sub DrawTitle(ByVal e As PrintPageEventArgs, ByVal TextFont As Font, ByVal strText As String, ByRef DrawRectF As RectangleF, ByVal OffsetFlag As Boolean)

        Dim Rect As New RectangleF(DrawRectF.X, DrawRectF.Y, DrawRectF.Width, DrawRectF.Height * 3 / 4)
        Dim sf As New StringFormat

        e.Graphics.DrawRectangle(Pens.Black, Rect.X, Rect.Y, Rect.Width, Rect.Height)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        e.Graphics.DrawString(strText, GetFont(e, strText, TextFont, Rect), Brushes.Black, Rect, sf)

        If OffsetFlag Then DrawRectF.Offset(0, DrawRectF.Height)

    End Sub

    ''' <summary>
    ''' Draws two texts in the same rectangle, one left-aligned and one right-aligned, each with its
    ''' own fitted font, then always moves the caller's rectangle down one height.
    ''' </summary>
    Private Sub DrawInfo(ByVal e As PrintPageEventArgs, ByVal TextFont As Font, ByVal strText1 As String, ByVal strText2 As String, ByRef DrawRectF As RectangleF)

        Dim sf As New StringFormat


        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        e.Graphics.DrawString(strText1, GetFont(e, strText1, TextFont, DrawRectF), Brushes.Black, DrawRectF, sf)

        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(strText2, GetFont(e, strText2, TextFont, DrawRectF), Brushes.Black, DrawRectF, sf)

        DrawRectF.Offset(0, DrawRectF.Height)

    End Sub

    ''' <summary>
    ''' Draws a three-column table of row number, CategoryColumn and TotalColumn inside DrawRectF,
    ''' with each row BaseHeight × StringPer high.
    ''' </summary>
    Private Sub DrawGrid(ByVal e As PrintPageEventArgs, ByVal TextFont As Font, ByVal DrawRectF As RectangleF, ByVal BaseHeight As Single, ByVal StringPer As Single, ByVal dgv As DataGridView)

        e.Graphics.DrawRectangle(Pens.Black, DrawRectF.X, DrawRectF.Y, DrawRectF.Width, DrawRectF.Height)

        Dim Width1, Width2 As Single

        ' Inner rules for at least five rows: a grid of 3 rows still gets 4 rules, one for each
        ' row boundary of five rows.
        For i As Integer = 1 To CInt(IIf(dgv.Rows.Count < 5, 5, dgv.Rows.Count)) - 1

            e.Graphics.DrawLine(Pens.Black, _
                                DrawRectF.X, DrawRectF.Y + BaseHeight * StringPer * CSng(i), _
                                DrawRectF.X + DrawRectF.Width, DrawRectF.Y + BaseHeight * StringPer * CSng(i))

        Next

        ' Column widths follow the grid's own proportions: row headers 40, category 120 and total
        ' 80 make 240, so the first column is a sixth of the width, the second half, and the third
        ' takes what is left.
        Width1 = DrawRectF.Width * dgv.RowHeadersWidth / (dgv.RowHeadersWidth + dgv.Columns("CategoryColumn").Width + dgv.Columns("TotalColumn").Width)
        e.Graphics.DrawLine(Pens.Black, DrawRectF.X + Width1, DrawRectF.Y, DrawRectF.X + Width1, DrawRectF.Y + DrawRectF.Height)

        Width2 = DrawRectF.Width * dgv.Columns("CategoryColumn").Width / (dgv.RowHeadersWidth + dgv.Columns("CategoryColumn").Width + dgv.Columns("TotalColumn").Width)
        e.Graphics.DrawLine(Pens.Black, DrawRectF.X + Width1 + Width2, DrawRectF.Y, DrawRectF.X + Width1 + Width2, DrawRectF.Y + DrawRectF.Height)

        Dim r1, r2, r3 As RectangleF

        For Each Row As DataGridViewRow In dgv.Rows

            ' A new StringFormat each row, because it is switched to Far for the total column
            ' further down.
            Dim sf As New StringFormat()

            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center


            ' Each row's y comes from Row.Index, so rows keep their grid positions.
            r1 = New RectangleF(DrawRectF.X, DrawRectF.Y + BaseHeight * StringPer * Row.Index, Width1, BaseHeight * StringPer)

            Dim str As String

            str = CStr(Row.Index + 1)
            e.Graphics.DrawString(str, GetFont(e, str, TextFont, r1), Brushes.Black, r1, sf)


            r2 = New RectangleF(r1.Right, r1.Y, Width2, r1.Height)

            str = CStr(Row.Cells("CategoryColumn").Value)

            e.Graphics.DrawString(str, GetFont(e, str, TextFont, r2), Brushes.Black, r2, sf)

            sf.Alignment = StringAlignment.Far

            r3 = New RectangleF(r2.Right, r2.Y, DrawRectF.Right - r2.Right, r2.Height)

            str = CStr(Row.Cells("TotalColumn").Value)

            e.Graphics.DrawString(str, GetFont(e, str, TextFont, r3), Brushes.Black, r3, sf)

        Next

    End Sub

    ''' <summary>
    ''' Runs a real print: checks for a printer, shows the print dialog, sets the first page from
    ''' the chosen range, and prints with PreviewFlag off, putting the shared settings back
    ''' afterwards.
    ''' </summary>
    Public Sub Print()

        If Not CheckPrinter() Then Exit Sub

        Dim pdOpenDialog As PrintDialog

        pdOpenDialog = New PrintDialog
        pdOpenDialog.Document = pdDocument
        pdOpenDialog.PrinterSettings = pdDocument.PrinterSettings
        pdOpenDialog.AllowSomePages = True
        pdOpenDialog.PrintToFile = False
        ' Set before the dialog too, so CurrentPage is 1 if the dialog is cancelled.
        CurrentPage = 1

        If pdOpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Turns on the margin check and page advancing for the real print. It is restored
            ' after Print, also when Print fails.
            PreviewFlag = False
            FontTextFontSize = 0
            '指定範囲に表示する項目がない時にエラーが出る場合がある

            If pdOpenDialog.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages Then
                CurrentPage = 1
            Else
                ' For a page range, drawing starts at FromPage, and the paging test in DrawData
                ' runs on to ToPage.
                CurrentPage = pdOpenDialog.PrinterSettings.FromPage
            End If

            ' Copies are saved because a cancelled job under Mono sets them to 0; the Finally
            ' block puts them back.
            Dim intCopies As Short = pdDocument.PrinterSettings.Copies
            ' Mono's landscape job is of landscape pages and asks CUPS to turn them too: it is sent as the paper turned.
            Dim psDefault As PageSettings = pdDocument.DefaultPageSettings
            ' A clone gets the turned paper, so the saved landscape settings stay as they were for
            ' the next preview or setup. Because the clone is already upright, the page-settings
            ' handler finds Landscape False during the job and leaves it unchanged.
            If OnMono Then pdDocument.DefaultPageSettings = psDefault.Clone : pdDocument_QueryPageSettings(pdDocument, New QueryPageSettingsEventArgs(pdDocument.DefaultPageSettings))
            Try
                pdDocument.Print()
            Finally
                pdDocument.DefaultPageSettings = psDefault
                pdDocument.PrinterSettings.Copies = intCopies
                PreviewFlag = True
            End Try
        End If
        ' The dialog is disposed whether or not the user printed.
        pdOpenDialog.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the page setup dialog on pdDocument's settings. Cancel returns False and changes
    ''' nothing; OK saves paper kind and name, orientation and margins to Settings, writes them to
    ''' file, applies them to pdDocument and returns True.
    ''' </summary>
    Public Function PrintSetupDialogShow() As Boolean

        If Not CheckPrinter() Then Return False

        'ページ設定ダイアログボックスを生成する
        Dim pdOpenDialog As New PageSetupDialog()

        'PageSetupDialogプロパティ値を設定する
        '選択された設定を表示
        pdOpenDialog.PrinterSettings = pdDocument.PrinterSettings
        pdOpenDialog.PageSettings = pdDocument.DefaultPageSettings
        '余白を設定できるようにする
        pdOpenDialog.AllowMargins = True
        '印刷の向きを設定するボタンを有効にする
        pdOpenDialog.AllowOrientation = True
        '用紙設定ボタンを有効にする
        pdOpenDialog.AllowPaper = True
        '標準の[プリンタ]ダイアログボックスを呼び出すようにする
        pdOpenDialog.AllowPrinter = True
        '地域設定に応じて単位をミリメートルにする
        pdOpenDialog.EnableMetric = System.Globalization.RegionInfo.CurrentRegion.IsMetric
        '[余白]のテキストボックスの最小値を0にする
        pdOpenDialog.MinMargins = New Printing.Margins(0, 0, 0, 0)
        'ネットワーク設定ボタンを有効にする
        pdOpenDialog.ShowNetwork = True
        'ページ設定ダイアログボックスを表示する
        If pdOpenDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Return False

        ' Both kind and name are stored, because SetpdDocument also matches the name under Mono.
        Settings.Instance.PrintKind = pdOpenDialog.PageSettings.PaperSize.Kind
        Settings.Instance.PrintPaperName = pdOpenDialog.PageSettings.PaperSize.PaperName
        Settings.Instance.PrintLandscape = pdOpenDialog.PageSettings.Landscape
        Settings.Instance.PrintLeftMargin = pdOpenDialog.PageSettings.Margins.Left
        Settings.Instance.PrintRightMargin = pdOpenDialog.PageSettings.Margins.Right
        Settings.Instance.PrintTopMargin = pdOpenDialog.PageSettings.Margins.Top
        Settings.Instance.PrintBottomMargin = pdOpenDialog.PageSettings.Margins.Bottom

        ' The settings are written to file before being applied, so the next start uses the same
        ' page settings through SetpdDocument.
        Settings.SaveToBinaryFile()

        '[OK]ボタンがクリックされた時は設定を有効にする
        pdDocument.DefaultPageSettings = pdOpenDialog.PageSettings
        pdDocument.PrinterSettings = pdOpenDialog.PrinterSettings

        Return True


    End Function

    ''' <summary>
    ''' Plots the checked rows' records against date inside dRect: grid lines, one polyline with
    ''' points per row and event, optional record and name labels, then axis labels. The start and
    ''' end months and the record range come from the Tag strings, and the records from the
    ''' database. The font, 1% of the width in points, is disposed in Finally; exceptions are not
    ''' caught here.
    ''' </summary>
    Public Sub DrawGraph(ByVal g As Graphics, ByVal dRect As Rectangle)

        Dim PrintInfo As String() = dgvPrint.Tag

        Dim Font As New Font(FontType, dRect.Width / 100)
        Dim SS As SizeF

        Dim XLabelHeight As Single

        Dim YLabelWidth As Single
        Dim XScaleHeight As Single
        Dim YScaleHeight As Single

        Dim DrawRectF As Rectangle

        Dim SF As StringFormat

        Dim StartDate As Date
        Dim EndDate As Date

        Dim i, j, x, y As Integer
        Dim z As Single

        Dim str As String
        Dim m As String
        Dim YearStr As String

        Dim dt As DataTable

        Dim XScaler As Single
        Dim XScale As Single

        Dim YScaler As Single
        Dim YScale As Single

        Dim PointSize As Single
        Dim Height As Single

        Dim mi As ToolStripMenuItem
        Dim EventID As Integer

        Dim color As System.Drawing.Color

        Dim DRows As DataRow()
        Dim Rec As DataGridViewRow

        Dim FloatTime() As Single
        Dim StringTime() As String

        Dim p As Integer

        Dim DrawPoint() As Point

        Dim SS2 As SizeF

        Dim SplitString() As String

        Try

            ' StartDate is the start of the range (day 1 of the month in PrintInfo(1)) and EndDate
            ' is its end (the last day of the month in PrintInfo(2)). Every axis calculation below
            ' counts days and months forward from StartDate.
            StartDate = Convert.ToDateTime(PrintInfo(1) & "1日")
            EndDate = Convert.ToDateTime(PrintInfo(2) & "1日").AddMonths(1).AddDays(-1)

            ' The record range in whole seconds from the first seven characters of each bound;
            ' "0:01:23.45" gives "0:01:23", which is 83. Either bound may be the larger: the code
            ' below works with the absolute range and its sign.
            Dim MinRecord As Integer = DateDiff(DateInterval.Second, Convert.ToDateTime("00:00:00"), Convert.ToDateTime(PrintInfo(3).Substring(0, 7)))
            Dim MaxRecord As Integer = DateDiff(DateInterval.Second, Convert.ToDateTime("00:00:00"), Convert.ToDateTime(PrintInfo(4).Substring(0, 7)))

            ' The text of the larger bound is measured to size the Y label column.
            str = PrintInfo(4)
            If MinRecord > MaxRecord Then str = PrintInfo(3)

            ' Leading zeros and colons are dropped, so "0:01:23.45" becomes "1:23.45", the form
            ' the labels are drawn in.
            Do While str.Substring(0, 1) = "0" Or str.Substring(0, 1) = ":"
                str = str.Substring(1)
            Loop

            SS = g.MeasureString(str, Font)
            ' Label column 1.4 times the widest label; 2% of the width is kept on the right and 2%
            ' of the height on top; the X labels take two lines (month and year) at 1.5 line
            ' spacing.
            YLabelWidth = SS.Width * 1.4
            YScaleHeight = dRect.Width * 0.02
            XScaleHeight = dRect.Height * 0.02

            SS2 = g.MeasureString(StartDate.Year, Font)
            XLabelHeight = SS2.Height * 2 * 1.5

            ' Plot area: what is left of dRect after the label strips.
            DrawRectF = New Rectangle(dRect.Left + YLabelWidth, dRect.Top + XScaleHeight, dRect.Width - YLabelWidth - YScaleHeight, dRect.Height - XScaleHeight - XLabelHeight)


            ' Grid lines are kept at least 1/30 of the plot apart.
            XScale = DrawRectF.Width / 30
            YScale = DrawRectF.Height / 30

            PointSize = dRect.Width / 160

            SF = New StringFormat()
            SF.Alignment = StringAlignment.Near
            SF.LineAlignment = StringAlignment.Center

            '(Y軸)Minute線
            i = 0
            ' YScaler is units per second; i becomes the smallest whole-second step whose lines
            ' are at least YScale apart. For example, 600 high over 60 s gives 10 per second; with
            ' YScale 20, i = 2.
            YScaler = DrawRectF.Height / Math.Abs(MaxRecord - MinRecord)
            Do
                i = i + 1
            Loop While YScaler * i < YScale

            For j = 0 To Math.Abs(MaxRecord - MinRecord) Step i

                g.DrawLine(Pens.Black, _
                            DrawRectF.Left, DrawRectF.Bottom - j * YScaler, _
                            DrawRectF.Right, DrawRectF.Bottom - j * YScaler)

            Next

            ' z is the fraction of a second between dotted sub-lines, used only when every second
            ' already has a line. The last test that holds wins: with YScaler 250 and YScale 20,
            ' halves (125), fifths (50) and tenths (25) all fit, so z = 0.1 and nine dotted lines
            ' sit between each pair.
            z = 1

            If i = 1 Then

                '(Y軸)Second線
                If YScaler * i / 2 > YScale Then z = 1 / 2

                If YScaler * i / 5 > YScale Then z = 1 / 5

                If YScaler * i / 10 > YScale Then z = 1 / 10

                Using LinearPen As Pen = CType(Pens.Black.Clone(), Pen)
                    LinearPen.DashPattern = New Single() {1, 3}

                    For j = 0 To Math.Abs(MaxRecord - MinRecord) - 1 Step i
                        ' 1/z - 1 sub-lines between two second lines: 1 for halves, 4 for fifths,
                        ' 9 for tenths.
                        For k As Integer = 1 To CInt(1 / z - 1)

                            g.DrawLine(LinearPen, _
                                       DrawRectF.Left, DrawRectF.Bottom - (j + z * k) * YScaler, _
                                       DrawRectF.Right, DrawRectF.Bottom - (j + z * k) * YScaler)

                        Next
                    Next
                End Using

            End If

            '(X軸)Year線
            x = 0
            ' Here XScaler is width per month, counting both end months; x becomes the smallest
            ' month step whose lines are at least XScale apart. For example, 600 wide over 24
            ' months gives 25 per month and x = 1; over 60 months, 10 per month and x = 2.
            XScaler = DrawRectF.Width / ((EndDate.Year - StartDate.Year) * 12 + EndDate.Month - StartDate.Month + 1)
            Do
                x = x + 1
            Loop While XScaler * x < XScale

            '(X軸)月間日数格子
            XScaler = DrawRectF.Width / (DateDiff(DateInterval.Day, StartDate, EndDate) + 1)

            ' From here XScaler is width per day over the inclusive day range, and every x
            ' position is days from StartDate times it; x keeps the month step. YearStr holds the
            ' last year labelled on the X axis.
            YearStr = StartDate.Year.ToString

            If Settings.Instance.GraphXLineVisible Then

                Using LinearPen2 As Pen = CType(Pens.Black.Clone(), Pen)
                    LinearPen2.Width = 1
                    LinearPen2.DashPattern = New Single() {1, 3}

                    ' The loop runs one day past the end, so a 1st of a month just after the range
                    ' still gets its line. Only a 1st whose month offset from StartDate is a
                    ' multiple of x draws.
                    For Value As Integer = 0 To CInt(DateDiff(DateInterval.Day, StartDate, EndDate) + 1)

                        If StartDate.AddDays(Value).Day <> 1 Then Continue For
                        If ((StartDate.AddDays(Value).Year - StartDate.Year) * 12 + StartDate.AddDays(Value).Month - StartDate.Month) Mod x <> 0 Then Continue For

                        g.DrawLine(LinearPen2, _
                                   DrawRectF.Left + CSng(Value) * XScaler, DrawRectF.Top, _
                                   DrawRectF.Left + CSng(Value) * XScaler, DrawRectF.Bottom)

                    Next
                End Using

            End If

            ' Every record with its event date, ordered by date; each row and event picks its
            ' records from this table.
            dt = GetTableFromSQL("SELECT 大会マスタ.日付, 記録DB.選手ID, 記録DB.競技ID, 記録DB.記録 " & _
                                 "FROM (記録DB LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID) ORDER BY 大会マスタ.日付")

            ' Checked menu items choose the events to plot; the last two items are left out.
            For Index As Integer = 0 To miPrint.DropDownItems.Count - 1 - 2

                mi = CType(miPrint.DropDownItems(Index), ToolStripMenuItem)

                If Not mi.Checked Then Continue For

                EventID = CInt(mi.Tag)

                '選手 每のデータを座標点へ
                For Each Rec In dgvPrint.Rows

                    If CBool(Not Rec.Cells("チェック").FormattedValue) Then Continue For
                    If Rec.Cells("色").Value Is Nothing Then Continue For

                    color = Color.FromName(CStr(Rec.Cells("色").Value))

                    ' Records of this row's player ID for this event.
                    DRows = dt.Select("選手ID = " & Rec.Cells("選手ID").Value.ToString & " AND 競技ID = " & EventID.ToString)

                    If DRows.Length = 0 Then Continue For

                    ReDim FloatTime(DRows.Length - 1)
                    ReDim StringTime(DRows.Length - 1)
                    ReDim DrawPoint(DRows.Length - 1)

                    For p = 0 To DRows.Length - 1

                        ' A value of 60 or more is read as packed minutes and seconds, and with
                        ' more than two minute digits as hours too. For example, 123.45 gives
                        ' "1:23.45" and 83.45 s; 10523.45 gives "105:23.45", then "1:05:23.45" and
                        ' 3923.45 s.
                        FloatTime(p) = CSng(DRows(p)("記録"))
                        StringTime(p) = FloatTime(p).ToString("00.00")

                        If FloatTime(p) >= 60 Then

                            StringTime(p) = StringTime(p).Substring(0, StringTime(p).Length - 5) & ":" & StringTime(p).Substring(StringTime(p).Length - 5)
                            FloatTime(p) = Convert.ToSingle(StringTime(p).Split(":"c)(0)) * 60 + Convert.ToSingle(StringTime(p).Split(":"c)(1))

                            If StringTime(p).Split(":"c)(0).Length > 2 Then
                                StringTime(p) = StringTime(p).Substring(0, StringTime(p).Length - 8) & ":" & StringTime(p).Substring(StringTime(p).Length - 8)
                                FloatTime(p) = Convert.ToSingle(StringTime(p).Split(":"c)(0)) * 3600 + Convert.ToSingle(StringTime(p).Split(":"c)(1)) * 60 + Convert.ToSingle(StringTime(p).Split(":"c)(2))

                            End If

                        End If

                        ' x: days from StartDate to the competition date, times the width per day.
                        DrawPoint(p).X = CInt(DrawRectF.Left + DateDiff(DateInterval.Day, StartDate, CDate(DRows(p)("日付"))) * XScaler)
                        ' y: height above the bottom for the distance from MinRecord, times the
                        ' sign of the range, so MinRecord is always at the bottom. For example,
                        ' MinRecord 60, MaxRecord 120, YScaler 10 and 83.45 s give 234.5 × 60 \ 60
                        ' = 234 above the bottom.
                        DrawPoint(p).Y = DrawRectF.Bottom - ((FloatTime(p) - MinRecord) * YScaler * (MaxRecord - MinRecord)) \ Math.Abs(MaxRecord - MinRecord)

                    Next

                    Using brPoint As New SolidBrush(color), pnLine As New Pen(color)
                        For p = 0 To DRows.Length - 1
                            ' Dots are PointSize across (1/160 of the width), centred on the
                            ' point; each point after the first is joined to the one before.
                            g.FillEllipse(brPoint, _
                                          DrawPoint(p).X - PointSize / 2, DrawPoint(p).Y - PointSize / 2, PointSize, PointSize)
                            If p <> 0 Then
                                g.DrawLine(pnLine, _
                                           DrawPoint(p - 1).X, DrawPoint(p - 1).Y, _
                                           DrawPoint(p).X, DrawPoint(p).Y)
                            End If

                        Next
                    End Using

                    ' The record text goes just right of and below each point.
                    If Settings.Instance.GraphRecordVisible Then

                        For p = 0 To DRows.Length - 1
                            g.DrawString(StringTime(p), _
                                         Font, _
                                         Brushes.Black, _
                                         CSng(DrawPoint(p).X + DrawRectF.Width / 100), _
                                         CSng(DrawPoint(p).Y + DrawRectF.Height / 90), _
                                         SF)
                        Next

                    End If

                    ' The player name and the event text go beside the last point, the name above
                    ' the event.
                    If Settings.Instance.GraphNameVisible Then

                        g.DrawString(Rec.Cells("氏名").Value.ToString(), _
                                     Font, _
                                     Brushes.Black, _
                                     CSng(DrawPoint(DRows.Length - 1).X + DrawRectF.Width / 100), _
                                     CSng(DrawPoint(DRows.Length - 1).Y - DrawRectF.Height * 3 / 90), _
                                     SF)

                        g.DrawString(mi.Text, _
                                     Font, _
                                     Brushes.Black, _
                                     CSng(DrawPoint(DRows.Length - 1).X + DrawRectF.Width / 100), _
                                     CSng(DrawPoint(DRows.Length - 1).Y - DrawRectF.Height / 90), _
                                     SF)

                    End If

                Next

            Next

            ' White fills around the plot area hide points, lines and labels that fell outside it,
            ' before the frame and axis labels are drawn.
            g.FillRectangle(Brushes.White, New RectangleF(dRect.Left, dRect.Top, YLabelWidth, dRect.Height))
            g.FillRectangle(Brushes.White, New RectangleF(DrawRectF.Right, dRect.Top, dRect.Right - DrawRectF.Right, dRect.Height))

            g.FillRectangle(Brushes.White, New RectangleF(dRect.Left, dRect.Top, dRect.Width, XScaleHeight))
            g.FillRectangle(Brushes.White, New RectangleF(dRect.Left, DrawRectF.Bottom, dRect.Width, dRect.Bottom - DrawRectF.Bottom))

            g.DrawRectangle(Pens.Black, DrawRectF)

            SF.Alignment = StringAlignment.Far

            '(Y軸)文字列張り付け
            Height = (DrawRectF.Height) / 100
            ' Height, 1% of the plot height, is the tick length and label gap. Y labels use the
            ' same i-second steps as the grid lines.
            For j = 0 To Math.Abs(MaxRecord - MinRecord) Step i

                ' Seconds from MinRecord, with the sign of the range, so labels count the same way
                ' as the plotted points.
                y = j * (MaxRecord - MinRecord) \ Math.Abs(MaxRecord - MinRecord)

                ReDim SplitString(5)

                ' Built as h:mm:ss.00 and then stripped of leading zeros and colons: 83 s gives
                ' "0:01:23.00", drawn as "1:23.00".
                SplitString(0) = ((y + MinRecord) \ 3600).ToString("0")
                SplitString(1) = ":"
                SplitString(2) = (((y + MinRecord) Mod 3600) \ 60).ToString("00")
                SplitString(3) = ":"
                SplitString(4) = ((y + MinRecord) Mod 60).ToString("00")
                SplitString(5) = ".00"

                str = String.Concat(SplitString)
                m = str

                Do While m.Substring(0, 1) = "0" Or m.Substring(0, 1) = ":"
                    m = m.Substring(1)
                Loop

                g.DrawString(m, _
                             Font, _
                             Brushes.Black, _
                             DrawRectF.Left - Height, _
                             DrawRectF.Bottom - j * YScaler, _
                             SF)
                ' Between whole-second lines, the dotted sub-lines get labels too, except above
                ' the top line.
                If i = 1 And j <> Math.Abs(MaxRecord - MinRecord) Then

                    'YLine間の文字列張り付け
                    Dim Time As Single

                    ' The seconds are read back from the h:mm:ss text: "0:01:23.00" gives 0, 1 and
                    ' 23.00, which is 83.
                    Time = Convert.ToSingle(str.Substring(0, 1)) * 3600 + Convert.ToSingle(str.Substring(2, 2)) * 60 + Convert.ToSingle(str.Substring(5))

                    For l As Integer = 1 To CInt(1 / z - 1)
                        ' Each step adds z seconds in the direction of the range: 83.1, 83.2 and
                        ' so on for tenths.
                        Time += z * ((MaxRecord - MinRecord) \ Math.Abs(MaxRecord - MinRecord))

                        ' Whole seconds come from the text before the decimal point; the fraction
                        ' stays in Time for the seconds field.
                        Dim ist As Integer = Convert.ToInt32(Time.ToString.Split("."c)(0))

                        ReDim SplitString(4)
                        SplitString(0) = (ist \ 3600).ToString()
                        SplitString(1) = ":"
                        SplitString(2) = ((ist Mod 3600) \ 60).ToString("00")
                        SplitString(3) = ":"
                        ' Seconds keep two decimals, so 83.1 gives "23.10" and the label
                        ' "1:23.10".
                        SplitString(4) = (Time Mod 60).ToString("00.00")

                        m = String.Concat(SplitString)

                        Do While m.Substring(0, 1) = "0" Or m.Substring(0, 1) = ":"
                            m = m.Substring(1)
                        Loop

                        g.DrawString(m, _
                                              Font, _
                                              Brushes.Black, _
                                              DrawRectF.Left - Height, _
                                              DrawRectF.Bottom - (j + z * l) * YScaler, _
                                              SF)
                    Next

                End If

            Next

            'X軸
            SF.Alignment = StringAlignment.Center

            ' Ticks sit on the first of every month that is a multiple of x months from the start,
            ' the same rule as the dotted month lines, and again the loop runs one day past the
            ' end.
            For Value As Integer = 0 To CInt(DateDiff(DateInterval.Day, StartDate, EndDate) + 1)

                If StartDate.AddDays(Value).Day <> 1 Then Continue For
                If ((StartDate.AddDays(Value).Year - StartDate.Year) * 12 + StartDate.AddDays(Value).Month - StartDate.Month) Mod x <> 0 Then Continue For


                '下Line
                g.DrawLine(Pens.Black, _
                           DrawRectF.Left + CSng(Value) * XScaler, DrawRectF.Bottom - Height / 2, _
                           DrawRectF.Left + CSng(Value) * XScaler, DrawRectF.Bottom + Height / 2)

                '月の数字
                str = Format(StartDate.AddDays(Value).Month, "00")

                ' Two-digit month number just below the tick.
                SS = g.MeasureString(str, Font)
                g.DrawString(str, _
                             Font, _
                             Brushes.Black, _
                             DrawRectF.Left + Value * XScaler, _
                             DrawRectF.Bottom + Height / 2 + SS.Height / 2 + 5, _
                             SF)
                '年
                If Not Value = 0 And StartDate.AddDays(Value).Year.ToString() = YearStr Then Continue For

                ' The year goes a second line lower at the first tick and wherever the year
                ' differs from the last one labelled.
                YearStr = StartDate.AddDays(Value).Year.ToString()

                SS = g.MeasureString(YearStr, Font)
                g.DrawString(YearStr, _
                             Font, _
                             Brushes.Black, _
                             DrawRectF.Left + Value * XScaler, _
                             DrawRectF.Bottom + Height / 2 + (SS.Height / 2 + 5) * 2, _
                             SF)

            Next

        Finally
            ' The font made at the start is disposed even when drawing throws.
            If Not Font Is Nothing Then Font.Dispose()

        End Try

    End Sub

End Module
