Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BESTTIME_MASTER_for_TRACK.frmMain
        End Sub

    End Class

End Namespace
