''' <summary>
''' Edits the settings that only this dialog sets. OK saves them and returns OK, and frmMain then
''' rebuilds its view; Cancel leaves the settings as they were.
''' </summary>
Public Class dlgSetup

    ''' <summary>
    ''' 競技情報 in list order: row i is item i of both event lists.
    ''' </summary>
    Private dtKyogi As DataTable

    Private Sub dlgSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        chkViewLapFlag.Checked = Settings.Instance.ViewLapFlag
        pnlRowsDefaultBackColor.BackColor = Settings.Instance.RowsDefaultBackColor
        chkGraphXLineVisible.Checked = Settings.Instance.GraphXLineVisible
        chkGraphNameVisible.Checked = Settings.Instance.GraphNameVisible
        chkGraphRecordVisible.Checked = Settings.Instance.GraphRecordVisible

        ' Rows are ordered by 種目ID, then 距離, and GetEventList maps checked indices back through
        ' these same rows, so the table must stay as loaded until OK.
        dtKyogi = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")
        SetEventList(clbIndivisualView, Settings.Instance.IndivisualView)
        SetEventList(clbRaceView, Settings.Instance.RaceView)
    End Sub

    '競技一覧を作成し、登録済みの競技にチェックを入れる
    Private Sub SetEventList(ByVal clb As CheckedListBox, ByVal intView As Integer())
        For Each dr As DataRow In dtKyogi.Rows
            ' An event is checked when its 競技ID appears anywhere in the saved array; IDs in the
            ' array that match no 競技情報 row are dropped on the next OK.
            clb.Items.Add(dr("競技"), Array.IndexOf(intView, CInt(dr("競技ID"))) >= 0)
        Next
    End Sub

    'チェックされた競技のIDを一覧の順に返す
    Private Function GetEventList(ByVal clb As CheckedListBox) As Integer()
        ' CheckedIndices come in ascending order, so checking items 2 and 0 saves the 競技ID of row
        ' 0 and then row 2, in list order whatever order the settings held.
        Return (From i As Integer In clb.CheckedIndices Select CInt(dtKyogi.Rows(i)("競技ID"))).ToArray
    End Function

    Private Sub btnRowsDefaultBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowsDefaultBackColor.Click
        Using dlg As New ColorDialog
            ' The picker opens on the colour the panel shows now; Cancel leaves the panel as it
            ' was.
            dlg.Color = pnlRowsDefaultBackColor.BackColor
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                pnlRowsDefaultBackColor.BackColor = dlg.Color
            End If
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Settings.Instance.ViewLapFlag = chkViewLapFlag.Checked
        Settings.Instance.RowsDefaultBackColor = pnlRowsDefaultBackColor.BackColor
        Settings.Instance.GraphXLineVisible = chkGraphXLineVisible.Checked
        Settings.Instance.GraphNameVisible = chkGraphNameVisible.Checked
        Settings.Instance.GraphRecordVisible = chkGraphRecordVisible.Checked
        Settings.Instance.IndivisualView = GetEventList(clbIndivisualView)
        Settings.Instance.RaceView = GetEventList(clbRaceView)
        ' Every value is put into Settings.Instance before this single save, so all the edits are
        ' written together.
        Settings.SaveToBinaryFile()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
