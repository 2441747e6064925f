''' <summary>
''' データベース管理 (view 5): a master table edited through the grid as the user edits it, its filter, the event check
''' list of 大会; 大会別一覧's athlete editing (dlgSelectObject, dlgSelectEntry); ヘルプ.
''' </summary>
Public Class DatabaseTests

    ''' <summary>The main form on a fresh start with view 5 chosen and the table strTable shown.</summary>
    Private Shared Function OpenDatabaseView(ByVal strTable As String) As frmMain
        ResetHome()
        Dim frm As frmMain = OpenMainForm()
        frm.tscbSelectView.SelectedIndex = 5
        frm.lbDatabaseTable.SelectedItem = strTable
        frm.dgvDatabase.Focus()
        Return frm
    End Function

    <Fact>
    Public Sub Venue_AddedEditedFilteredAndDeletedInTheGrid()
        Using frm As frmMain = OpenDatabaseView("会場"), answers As New ModalAnswers
            Dim dgv As DataGridViewEX = frm.dgvDatabase

            ' Typed into the new row, then renamed: each is saved as its row is left.
            TypeInto(dgv, dgv.NewRowIndex, "会場", "市営競技場")
            dgv.CurrentCell = dgv.Rows(0).Cells("会場")
            TypeInto(dgv, 1, "会場", "県営競技場")
            dgv.CurrentCell = dgv.Rows(0).Cells("会場")
            Assert.Equal({"陸上競技場", "県営競技場"}, Rows("SELECT 会場 FROM 会場マスタ ORDER BY 会場ID"))

            ' The filter box of 会場 leaves the rows that hold its text.
            Dim rtbFilter As RichTextBox = frm.gbDatabaseFilter.Controls.OfType(Of RichTextBox).Single(Function(rtb) rtb.Tag.ToString = "会場")
            rtbFilter.Text = "県営"
            Assert.Equal({"県営競技場"}, Shown(dgv, "会場"))
            rtbFilter.Text = ""

            ' The row chosen by its header and Delete pressed: asked, then gone from the grid and the table.
            dgv.CurrentCell = dgv.Rows(1).Cells("会場")
            dgv.Rows(1).Selected = True
            PressKey(dgv, Keys.Delete)
            Assert.Equal({"確認: 会場 県営競技場 を削除します。"}, answers.Messages)
            Assert.Equal({"陸上競技場"}, Shown(dgv, "会場"))
            Assert.Equal({"陸上競技場"}, Rows("SELECT 会場 FROM 会場マスタ"))
        End Using
    End Sub

    <Fact>
    Public Sub Meet_AddedWithTheDefaultEvents_EventCheckedIsSaved()
        Using frm As frmMain = OpenDatabaseView("大会"), answers As New ModalAnswers
            Dim dgv As DataGridViewEX = frm.dgvDatabase

            ' The meet and its date typed into the new row; it is saved with the first venue as the new row is entered.
            Dim intRow As Integer = dgv.NewRowIndex
            TypeInto(dgv, intRow, "大会", "春季記録会")
            TypeInto(dgv, intRow, "日付", "2024/05/03")
            dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("大会")
            Assert.Equal({"春季記録会|2024/05/03 0:00:00|陸上競技場"}, Rows("SELECT 大会, 日付, 会場 FROM 大会情報"))
            Dim strDefaults As String() = Settings.Instance.RaceView.Select(Function(i) i.ToString).ToArray
            Assert.Equal(strDefaults, Rows("SELECT 競技ID FROM 開催競技DB ORDER BY 競技ID"))

            ' Back on the meet, the list beside checks its events; 室内400m checked there is saved as its row is left.
            dgv.CurrentCell = dgv.Rows(0).Cells("大会")
            Dim dgvEvents As DataGridViewEX = frm.dgvDatabaseView
            Dim dtEvents As DataTable = dgvEvents.DataSource
            Assert.Equal(strDefaults, dtEvents.Select("チェック = True", "競技ID").Select(Function(dr) dr("競技ID").ToString))
            dgvEvents.Focus()
            dgvEvents.CurrentCell = dgvEvents.Rows(dtEvents.Rows.IndexOf(dtEvents.Select("競技 = '室内400m'")(0))).Cells("チェック")
            dgvEvents.BeginEdit(True)
            DirectCast(dgvEvents.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = True
            dgvEvents.CurrentCell = dgvEvents.Rows(0).Cells("チェック")
            Assert.Equal({"室内400m"}, Rows("SELECT 競技 FROM 開催競技DB LEFT JOIN 競技DB ON 開催競技DB.競技ID = 競技DB.競技ID WHERE 開催競技DB.競技ID > 18"))
            Assert.Empty(answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub RaceView_AthletesAddedToAMeet_KnownOnePickedNewOneRegisteredChangedOneUpdated()
        ResetHome()
        Using frm As frmMain = OpenMainForm(), answers As New ModalAnswers
            GetValuefromSQL("INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES ('山田太郎', 'ﾔﾏﾀﾞﾀﾛｳ', #2000/04/01#, 1, 1, #2020/01/01#, 0)")
            GetValuefromSQL("INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES ('春季記録会', #2024/05/03#, 1, #2020/01/01#, 0)")
            GetValuefromSQL("INSERT INTO 開催競技DB (大会ID, 競技ID, 登録日時, 登録者ID) VALUES (1, 3, #2020/01/01#, 0)")
            ' The known athlete is picked from the candidates; the changed details are kept for the athlete.
            answers.OnDialog = Sub(dlg)
                                   If TypeOf dlg Is dlgSelectObject Then DirectCast(dlg, dlgSelectObject).btnOK.PerformClick()
                                   If TypeOf dlg Is dlgSelectEntry Then DirectCast(dlg, dlgSelectEntry).btnSelectEntry2.PerformClick()
                               End Sub
            frm.tscbSelectView.SelectedIndex = 2
            Dim dgv As DataGridViewEX = frm.dgvRace
            dgv.Focus()

            ' A known name typed in the new row, then the 400m: the athlete is taken with his details.
            Dim intRow As Integer = dgv.NewRowIndex
            TypeInto(dgv, intRow, "氏名", "山田太郎")
            TypeInto(dgv, intRow, "3", "5234")
            dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("氏名")
            ' An unknown athlete: confirmed, then registered with the record.
            intRow = dgv.NewRowIndex
            TypeInto(dgv, intRow, "氏名", "佐藤次郎")
            TypeInto(dgv, intRow, "ﾌﾘｶﾞﾅ", "ｻﾄｳｼﾞﾛｳ")
            TypeInto(dgv, intRow, "生年月日", "2001/06/01")
            TypeInto(dgv, intRow, "3", "5500")
            dgv.CurrentCell = dgv.Rows(dgv.NewRowIndex).Cells("氏名")
            ' 山田's birthday changed: dlgSelectEntry asks, and the athlete's details are changed.
            TypeInto(dgv, 0, "生年月日", "2000/04/02")
            dgv.CurrentCell = dgv.Rows(1).Cells("氏名")

            Assert.Equal(1, answers.Messages.Count)
            Assert.EndsWith("この選手は登録されていない選手です。新規選手として登録します。", answers.Messages(0))
            Assert.Equal({"山田太郎|ﾔﾏﾀﾞﾀﾛｳ|2000/04/02 0:00:00", "佐藤次郎|ｻﾄｳｼﾞﾛｳ|2001/06/01 0:00:00"}, Rows("SELECT 氏名, ﾌﾘｶﾞﾅ, 生年月日 FROM 選手マスタ ORDER BY 選手ID"))
            Assert.Equal({"山田太郎|春季記録会|400m|52.34", "佐藤次郎|春季記録会|400m|55"}, Rows("SELECT 氏名, 大会, 競技, 記録 FROM 記録情報 ORDER BY 記録ID"))
            ' The new athlete gets the default events of the individual view.
            Assert.Equal(Settings.Instance.IndivisualView.Length, Count("SELECT COUNT(*) FROM 表示競技DB WHERE 選手ID = 2"))
        End Using
    End Sub

    <Fact>
    Public Sub HelpWithoutBrowserReportsItInMessageBox()
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Using frm As frmMain = OpenMainForm(), answers As New ModalAnswers
            ' No program to open the maker's page with (none is looked for outside PATH): nothing goes to the network.
            Environment.SetEnvironmentVariable("PATH", Path.GetTempPath())
            Try
                frm.tsmiHelp.PerformClick()
            Finally
                Environment.SetEnvironmentVariable("PATH", strPath)
            End Try
            ' MessageBox.Show(ex.Message) of LoadHelp: no caption, Mono's text of the Win32Exception.
            Assert.Equal({": Cannot find the specified file"}, answers.Messages)
        End Using
    End Sub

    ''' <summary>The strColumn values of the rows that dgv shows, the new row left out.</summary>
    Private Shared Function Shown(ByVal dgv As DataGridView, ByVal strColumn As String) As String()
        Return dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) Convert.ToString(r.Cells(strColumn).Value)).ToArray
    End Function

End Class
