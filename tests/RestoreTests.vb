Imports Mono.Data.Sqlite

''' <summary>
''' リストア of Ver.1.00 data (dlgRestore, a .mdb file picked in リストア) and the backup that closing the program
''' makes.
''' </summary>
Public Class RestoreTests

    ''' <summary>
    ''' A Ver.1.00 data file with the tables and columns that dlgRestore reads (an SQLite file, as the Jet stand-in
    ''' opens): an athlete with a 400m and a 10000m record at one meet, a lap of the 10000m taken at 5000 m in a
    ''' round (記録会) that Data.mdb lacks, and a field event that the restore leaves out, with a lap; a meet and an
    ''' athlete hidden (deleted) there, whose records and lap it leaves out too.
    ''' </summary>
    Private Shared Function NewVer100File() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(strFolder)
        Dim strFile As String = Path.Combine(strFolder, "Data100.mdb")
        Using cn As New SqliteConnection("Data Source=" & strFile), cmd As SqliteCommand = cn.CreateCommand
            cn.Open()
            cmd.CommandText = String.Join(";", {
                "CREATE TABLE DetailNameTable (DetailNameID INTEGER PRIMARY KEY, DetailName TEXT, [View] INT)",
                "CREATE TABLE EventCategoryTable (EventCategoryID INTEGER PRIMARY KEY, EventCategory INT, [View] INT)",
                "CREATE TABLE EventNameTable (EventNameID INTEGER PRIMARY KEY, EventName TEXT, EventTypeID INT, [View] INT)",
                "CREATE TABLE EventTable (EventID INTEGER PRIMARY KEY, Event TEXT, EventNameID INT, EventCategoryID INT, [View] INT)",
                "CREATE TABLE PlaceTable (PlaceID INTEGER PRIMARY KEY, Place TEXT, [View] INT)",
                "CREATE TABLE RaceTable (RaceID INTEGER PRIMARY KEY, Race TEXT, Date DATETIME, PlaceID INT, Event TEXT, [View] INT)",
                "CREATE TABLE GroupTable (GroupID INTEGER PRIMARY KEY, [Group] TEXT, [View] INT)",
                "CREATE TABLE MemberTable (MemberID INTEGER PRIMARY KEY, Name TEXT, Phonetic TEXT, SexID INT, Birthday DATETIME, GroupID INT, Event TEXT, [View] INT)",
                "CREATE TABLE DataTable (DataID INTEGER PRIMARY KEY, RaceID INT, MemberID INT, EventID INT, Record TEXT, [View] INT)",
                "CREATE TABLE DetailTable (DetailID INTEGER PRIMARY KEY, DataID INT, Detail TEXT, DetailNameID INT, [View] INT)",
                "CREATE TABLE RemarksTable (RemarksID INTEGER PRIMARY KEY, DetailID INT, RemarksIndex INT, [View] INT)",
                "INSERT INTO DetailNameTable VALUES (1, '決勝', 1), (2, '記録会', 1)",
                "INSERT INTO EventCategoryTable VALUES (1, 400, 1), (2, 10000, 1)",
                "INSERT INTO EventNameTable VALUES (1, '競走', 1, 1), (2, '跳躍', 2, 1)",
                "INSERT INTO EventTable VALUES (1, '400m', 1, 1, 1), (2, '10000m', 1, 2, 1), (3, '走幅跳', 2, 1, 1)",
                "INSERT INTO PlaceTable VALUES (1, '市営競技場', 1)",
                "INSERT INTO RaceTable VALUES (1, '春季記録会', '2008-05-03 00:00:00', 1, '010203', 1), (2, '秋季記録会', '2008-10-03 00:00:00', 1, '01', 0)",
                "INSERT INTO GroupTable VALUES (1, '陸上部', 1)",
                "INSERT INTO MemberTable VALUES (1, '山田太郎', 'ﾔﾏﾀﾞﾀﾛｳ', 1, '1990-04-01 00:00:00', 1, '0102', 1), (2, '田中一郎', 'ﾀﾅｶｲﾁﾛｳ', 1, '1991-04-01 00:00:00', 1, '01', 0)",
                "INSERT INTO DataTable VALUES (1, 1, 1, 1, '52.34', 1), (2, 1, 1, 2, '31:02.50', 1), (3, 1, 1, 3, '6.02', 1), (4, 2, 1, 1, '51.90', 1), (5, 1, 2, 1, '55.10', 1)",
                "INSERT INTO DetailTable VALUES (1, 2, '15:30.20', 2, 1), (2, 3, '3.01', 2, 1), (3, 4, '25.50', 2, 1)",
                "INSERT INTO RemarksTable VALUES (1, 1, 5000, 1)"})
            cmd.ExecuteNonQuery()
        End Using
        Return strFile
    End Function

    <Fact>
    Public Sub RestoreFromVer100BringsAthletesMeetsRecordsAndLaps()
        Dim strFile As String = NewVer100File()
        Using frm As frmMain = TestEnv.OpenMainForm()
            NewDatabase()
            Using answers As New ModalAnswers With {.FileName = strFile}
                frm.tsmiRestore.PerformClick()
                Assert.Equal({"リストア: バックアップデータを復元します。現在のデータはバックアップに保存されます。", "リストア: バックアップデータの復元に成功しました。"}, answers.Messages)
            End Using
        End Using

        Assert.Equal({"山田太郎|ﾔﾏﾀﾞﾀﾛｳ|1990/04/01 0:00:00|男子|陸上部"}, Rows("SELECT 氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別, グループ FROM 選手情報"))
        Assert.Equal({"春季記録会|2008/05/03 0:00:00|市営競技場"}, Rows("SELECT 大会, 日付, 会場 FROM 大会情報"))
        ' The track events of the meet and of the athlete; 10000m comes as a new event of a new distance.
        Assert.Equal({"400m", "10000m"}, Rows("SELECT 競技 FROM 開催競技DB LEFT JOIN 競技DB ON 開催競技DB.競技ID = 競技DB.競技ID ORDER BY 開催競技ID"))
        Assert.Equal({"400m", "10000m"}, Rows("SELECT 競技 FROM 表示競技DB LEFT JOIN 競技DB ON 表示競技DB.競技ID = 競技DB.競技ID WHERE 選手ID <> 0 ORDER BY 表示競技ID"))
        Assert.Equal({"山田太郎|春季記録会|400m|52.34", "山田太郎|春季記録会|10000m|3102.5"}, Rows("SELECT 氏名, 大会, 競技, 記録 FROM 記録情報 ORDER BY 記録"))
        Assert.Equal({"10000m|記録会|5000|1530.2"}, Rows("SELECT 競技DB.競技, レース, 距離, ラップタイム FROM ((ラップタイムDB LEFT JOIN レースマスタ ON ラップタイムDB.レースID = レースマスタ.レースID) LEFT JOIN 記録DB ON ラップタイムDB.記録ID = 記録DB.記録ID) LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID"))
    End Sub

    <Fact>
    Public Sub RestoreFromADatThatIsNoBackupReportsNoSuccess()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".dat")
        File.WriteAllText(strFile, "not a backup")
        ResetHome()
        Using frm As frmMain = TestEnv.OpenMainForm(), answers As New ModalAnswers With {.FileName = strFile}
            frm.tsmiRestore.PerformClick()
            Assert.Equal({"リストア", "リストア", "エラー"}, answers.Windows)
        End Using
        ' The data is left as it was, and the next start finds it.
        Assert.Equal(22, Count("SELECT COUNT(*) FROM 競技DB"))
    End Sub

    <Fact>
    Public Sub RestoreFromVer100ThatFailsIsNotReportedAsDone()
        ' The athlete's group is hidden (deleted) in the old file: he cannot be registered, and the restore fails.
        Dim strFile As String = NewVer100File()
        Using cn As New SqliteConnection("Data Source=" & strFile), cmd As SqliteCommand = cn.CreateCommand
            cn.Open()
            cmd.CommandText = "UPDATE GroupTable SET [View] = 0"
            cmd.ExecuteNonQuery()
        End Using
        Using frm As frmMain = TestEnv.OpenMainForm()
            NewDatabase()
            Using answers As New ModalAnswers With {.FileName = strFile}
                frm.tsmiRestore.PerformClick()
                Assert.StartsWith("エラー: ", answers.Messages.Last)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ClosingMakesBackupThatZipOpenRestores()
        Dim frm As frmMain = TestEnv.OpenMainForm()
        Dim strStart As String = Now.ToString("yyyyMMddHHmmss") & ".dat"
        Using answers As New ModalAnswers
            frm.Close()
            Assert.Empty(answers.Messages)
        End Using

        ' The backup is named by the time of closing (another run may have made others meanwhile: the newest is it).
        Dim strBackup As String = Directory.GetFiles(Path.Combine(TestEnv.UserFolder(), "Backup"), "*.dat").Where(Function(s) String.CompareOrdinal(Path.GetFileName(s), strStart) >= 0).Max
        Assert.NotNull(strBackup)
        Dim strRestored As String = Path.GetTempFileName()
        ZipOpen(strBackup, strRestored)
        Assert.Equal(File.ReadAllBytes(Path.Combine(TestEnv.UserFolder(), "Data.mdb")), File.ReadAllBytes(strRestored))
    End Sub

End Class
