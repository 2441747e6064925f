Imports System.Drawing

''' <summary>
''' The 表示 menu, the context menu cmsMenu, the filters of ベストタイム一覧 and 競技別ランキング, and the column widths
''' and lap pane height kept in the settings, driven as the user drives them: the menus through their items, the
''' grids and lists by mouse messages (a right-click reaches the context menu as WM_CONTEXTMENU at the pointer).
''' </summary>
Public Class MenuTests

    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_CONTEXTMENU As Integer = &H7B
    Private Const WM_PAINT As Integer = &HF

    ''' <summary>
    ''' frmMain at its first start, then on a database of its own (other test runs share the home folder), with two
    ''' groups, three athletes (IDs 1-3), two meets (IDs 1-2) and four records (IDs 1-4) added and the best-time view
    ''' read again.
    ''' </summary>
    Private Shared Function OpenWithData() As frmMain
        TestEnv.ResetHome()
        Dim frm As frmMain = TestEnv.OpenMainForm()
        TestEnv.NewDatabase()
        Dim strStamp As String = "#" & Now.ToString & "#, 0)"
        GetValuefromSQL("INSERT INTO グループマスタ (グループ, 登録日時, 登録者ID) VALUES ('高校', " & strStamp)
        GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('山田太郎', 'ﾔﾏﾀﾞﾀﾛｳ', #1990/05/01#, 1, 1, " & strStamp)
        GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('鈴木花子', 'ｽｽﾞｷﾊﾅｺ', #2000/06/01#, 2, 2, " & strStamp)
        GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('佐藤次郎', 'ｻﾄｳｼﾞﾛｳ', #2005/01/01#, 1, 2, " & strStamp)
        GetValuefromSQL("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES ('春季大会', #2020/05/01#, 1, " & strStamp)
        GetValuefromSQL("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES ('秋季大会', #2022/10/01#, 1, " & strStamp)
        For Each strValues As String In {"1, 1, 1, 11.5", "1, 2, 1, 11.2", "2, 1, 1, 12.8", "3, 2, 3, 50.12"}
            GetValuefromSQL("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & strValues & ", " & strStamp)
        Next
        Reload(frm)
        Return frm
    End Function

    ''' <summary>Adds record 5, athlete 1's 1500m at meet 1, with its four splits.</summary>
    Private Shared Sub Add1500mWithLaps()
        GetValuefromSQL("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (1, 1, 5, 412.5, #2020/05/01#, 0)")
        For Each strLap As String In {"400, 105", "800, 214", "1200, 322", "1500, 412.5"}
            GetValuefromSQL("INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 登録日時, 登録者ID) VALUES (5, 1, " & strLap & ", #2020/05/01#, 0)")
        Next
    End Sub

    ''' <summary>The current view read again, as the program does after an import or a data move.</summary>
    Private Shared Sub Reload(ByVal frm As frmMain)
        Dim intIndex As Integer = frm.tscbSelectView.SelectedIndex
        frm.tscbSelectView.SelectedIndex = -1
        frm.tscbSelectView.SelectedIndex = intIndex
    End Sub

    ' wParam: the button held, MK_LBUTTON (1) or MK_RBUTTON (2); none once it is released.
    Private Shared Sub SendMouse(ByVal ctl As Control, ByVal intMsg As Integer, ByVal pt As Point)
        SendMessage(ctl, intMsg, New IntPtr(If(intMsg = WM_RBUTTONDOWN, 2, If(intMsg = WM_LBUTTONUP OrElse intMsg = WM_RBUTTONUP, 0, 1))), New IntPtr((pt.Y << 16) Or pt.X))
    End Sub

    Friend Shared Sub LeftClick(ByVal ctl As Control, ByVal pt As Point)
        SendMouse(ctl, WM_LBUTTONDOWN, pt)
        SendMouse(ctl, WM_LBUTTONUP, pt)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A right-click at pt: the pointer goes there (cmsMenu_Opening hit-tests it), the button is pressed and released
    ''' there, and the control opens its menu.
    ''' </summary>
    Private Shared Sub RightClick(ByVal ctl As Control, ByVal pt As Point)
        Cursor.Position = ctl.PointToScreen(pt)
        SendMouse(ctl, WM_RBUTTONDOWN, pt)
        SendMouse(ctl, WM_RBUTTONUP, pt)
        SendMouse(ctl, WM_CONTEXTMENU, ctl.PointToScreen(pt))
        Application.DoEvents()
    End Sub

    ''' <summary>A point inside a cell; row -1 is the column header, column -1 the row header.</summary>
    Private Shared Function CellPoint(ByVal dgv As DataGridView, ByVal intColumn As Integer, ByVal intRow As Integer) As Point
        Dim r As Rectangle = dgv.GetCellDisplayRectangle(intColumn, intRow, True)
        Return New Point(r.X + 5, r.Y + 5)
    End Function

    Private Shared Function ItemPoint(ByVal lb As ListBox, ByVal intIndex As Integer) As Point
        Dim r As Rectangle = lb.GetItemRectangle(intIndex)
        Return New Point(r.X + 20, r.Y + r.Height \ 2)
    End Function

    Private Shared Function ViewItem(ByVal frm As frmMain, ByVal strText As String) As ToolStripMenuItem
        Return frm.miView.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(mi) mi.Text = strText)
    End Function

    Private Shared Function ViewAllItem(ByVal frm As frmMain) As ToolStripMenuItem
        Return DirectCast(frm.miView.DropDownItems(frm.miView.DropDownItems.Count - 1), ToolStripMenuItem)
    End Function

    ''' <summary>The shown event columns of a list grid: those after its fixed columns, which are named by number.</summary>
    Private Shared Function ShownEvents(ByVal dgv As DataGridView) As String()
        Return dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) IsInteger(c.Name) AndAlso c.Visible).Select(Function(c) c.HeaderText).ToArray
    End Function

    ''' <summary>The strColumn values of the rows a grid shows.</summary>
    Private Shared Function Shown(ByVal dgv As DataGridView, ByVal strColumn As String) As Integer()
        Return dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells(strColumn).Value)).ToArray
    End Function

#Region "表示 menu"

    <Fact>
    Public Sub ViewMenu_Besttime_EventItemAndAllToggle_KeptIn表示競技DB()
        Using frm As frmMain = OpenWithData()
            Dim mi400 As ToolStripMenuItem = ViewItem(frm, "400m")
            Assert.True(mi400.Checked)
            mi400.PerformClick()
            Assert.False(frm.dgvBesttime.Columns("3").Visible)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 0 AND 競技ID = 3"))
            Reload(frm)
            Assert.DoesNotContain("400m", ShownEvents(frm.dgvBesttime))
            Assert.False(ViewItem(frm, "400m").Checked)

            ' すべて表示 shows and stores every event.
            Assert.Equal("すべて表示", ViewAllItem(frm).Text)
            ViewAllItem(frm).PerformClick()
            Assert.Equal(22, ShownEvents(frm.dgvBesttime).Length)
            Assert.Equal(22, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 0"))

            ' With every event checked, opening the menu offers すべて非表示, which hides and stores them all.
            Reload(frm)
            frm.miView.ShowDropDown()
            Application.DoEvents()
            Assert.Equal("すべて非表示", ViewAllItem(frm).Text)
            frm.miView.HideDropDown()
            ViewAllItem(frm).PerformClick()
            Assert.Empty(ShownEvents(frm.dgvBesttime))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 0"))
            Assert.Equal("すべて表示", ViewAllItem(frm).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ViewMenu_Indivisual_KeptPerAthlete()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 1
            Assert.Equal(1, CInt(frm.lbIndivisualName.SelectedValue))
            ' Athlete 1 has no rows in 表示競技DB: no event is shown until one is chosen.
            Assert.Empty(ShownEvents(frm.dgvIndivisual))
            ViewItem(frm, "100m").PerformClick()
            Assert.Equal({"100m"}, ShownEvents(frm.dgvIndivisual))
            Assert.Equal(1, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 1 AND 競技ID = 1"))

            frm.lbIndivisualName.SelectedIndex = -1
            frm.lbIndivisualName.SelectedIndex = 0
            Assert.Equal({"100m"}, ShownEvents(frm.dgvIndivisual))
            Assert.True(ViewItem(frm, "100m").Checked)
            Assert.False(ViewItem(frm, "200m").Checked)
            ' The best-time view's choice (選手ID 0) is untouched.
            Assert.Equal(14, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 0"))
        End Using
    End Sub

#End Region

#Region "Context menu"

    <Fact>
    Public Sub ContextMenu_Besttime_HideColumnAndCopy()
        Using frm As frmMain = OpenWithData()
            Dim dgv As DataGridViewEX = frm.dgvBesttime
            RightClick(dgv, CellPoint(dgv, dgv.Columns("1").Index, -1))
            Assert.True(frm.cmsMenu.Visible)
            Assert.True(frm.cmsHideColumn.Visible)
            frm.cmsHideColumn.PerformClick()
            Assert.False(dgv.Columns("1").Visible)
            Assert.False(ViewItem(frm, "100m").Checked)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 0 AND 競技ID = 1"))

            RightClick(dgv, CellPoint(dgv, dgv.Columns("氏名").Index, 1))
            Assert.True(frm.cmsCopy.Visible)
            frm.cmsCopy.PerformClick()
            Assert.Equal(dgv.Rows(1).Cells("氏名").Value, Clipboard.GetText())
            ' An empty cell copied empties the clipboard.
            RightClick(dgv, CellPoint(dgv, dgv.Columns("2").Index, 1))
            frm.cmsCopy.PerformClick()
            Assert.Equal("", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_Ranking_OpensAndCopies()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 4
            Dim dgv As DataGridViewEX = frm.dgvEvent
            ' The ranking view has no 表示 items; the menu opened on a cell all the same.
            RightClick(dgv, CellPoint(dgv, dgv.Columns("氏名").Index, 0))
            Assert.True(frm.cmsMenu.Visible)
            Assert.True(frm.cmsCopy.Visible)
            frm.cmsCopy.PerformClick()
            Assert.Equal(dgv.Rows(0).Cells("氏名").Value, Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_Indivisual_ClearRecordAndDeleteMeetRow()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 1
            Dim dgv As DataGridViewEX = frm.dgvIndivisual
            ViewItem(frm, "100m").PerformClick()
            ' Row 0 is meet 1 (11.5), row 1 meet 2 (11.2). Clear on the cell clicked before empties it and deletes its
            ' record.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("1").Index, 0))
            RightClick(dgv, CellPoint(dgv, dgv.Columns("1").Index, 0))
            Assert.True(frm.cmsClear.Visible)
            frm.cmsClear.PerformClick()
            Assert.Equal(DBNull.Value, dgv.Rows(0).Cells("1").Value)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 記録DB WHERE 選手ID = 1 AND 大会ID = 1"))

            RightClick(dgv, CellPoint(dgv, -1, 1))
            Assert.True(frm.cmsRowDelete.Visible)
            Using answers As New ModalAnswers
                frm.cmsRowDelete.PerformClick()
            End Using
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 記録DB WHERE 選手ID = 1"))
            Assert.Equal({1}, Shown(dgv, "大会ID"))
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_Laps_ClearSplitAndDeleteRace()
        Using frm As frmMain = OpenWithData()
            Add1500mWithLaps()
            GetValuefromSQL("INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 登録日時, 登録者ID) VALUES (5, 2, 800, 210, #2020/05/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 1
            ViewItem(frm, "1500m").PerformClick()
            LeftClick(frm.dgvIndivisual, CellPoint(frm.dgvIndivisual, frm.dgvIndivisual.Columns("5").Index, 0))
            Dim dgvLap As DataGridViewEX = frm.dgvIndivisualLap
            Assert.Equal(CSng(214), dgvLap.Rows(0).Cells("800").Value)

            ' Clear on the cell clicked before: the split of that race only.
            LeftClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("800").Index, 0))
            RightClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("800").Index, 0))
            frm.cmsClear.PerformClick()
            Assert.Equal(DBNull.Value, dgvLap.Rows(0).Cells("800").Value)
            Assert.Equal({"2"}, Rows("SELECT レースID FROM ラップタイムDB WHERE 距離 = 800"))
            ' A selection from 記録, the current cell, to 1200: Clear on its 1200 cell clears that split.
            LeftClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("記録").Index, 0))
            dgvLap.Rows(0).Cells("1200").Selected = True
            RightClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("1200").Index, 0))
            frm.cmsClear.PerformClick()
            Assert.Equal(DBNull.Value, dgvLap.Rows(0).Cells("1200").Value)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM ラップタイムDB WHERE 距離 = 1200"))

            RightClick(dgvLap, CellPoint(dgvLap, -1, 0))
            Using answers As New ModalAnswers
                frm.cmsRowDelete.PerformClick()
            End Using
            Assert.Equal({"2"}, Rows("SELECT レースID FROM ラップタイムDB"))
            Assert.Equal({5}, Shown(dgvLap, "記録ID"))
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_Database_DeleteRow_RowAfterItCurrentWithItsEvents_NameTypedInTheNewRowAdded()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            For Each strName As String In {"田中三郎", "中村四郎"}
                GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('" & strName & "', 'ﾀﾅｶｻﾌﾞﾛｳ', #1995/03/03#, 1, 1, #2020/01/01#, 0)")
            Next
            GetValuefromSQL("INSERT INTO 表示競技DB (選手ID, 競技ID, 登録日時, 登録者ID) VALUES (5, 3, #2020/01/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "選手"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            ' Athlete 4 deleted: athlete 5 after it becomes the current row, its event ticked beside it.
            RightClick(dgv, CellPoint(dgv, -1, Array.IndexOf(Shown(dgv, "選手ID"), 4)))
            frm.cmsRowDelete.PerformClick()
            Assert.Equal({1, 2, 3, 5}, Shown(dgv, "選手ID"))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 選手マスタ WHERE 選手ID = 4"))
            Assert.Equal(5, dgv.CurrentRow.Cells("選手ID").Value)
            Assert.Equal({3}, DirectCast(frm.dgvDatabaseView.DataSource, DataTable).Rows.Cast(Of DataRow).Where(Function(dr) CBool(dr("チェック"))).Select(Function(dr) CInt(dr("競技ID"))))

            ' A name typed into the new row, clicked, is a row of its own: athlete 5 stays as it was.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("氏名").Index, dgv.NewRowIndex))
            TypeInto(dgv, dgv.NewRowIndex, "氏名", "小田九郎")
            PressKey(dgv, Keys.Enter)
            Assert.Equal({"中村四郎", "小田九郎"}, dgv.Rows.Cast(Of DataGridViewRow).Skip(3).Take(2).Select(Function(r) r.Cells("氏名").Value))
            Assert.Equal({"5|中村四郎|2020/01/01 0:00:00"}, Rows("SELECT 選手ID, 氏名, 登録日時 FROM 選手マスタ WHERE 選手ID > 3"))
            Assert.Equal(1, answers.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_DataMove_AthleteRecordsToAnother()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 1
            frm.cbIndivisualGroup.SelectedValue = 2
            ' The right-click picks 佐藤次郎 (ID 3), whose 400m goes to 鈴木花子 (ID 2); he is then deleted.
            RightClick(frm.lbIndivisualName, ItemPoint(frm.lbIndivisualName, 1))
            Assert.Equal(3, CInt(frm.lbIndivisualName.SelectedValue))
            Assert.True(frm.cmsDataMove.Visible)
            ' Posted, so that the timer of answers is free to answer the two message boxes that the move opens.
            Using answers As New ModalAnswers With {.OnDialog = Sub(f) f.BeginInvoke(Sub()
                                                                                       Dim dlg As dlgDataMove = DirectCast(f, dlgDataMove)
                                                                                       dlg.cbSelect1.SelectedValue = 2
                                                                                       dlg.cbSelect2.SelectedValue = 2
                                                                                       dlg.chkDeleteTarget.Checked = True
                                                                                       dlg.btnDataMove.PerformClick()
                                                                                   End Sub)}
                frm.cmsDataMove.PerformClick()
            End Using
            Assert.Equal(2, Count("SELECT COUNT(*) FROM 記録DB WHERE 選手ID = 2"))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 選手マスタ WHERE 選手ID = 3"))
            Assert.Equal(1, frm.tscbSelectView.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_DataMove_MeetRecordsToAnotherOfItsYear()
        Using frm As frmMain = OpenWithData()
            GetValuefromSQL("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES ('冬季大会', #2022/12/01#, 1, #2020/01/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 2
            Dim intMeets() As Integer = DirectCast(frm.lbRaceName.DataSource, DataTable).DefaultView.Cast(Of DataRowView).Select(Function(r) CInt(r("大会ID"))).ToArray
            RightClick(frm.lbRaceName, ItemPoint(frm.lbRaceName, Array.IndexOf(intMeets, 2)))
            Assert.Equal(2, CInt(frm.lbRaceName.SelectedValue))
            Dim strYears() As String = Nothing
            Dim intMeetsOf2022 As Integer
            Dim exEmptyYear As Exception = Nothing
            Using answers As New ModalAnswers With {.OnDialog = Sub(f) f.BeginInvoke(Sub()
                                                                                       Dim dlg As dlgDataMove = DirectCast(f, dlgDataMove)
                                                                                       strYears = dlg.cbSelect1.Items.Cast(Of String).ToArray
                                                                                       ' 2021 has no meets: there is no target, and the move does nothing.
                                                                                       dlg.cbSelect1.SelectedIndex = 1
                                                                                       exEmptyYear = Record.Exception(Sub() dlg.btnDataMove.PerformClick())
                                                                                       dlg.cbSelect1.SelectedIndex = 2
                                                                                       intMeetsOf2022 = dlg.cbSelect2.Items.Count
                                                                                       dlg.cbSelect2.SelectedValue = 3
                                                                                       dlg.btnDataMove.PerformClick()
                                                                                   End Sub)}
                frm.cmsDataMove.PerformClick()
            End Using
            ' One entry per year from the first meet to the last; a year lists its own meets.
            Assert.Equal({"2020 年", "2021 年", "2022 年"}, strYears)
            Assert.Equal(2, intMeetsOf2022)
            Assert.Null(exEmptyYear)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 記録DB WHERE 大会ID = 2"))
            Assert.Equal(2, Count("SELECT COUNT(*) FROM 記録DB WHERE 大会ID = 3"))
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenu_GraphColour_SwatchAndChoice()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 3
            Dim dgv As DataGridViewEX = frm.dgvGraphName
            RightClick(dgv, CellPoint(dgv, dgv.Columns("色").Index, 0))
            Dim tsmi As ToolStripItem = frm.cmsMenu.Items("cmsGraphColor2")
            Assert.True(tsmi.Visible)
            Assert.False(frm.cmsCopy.Visible)
            ' Each colour item is painted as a swatch of its colour, 5 px inside the item.
            Using bmp As New Bitmap(frm.cmsMenu.Width, frm.cmsMenu.Height)
                frm.cmsMenu.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                Assert.Equal(Settings.Instance.GraphColor(2).ToArgb, bmp.GetPixel(tsmi.Bounds.X + tsmi.Bounds.Width \ 2, tsmi.Bounds.Y + tsmi.Bounds.Height \ 2).ToArgb)
                Assert.NotEqual(Settings.Instance.GraphColor(2).ToArgb, bmp.GetPixel(tsmi.Bounds.X + 2, tsmi.Bounds.Y + 2).ToArgb)
            End Using
            tsmi.PerformClick()
            Assert.Equal(Settings.Instance.GraphColor(2).Name, dgv.Rows(0).Cells("色").Value)

            ' Again on that cell, now the current one: the colour picked stays once the current cell moves on.
            RightClick(dgv, CellPoint(dgv, dgv.Columns("色").Index, 0))
            frm.cmsMenu.Items("cmsGraphColor3").PerformClick()
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("氏名").Index, 0))
            Assert.Equal(Settings.Instance.GraphColor(3).Name, dgv.Rows(0).Cells("色").Value)
        End Using
    End Sub

#End Region

#Region "Grids by mouse and keys"

    <Fact>
    Public Sub Grid_Indivisual_HeaderClickedRowDeletedByKey_ThenByMenuAfterTheMessage()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            frm.tscbSelectView.SelectedIndex = 1
            Dim dgv As DataGridViewEX = frm.dgvIndivisual
            ' Row 0 is meet 1, row 1 meet 2; row 1's header clicked and Delete pressed: row 1 is asked for and deleted.
            LeftClick(dgv, CellPoint(dgv, -1, 1))
            PressKey(dgv, Keys.Delete)
            Assert.Equal({"確認: 秋季大会 の記録をすべて削除します。"}, answers.Messages)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 記録DB WHERE 選手ID = 1 AND 大会ID = 2"))
            Assert.Equal({1}, Shown(dgv, "大会ID"))

            ' The closed message box took the grid's focus; 行の削除 on the row left deletes it all the same.
            RightClick(dgv, CellPoint(dgv, -1, 0))
            frm.cmsRowDelete.PerformClick()
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 記録DB WHERE 選手ID = 1"))
            Assert.Empty(Shown(dgv, "大会ID"))
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Indivisual_EnterInALapAndInTheLastShownEvent_EditsSaved_TheLapGridEmptiedStillPaints()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            Add1500mWithLaps()
            GetValuefromSQL("INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (2, 5, #2020/01/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 1
            ViewItem(frm, "1500m").PerformClick()
            Dim dgv As DataGridViewEX = frm.dgvIndivisual
            Dim dgvLap As DataGridViewEX = frm.dgvIndivisualLap
            ' The 400 split typed and left by Enter, then the meet's date clicked, which empties the lap grid; twice.
            For Each strSplit As String In {"10550", "10450"}
                LeftClick(dgv, CellPoint(dgv, dgv.Columns("5").Index, 0))
                LeftClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("400").Index, 0))
                TypeInto(dgvLap, 0, "400", strSplit)
                PressKey(dgvLap, Keys.Enter)
                LeftClick(dgv, CellPoint(dgv, dgv.Columns("日付").Index, 0))
                SendMessage(dgvLap, WM_PAINT, IntPtr.Zero, IntPtr.Zero)
            Next
            ' 1500m, the last shown column before the hidden events, typed in the second meet's row and left by Enter.
            TypeInto(dgv, 1, "5", "41000")
            PressKey(dgv, Keys.Enter)
            Assert.Equal(New Point(dgv.Columns("大会").Index, 2), dgv.CurrentCellAddress)
            Assert.Equal({"104.5"}, Rows("SELECT ラップタイム FROM ラップタイムDB WHERE 距離 = 400"))
            Assert.Equal({"410"}, Rows("SELECT 記録 FROM 記録DB WHERE 大会ID = 2 AND 競技ID = 5"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_IndivisualAndRace_ResultOfARowAddedNotYetSaved_ClickedWithNoLaps()
        Using frm As frmMain = OpenWithData()
            For Each intMeet As Integer In {1, 2}
                GetValuefromSQL("INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (" & intMeet & ", 1, #2020/01/01#, 0)")
            Next
            For Each intView As Integer In {1, 2}
                frm.tscbSelectView.SelectedIndex = intView
                If intView = 1 Then ViewItem(frm, "100m").PerformClick()
                Dim dgv As DataGridViewEX = If(intView = 1, frm.dgvIndivisual, frm.dgvRace)
                ' A row in the state the grid adds a typed row to its table in, before RowValidated saves it.
                Dim dr As DataRow = DirectCast(dgv.DataSource, DataTable).Rows.Add(DirectCast(dgv.DataSource, DataTable).Rows(0).ItemArray)
                dr(If(intView = 1, "大会ID", "選手ID")) = -1
                dr("1") = 10.5
                LeftClick(dgv, CellPoint(dgv, dgv.Columns("1").Index, dgv.Rows.Count - 2))
                Assert.Equal("-1", If(intView = 1, frm.dgvIndivisualLap, frm.dgvRaceLap).Tag)
                dr.Delete()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Database_WrongEntryKeepsOneNewRow_EscapeDropsIt_LastRowDeletedThenTableChanged()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            GetValuefromSQL("INSERT INTO 会場マスタ (会場, 登録日時, 登録者ID) VALUES ('市営競技場', #2020/01/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "大会"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            ' A date that does not exist, left by Tab, by a click on another row and on another table: refused each
            ' time, the typed row staying the one row beside the two meets and the new row.
            TypeInto(dgv, dgv.NewRowIndex, "大会", "夏季大会")
            TypeInto(dgv, dgv.CurrentRow.Index, "日付", "2026/02/30")
            PressKey(dgv, Keys.Tab)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("日付").Index, 0))
            LeftClick(frm.lbDatabaseTable, ItemPoint(frm.lbDatabaseTable, 0))
            Assert.Equal(3, answers.Messages.Count)
            Assert.Equal("大会", frm.lbDatabaseTable.Text)
            Assert.Equal(4, dgv.Rows.Count)

            ' Escape cancels the edit; the row, still without its date, is kept with a message and the grid keeps the
            ' focus; a second Escape drops the row.
            PressKey(dgv, Keys.Escape)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("日付").Index, 0))
            Assert.Equal("エラー: 大会の入力が完了していません。（ESCキーでキャンセル）", answers.Messages.Last)
            Assert.True(dgv.Focused)
            PressKey(dgv, Keys.Escape)
            Assert.Equal({1, 2}, Shown(dgv, "大会ID"))

            ' The last venue deleted by 行の削除, then another table clicked.
            LeftClick(frm.lbDatabaseTable, ItemPoint(frm.lbDatabaseTable, 2))
            RightClick(dgv, CellPoint(dgv, -1, 1))
            frm.cmsRowDelete.PerformClick()
            Assert.Equal({1}, Shown(dgv, "会場ID"))
            LeftClick(frm.lbDatabaseTable, ItemPoint(frm.lbDatabaseTable, 3))
            Assert.Equal({1, 2}, Shown(dgv, "大会ID"))
            ' Escape on the new row leaves it the current row.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("日付").Index, dgv.NewRowIndex))
            PressKey(dgv, Keys.Escape)
            Assert.True(dgv.CurrentRow.IsNewRow)
            Assert.Equal({"陸上競技場"}, Rows("SELECT 会場 FROM 会場マスタ"))
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Database_RowsAddedByEnterAndClicks_EachSavedOnce_UntouchedRowNotWritten()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "グループ"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            ' A group typed into the new row, Enter; the new row below clicked, then another of its cells.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, dgv.NewRowIndex))
            TypeInto(dgv, dgv.NewRowIndex, "グループ", "陸上部")
            PressKey(dgv, Keys.Enter)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, dgv.NewRowIndex))
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("登録日時").Index, dgv.NewRowIndex))
            Assert.Equal({1, 2, 3}, Shown(dgv, "グループID"))
            Assert.Equal(4, dgv.Rows.Count)
            Assert.Equal(New Point(dgv.Columns("登録日時").Index, 3), dgv.CurrentCellAddress)

            ' The new row's cell clicked twice (its edit begun, nothing typed), then the cell above it and another row:
            ' no edit, no message, the row not written.
            Dim strStamp As String() = Rows("SELECT 登録日時 FROM グループマスタ")
            Threading.Thread.Sleep(1000)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 3))
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 3))
            Assert.True(dgv.IsCurrentCellInEditMode)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 2))
            Assert.False(dgv.IsCurrentCellInEditMode)
            Assert.Equal(4, dgv.Rows.Count)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 0))
            ' So is a saved row whose cell is clicked twice, its edit begun with nothing typed, then left.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 0))
            Assert.True(dgv.IsCurrentCellInEditMode)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 1))
            Assert.Equal(strStamp, Rows("SELECT 登録日時 FROM グループマスタ"))

            ' The next group, typed into the new row and left by a click on another row, is saved once too.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, dgv.NewRowIndex))
            TypeInto(dgv, dgv.NewRowIndex, "グループ", "駅伝部")
            PressKey(dgv, Keys.Enter)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 0))
            Assert.Equal({"一般", "高校", "陸上部", "駅伝部"}, Rows("SELECT グループ FROM グループマスタ ORDER BY グループID"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Database_UntouchedNewRowClickedAlongAndTabbed_NothingWritten_NameTypedThereAdded()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "グループ"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            ' A saved row clicked, then two cells of the new row one after the other, then Tab, nothing typed.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 0))
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, dgv.NewRowIndex))
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("登録日時").Index, dgv.NewRowIndex))
            Assert.Equal(New Point(dgv.Columns("登録日時").Index, 2), dgv.CurrentCellAddress)
            PressKey(dgv, Keys.Tab)
            Assert.Equal(2, dgv.CurrentCellAddress.Y)
            Assert.Equal(2, Count("SELECT COUNT(*) FROM グループマスタ"))

            ' A name typed there then, and Enter: one group added.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, dgv.NewRowIndex))
            TypeInto(dgv, dgv.NewRowIndex, "グループ", "陸上部")
            PressKey(dgv, Keys.Enter)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("グループ").Index, 0))
            Assert.Equal({"一般", "高校", "陸上部"}, Rows("SELECT グループ FROM グループマスタ ORDER BY グループID"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_HomeEndRightAndLeftPastHiddenColumns_KeepAShownCellCurrent()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 1
            Dim dgv As DataGridViewEX = frm.dgvIndivisual
            ViewItem(frm, "1500m").PerformClick()
            ' 1500m is the last shown column, before the hidden events.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("1").Index, 0))
            PressKey(dgv, Keys.End)
            Assert.Equal(New Point(dgv.Columns("5").Index, 0), dgv.CurrentCellAddress)
            PressKey(dgv, Keys.Right)
            Assert.Equal(New Point(dgv.Columns("5").Index, 0), dgv.CurrentCellAddress)
            PressKey(dgv, Keys.Home)
            Assert.Equal(New Point(dgv.Columns("大会").Index, 0), dgv.CurrentCellAddress)

            ' The 大会 table: the hidden 会場ID stands between 日付 and 会場.
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "大会"
            LeftClick(frm.dgvDatabase, CellPoint(frm.dgvDatabase, frm.dgvDatabase.Columns("会場").Index, 0))
            PressKey(frm.dgvDatabase, Keys.Left)
            Assert.Equal(New Point(frm.dgvDatabase.Columns("日付").Index, 0), frm.dgvDatabase.CurrentCellAddress)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Database_ScrolledByEnd_GrownAsTheEventPanelCloses_ShowsItsFirstColumnsAgain()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "大会"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            Dim intFirstX As Integer = dgv.GetCellDisplayRectangle(dgv.Columns("大会").Index, 0, False).X
            ' End scrolls the grid beside the event panel to 登録者; the new row clicked closes the panel.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("大会").Index, 0))
            PressKey(dgv, Keys.End)
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("登録者").Index, dgv.NewRowIndex))
            SendMessage(dgv, WM_PAINT, IntPtr.Zero, IntPtr.Zero)
            Assert.Equal(0, dgv.HorizontalScrollingOffset)
            Assert.Equal(intFirstX, dgv.GetCellDisplayRectangle(dgv.Columns("大会").Index, 0, False).X)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Database_RefusedDateMendedInTheAddedRow_EnterMovesOn_RowSavedOnceWhenLeft()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            frm.tscbSelectView.SelectedIndex = 5
            frm.lbDatabaseTable.SelectedItem = "選手"
            Dim dgv As DataGridViewEX = frm.dgvDatabase
            ' A birth date that does not exist: refused by Enter and by a click on another table.
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("氏名").Index, dgv.NewRowIndex))
            For Each strText As String In {"小田九郎", "ｵﾀﾞｸﾛｳ", "2001/13/40"}
                TypeInto(dgv, dgv.CurrentRow.Index, dgv.CurrentCell.OwningColumn.Name, strText)
                PressKey(dgv, Keys.Enter)
            Next
            LeftClick(frm.lbDatabaseTable, ItemPoint(frm.lbDatabaseTable, 2))
            Assert.Equal(2, answers.Messages.Count)

            ' Mended: Enter moves on along the row, which is saved once, with its events, when the table is left.
            dgv.EditingControl.Text = "2007/07/07"
            PressKey(dgv, Keys.Enter)
            Assert.Equal(New Point(dgv.Columns("性別").Index, 3), dgv.CurrentCellAddress)
            Assert.Equal(0, Count("SELECT COUNT(*) FROM 選手マスタ WHERE 選手ID = 4"))
            LeftClick(frm.lbDatabaseTable, ItemPoint(frm.lbDatabaseTable, 2))
            Assert.Equal("会場", frm.lbDatabaseTable.Text)
            Assert.Equal({"4|小田九郎|2007/07/07 0:00:00"}, Rows("SELECT 選手ID, 氏名, 生年月日 FROM 選手マスタ WHERE 選手ID > 3"))
            Assert.Equal(Settings.Instance.IndivisualView.Length, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 4"))
            Assert.Equal(2, answers.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_Lap_NoRaceYet_KeyAsksOnce_EscapeOnTheOnlyRow_NoLapSaved()
        Using frm As frmMain = OpenWithData(), answers As New ModalAnswers
            GetValuefromSQL("INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (1, 1, 5, 412.5, #2020/05/01#, 0)")
            frm.tscbSelectView.SelectedIndex = 1
            ViewItem(frm, "1500m").PerformClick()
            LeftClick(frm.dgvIndivisual, CellPoint(frm.dgvIndivisual, frm.dgvIndivisual.Columns("5").Index, 0))
            Dim dgvLap As DataGridViewEX = frm.dgvIndivisualLap
            ' The 400 cell of the lap grid's only row, the new row, clicked and "5" typed (key-down, character, key-up).
            LeftClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("400").Index, dgvLap.NewRowIndex))
            Assert.Equal(dgvLap.Columns("400").Index, dgvLap.CurrentCellAddress.X)
            For Each intMessage As Integer In {&H100, &H102, &H101}
                SendMessage(dgvLap, intMessage, New IntPtr(Keys.D5), IntPtr.Zero)
            Next
            Assert.Equal({"エラー: レース情報が入力されていません。入力後、記録の入力を行ってください。"}, answers.Messages)
            Assert.False(dgvLap.IsCurrentCellInEditMode)

            ' A race picked, its edit putting 「ESCキーでキャンセル」 in the status bar, which moves nothing under the pointer; then
            ' Escape twice, which clears it, and the record grid clicked: no lap saved.
            LeftClick(dgvLap, CellPoint(dgvLap, dgvLap.Columns("レース").Index, dgvLap.NewRowIndex))
            Dim ptLap As Point = dgvLap.PointToScreen(Point.Empty)
            TypeInto(dgvLap, dgvLap.NewRowIndex, "レース", "決勝")
            Assert.Equal(ptLap, dgvLap.PointToScreen(Point.Empty))
            PressKey(dgvLap, Keys.Escape)
            PressKey(dgvLap, Keys.Escape)
            Assert.True(dgvLap.CurrentRow.IsNewRow)
            Assert.Equal("", frm.tsStatusLabel.Text)
            LeftClick(frm.dgvIndivisual, CellPoint(frm.dgvIndivisual, frm.dgvIndivisual.Columns("5").Index, 0))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM ラップタイムDB"))
        End Using
    End Sub

#End Region

#Region "Filters"

    <Fact>
    Public Sub BesttimeFilters_GroupSexBirth()
        Using frm As frmMain = OpenWithData()
            Dim dgv As DataGridViewEX = frm.dgvBesttime
            Assert.Equal({1, 2, 3}, Shown(dgv, "選手ID"))
            ' A click on 一般 unchecks it.
            LeftClick(frm.clbBesttimeGroup, ItemPoint(frm.clbBesttimeGroup, 0))
            Assert.Equal({2, 3}, Shown(dgv, "選手ID"))
            frm.cbBesttimeSex.SelectedIndex = 1
            Assert.Equal({3}, Shown(dgv, "選手ID"))
            frm.cbBesttimeSex.SelectedIndex = 0
            ' Births from the first day to the last, both taken.
            frm.dtpBesttimeScope1.Value = #6/1/2000#
            frm.dtpBesttimeScope2.Value = #1/1/2005#
            Assert.Equal({2, 3}, Shown(dgv, "選手ID"))
        End Using
    End Sub

    <Fact>
    Public Sub IndivisualAndRaceFilters_DateRangeTakesItsEndDay()
        Using frm As frmMain = OpenWithData()
            ' A range of one day: athlete 1's meet of that day (meet 1, 2020/05/01).
            frm.tscbSelectView.SelectedIndex = 1
            frm.dtpIndivisualScope1.Value = #5/1/2020#
            frm.dtpIndivisualScope2.Value = #5/1/2020#
            Assert.Equal({1}, Shown(frm.dgvIndivisual, "大会ID"))
            ' Up to meet 2's day (2022/10/01): both meets listed.
            frm.tscbSelectView.SelectedIndex = 2
            frm.dtpRaceScope2.Value = #10/1/2022#
            Assert.Equal(2, frm.lbRaceName.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RankingFilters_EventGroupSexBirthDate()
        Using frm As frmMain = OpenWithData()
            frm.tscbSelectView.SelectedIndex = 4
            Dim dgv As DataGridViewEX = frm.dgvEvent
            Assert.Equal({2, 1, 3}, Shown(dgv, "記録ID"))
            frm.cbEventEvent.SelectedValue = 3
            Assert.Equal({4}, Shown(dgv, "記録ID"))
            frm.cbEventEvent.SelectedValue = 1
            ' A click on 高校 unchecks it, a second checks it again.
            LeftClick(frm.clbEventGroup, ItemPoint(frm.clbEventGroup, 1))
            Assert.Equal({2, 1}, Shown(dgv, "記録ID"))
            LeftClick(frm.clbEventGroup, ItemPoint(frm.clbEventGroup, 1))
            frm.cbEventSex.SelectedIndex = 2
            Assert.Equal({3}, Shown(dgv, "記録ID"))
            frm.cbEventSex.SelectedIndex = 0
            ' Both ranges take their end days.
            frm.dtpEventDateScope2.Value = #5/1/2020#
            Assert.Equal({1, 3}, Shown(dgv, "記録ID"))
            frm.dtpEventBirthScope1.Value = #6/1/2000#
            frm.dtpEventBirthScope2.Value = #6/1/2000#
            Assert.Equal({3}, Shown(dgv, "記録ID"))
        End Using
    End Sub

#End Region

#Region "Settings"

    <Fact>
    Public Sub ColumnWidths_KeptInSettings()
        Using frm As frmMain = OpenWithData()
            Add1500mWithLaps()
            Reload(frm)
            Dim dgv As DataGridViewEX = frm.dgvBesttime
            dgv.Columns("3").Width = 120
            Assert.All(dgv.Columns.Cast(Of DataGridViewColumn).Skip(7), Sub(c) Assert.Equal(120, c.Width))
            LeftClick(dgv, CellPoint(dgv, dgv.Columns("5").Index, 0))
            Dim dgvLap As DataGridViewEX = frm.dgvBesttimeLap
            dgvLap.Columns("800").Width = 80
            Assert.All(dgvLap.Columns.Cast(Of DataGridViewColumn).Skip(dgvLap.Columns("風速").Index + 1), Sub(c) Assert.Equal(80, c.Width))

            Settings.LoadFromBinaryFile()
            Assert.Equal(120, Settings.Instance.RecordColumnWidth)
            Assert.Equal(80, Settings.Instance.LapColumnWidth)
            Reload(frm)
            Assert.Equal(120, dgv.Columns("1").Width)
        End Using
    End Sub

    <Fact>
    Public Sub LapPaneHeight_KeptInSettings_AtMost200()
        Using frm As frmMain = OpenWithData()
            Dim sc As SplitContainer = frm.scBesttimeView1
            Dim Drag = Sub(ByVal intBy As Integer)
                           Dim pt As New Point(sc.Width \ 2, sc.SplitterRectangle.Y + 2)
                           SendMouse(sc, WM_LBUTTONDOWN, pt)
                           pt.Y += intBy
                           SendMouse(sc, WM_MOUSEMOVE, pt)
                           SendMouse(sc, WM_LBUTTONUP, pt)
                           Application.DoEvents()
                       End Sub
            Assert.Equal(130, sc.Height - sc.SplitterDistance)
            Drag(-40)
            Settings.LoadFromBinaryFile()
            Assert.Equal(170, Settings.Instance.ViewLapHeight)
            Assert.Equal(170, sc.Height - sc.SplitterDistance)
            Drag(-100)
            Assert.Equal(200, sc.Height - sc.SplitterDistance)
            Settings.LoadFromBinaryFile()
            Assert.Equal(200, Settings.Instance.ViewLapHeight)
            frm.tscbSelectView.SelectedIndex = 1
            Assert.Equal(200, frm.scIndivisualView1.Height - frm.scIndivisualView1.SplitterDistance)
        End Using
    End Sub

#End Region

End Class
