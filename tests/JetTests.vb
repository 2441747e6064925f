''' <summary>
''' The Jet stand-in (stubs/Jet) through the program's own calls, on a copy of the template Data.mdb: each Jet
''' construct the program sends gives what Jet gives.
''' </summary>
Public Class JetTests

    ''' <summary>
    ''' Set once per test instance, so each test gets its own database folder. The Ver100 test
    ''' writes Old.mdb into it.
    ''' </summary>
    Private ReadOnly strFolder As String = NewDatabase()

    ''' <summary>Adds an athlete, a meet and a record as the 選手別一覧 saves them, and returns the 記録ID.</summary>
    Private Shared Function SaveRecord(ByVal sngRecord As Single, ByVal strEvent As String) As Integer
        ' One connection is held for all three inserts, because GetIdentity reads the ID of the
        ' last insert made on the connection it is given. The dates are spliced as #…# literals
        ' from the current culture's ToString, and the user ID as text.
        Using Cn As IDisposable = OpenConnection()
            Execute(Cn, "INSERT INTO 選手マスタ (氏名, ﾌﾘｶﾞﾅ, 生年月日, 性別ID, グループID, 登録日時, 登録者ID) VALUES (?, ?, ?, 1, 1, #" & Now.ToString & "#, " & strUserID & ")", "山田太郎", "ﾔﾏﾀﾞﾀﾛｳ", #4/1/2000#)
            Dim intAthlete As Integer = GetIdentity(Cn)
            Execute(Cn, "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, #" & #5/3/2024#.ToString & "#, 1, #" & Now.ToString & "#, " & strUserID & ")", "春季記録会")
            Dim intMeet As Integer = GetIdentity(Cn)
            ' strEvent is concatenated as a number literal, so callers pass the 競技ID as digits
            ' such as "2".
            Execute(Cn, "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & intAthlete & ", " & intMeet & ", " & strEvent & ", ?, #" & DateAndTime.Now.ToString & "#, " & strUserID & ")", sngRecord)
            Return GetIdentity(Cn)
        End Using
    End Function

    ''' <summary>The PIVOT IN list of the views: every 競技ID of 競技情報, quoted.</summary>
    Private Shared Function EventList() As String
        ' Each ID is quoted, so the pivot columns are named by the ID text, such as "2". The ORDER
        ' BY fixes the column order that the crosstab test compares against.
        Return String.Join(", ", GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離").Rows.Cast(Of DataRow).Select(Function(dr) "'" & dr("競技ID").ToString & "'"))
    End Function

    ''' <summary>The crosstab of 選手別一覧 (frmMain.IndivisualEdit) for one athlete.</summary>
    Private Shared Function IndivisualView(ByVal strAthlete As String) As DataTable
        ' The crosstab gives one row per meet group, ordered by date. The six SELECT fields come
        ' first, then one column per event taken from the IN list.
        Dim StrSQL As String = "TRANSFORM FIRST(記録DB.記録) SELECT 記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付, 大会マスタ.会場ID, 会場マスタ.会場, 記録DB.選手ID"
        StrSQL &= " FROM (((記録DB LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID) LEFT JOIN 会場マスタ ON 大会マスタ.会場ID = 会場マスタ.会場ID)"
        StrSQL &= " LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)"
        StrSQL &= " WHERE 選手ID = " & strAthlete
        StrSQL &= " GROUP BY 記録DB.大会ID, 大会マスタ.大会, 大会マスタ.日付, 大会マスタ.会場ID, 会場マスタ.会場, 記録DB.選手ID"
        StrSQL &= " ORDER BY 大会マスタ.日付"
        StrSQL &= " PIVOT 競技DB.競技ID IN (" & EventList() & ")"
        Return GetTableFromSQL(StrSQL)
    End Function

    <Fact>
    Public Sub RecordSavedInIndivisualViewIsFoundByItsValue()
        Dim intRecord As Integer = SaveRecord(123.45F, "2")
        Dim strAthlete As String = GetValuefromSQL("SELECT 選手ID FROM 記録DB WHERE 記録ID = " & intRecord).ToString

        Dim dt As DataTable = IndivisualView(strAthlete)
        Dim dr As DataRow = dt.Rows(0)
        ' The pivot columns carry 記録's Single type.
        Assert.Equal(GetType(Single), dt.Columns("2").DataType)
        Assert.Equal(123.45F, dr("2"))
        Assert.Equal(GetType(Integer), dt.Columns("大会ID").DataType)
        Assert.Equal(#5/3/2024#, dr("日付"))
        ' frmMain.IndivisualEdit finds the record of a cell by its value.
        Assert.Equal(intRecord, GetValuefromSQL("SELECT 記録ID FROM 記録DB WHERE 大会ID = " & dr("大会ID").ToString & " AND 選手ID = " & dr("選手ID").ToString & " AND 競技ID = 2 AND 記録 = " & dr("2").ToString))
        ' A Single parameter finds it too (GetIDfromName as the lap and record editing call it).
        Assert.Equal(intRecord.ToString, GetIDfromName("記録DB", {"選手ID", "記録"}, {strAthlete, "123.45"}, {GetType(Integer), GetType(Single)}))
    End Sub

    <Fact>
    Public Sub CrosstabHasEveryListedColumnAndOneRowPerGroup()
        Dim intRecord As Integer = SaveRecord(59.9F, "1")
        Dim strAthlete As String = GetValuefromSQL("SELECT 選手ID FROM 記録DB WHERE 記録ID = " & intRecord).ToString
        Dim strMeet As String = GetValuefromSQL("SELECT 大会ID FROM 記録DB WHERE 記録ID = " & intRecord).ToString
        Using Cn As IDisposable = OpenConnection()
            For Each value As Object In {DBNull.Value, 412.3F, 402.1F}
                Execute(Cn, "INSERT INTO 記録DB (選手ID, 大会ID, 競技ID, 記録, 登録日時, 登録者ID) VALUES (" & strAthlete & ", " & strMeet & ", 2, ?, #" & Now.ToString & "#, 0)", value)
            Next
        End Using

        ' FIRST passes over NULL and keeps the first value; the columns of events without a record are there too.
        Dim dt As DataTable = IndivisualView(strAthlete)
        ' All four records share one meet, so the GROUP BY gives a single row.
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(59.9F, dt.Rows(0)("1"))
        Assert.Equal(412.3F, dt.Rows(0)("2"))
        Dim lstEvents As List(Of String) = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離").Rows.Cast(Of DataRow).Select(Function(r) r("競技ID").ToString).ToList
        ' After the six grouping columns come all EventList IDs in order, including events with no
        ' record.
        Assert.Equal(lstEvents, dt.Columns.Cast(Of DataColumn).Skip(6).Select(Function(c) c.ColumnName))
        Assert.All(dt.Columns.Cast(Of DataColumn).Skip(6), Sub(c) Assert.Equal(GetType(Single), c.DataType))

        ' The best-time view (frmMain.ContextMenuAndBesttime): MIN over all meets, one row per athlete.
        Dim strSQL As String = "TRANSFORM MIN(記録DB.記録) SELECT 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.生年月日, 選手マスタ.性別ID, 性別マスタ.性別, 選手マスタ.グループID"
        strSQL &= " FROM ((((記録DB LEFT JOIN 選手マスタ ON 記録DB.選手ID = 選手マスタ.選手ID) LEFT JOIN 性別マスタ ON 選手マスタ.性別ID = 性別マスタ.性別ID) LEFT JOIN 大会マスタ ON 記録DB.大会ID = 大会マスタ.大会ID) LEFT JOIN 競技DB ON 記録DB.競技ID = 競技DB.競技ID)"
        strSQL &= " GROUP BY 記録DB.選手ID, 選手マスタ.氏名, 選手マスタ.ﾌﾘｶﾞﾅ, 選手マスタ.性別ID, 性別マスタ.性別, 選手マスタ.生年月日, 選手マスタ.グループID"
        strSQL &= " ORDER BY 記録DB.選手ID"
        strSQL &= " PIVOT 競技DB.競技ID IN (" & EventList() & ")"
        dt = GetTableFromSQL(strSQL)
        Assert.Equal(402.1F, dt.Select("選手ID = " & strAthlete)(0)("2"))

        ' The lap pane (frmMain.LapsAndViews): MIN of ラップタイム by an unquoted list of distances.
        Using Cn As IDisposable = OpenConnection()
            ' Two laps for the 59.9 record, race 1. 風速 is bound as DBNull and the user ID as a
            ' parameter.
            Execute(Cn, "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) VALUES (?, ?, 400, ?, ?, ?, ?)", intRecord, 1, 66.2F, DBNull.Value, Now, strUserID)
            Execute(Cn, "INSERT INTO ラップタイムDB (記録ID, レースID, 距離, ラップタイム, 風速, 登録日時, 登録者ID) VALUES (?, ?, 800, ?, ?, ?, ?)", intRecord, 1, 67.2F, DBNull.Value, Now, strUserID)
        End Using
        Dim sb As String = "TRANSFORM MIN(ラップタイムDB.ラップタイム) SELECT ラップタイムDB.記録ID, ラップタイムDB.レースID, レースマスタ.レース, ラップタイムDB.風速, 記録DB.記録"
        sb += " FROM ((ラップタイムDB LEFT JOIN レースマスタ ON ラップタイムDB.レースID = レースマスタ.レースID) LEFT JOIN 記録DB ON ラップタイムDB.記録ID = 記録DB.記録ID)"
        sb += " WHERE ラップタイムDB.記録ID = " & intRecord
        sb += " GROUP BY ラップタイムDB.記録ID, ラップタイムDB.レースID, レースマスタ.レース, ラップタイムDB.風速, 記録DB.記録"
        sb += " ORDER BY ラップタイムDB.記録ID, ラップタイムDB.レースID"
        ' The distances are unquoted numbers, yet the columns are still read by the names "400" to
        ' "1500".
        sb += " PIVOT ラップタイムDB.距離 IN (400, 800, 1200, 1500)"
        dt = GetTableFromSQL(sb)
        Assert.Equal(1, dt.Rows.Count)
        ' 1200 and 1500 have no lap rows, so their cells are DBNull.
        Assert.Equal(New Object() {66.2F, 67.2F, DBNull.Value, DBNull.Value}, {"400", "800", "1200", "1500"}.Select(Function(s) dt.Rows(0)(s)))
        Assert.Equal(59.9F, dt.Rows(0)("記録"))
    End Sub

    <Fact>
    Public Sub TablesAndValuesCarryJetTypes()
        Dim dt As DataTable = GetTableFromSQL("SELECT * FROM 競技情報 ORDER BY 種目ID, 距離")
        Assert.Equal({GetType(Integer), GetType(String), GetType(Single), GetType(Date)}, {"競技ID", "競技", "距離", "登録日時"}.Select(Function(s) dt.Columns(s).DataType))
        Assert.Equal(GetType(Integer), GetValuefromSQL("SELECT 競技ID FROM 競技DB WHERE 競技ID = 1").GetType)
        ' No row gives Nothing, a NULL value DBNull.
        Assert.Null(GetValuefromSQL("SELECT 競技ID FROM 競技DB WHERE 競技ID = -1"))
        Assert.Equal(DBNull.Value, GetValuefromSQL("SELECT NULL FROM 競技DB WHERE 競技ID = 1"))
    End Sub

    <Fact>
    Public Sub DatesWrittenFromCultureTextReadBackTheSame()
        ' #1/2/2024# is January 2 in a VB literal. The time part checks that hours, minutes and
        ' seconds survive as well.
        Dim dtmDay As Date = #1/2/2024 3:04:05 AM#
        Using Cn As IDisposable = OpenConnection()
            ' 日付 goes in as culture text inside a literal, and 登録日時 as a Date parameter. Both must
            ' read back equal.
            Execute(Cn, "INSERT INTO 大会マスタ (大会, 日付, 会場ID, 登録日時, 登録者ID) VALUES (?, #" & dtmDay.ToString & "#, 1, ?, 0)", "新春大会", dtmDay)
        End Using
        Dim dr As DataRow = GetTableFromSQL("SELECT * FROM 大会情報 WHERE 大会 = '新春大会'").Rows(0)
        Assert.Equal(dtmDay, dr("日付"))
        Assert.Equal(dtmDay, dr("登録日時"))
        ' The duplicate check of データベース管理 (frmMain.GridEdit) and a lookup by a Date parameter find it again.
        Assert.Equal(1, GetTableFromSQL("SELECT 大会ID FROM 大会情報 WHERE 大会 = '新春大会' AND 日付 = #" & dr("日付").ToString & "# AND 会場 = '" & dr("会場").ToString & "'").Rows.Count)
        Assert.Equal(dr("大会ID").ToString, GetIDfromName("大会マスタ", {"大会", "日付"}, {"新春大会", dtmDay.ToString}, {GetType(String), GetType(Date)}))
        ' A date-only lower bound and the next day as an exclusive upper bound still include the
        ' 3:04:05 row.
        Assert.Equal(1, GetTableFromSQL("SELECT * FROM 大会マスタ WHERE 日付 >= #" & dtmDay.ToString("yyyy/MM/dd") & "# AND 日付 < #2024/01/03#").Rows.Count)
    End Sub

    <Fact>
    Public Sub UserTextIsLeftAsItIsAndComparedWithoutCase()
        ' The name mixes #, ?, square brackets and a colon, which Jet SQL text uses as date
        ' delimiters, parameter markers and bracketed names. GetDataString is expected to keep
        ' them as plain text.
        Dim strName As String = "Team #1? [A] 15:00"
        Using Cn As IDisposable = OpenConnection()
            Execute(Cn, "INSERT INTO グループマスタ (グループ, 登録日時, 登録者ID) VALUES (" & GetDataString(strName, GetType(String)) & ", #" & Now.ToString & "#, 0)")
        End Using
        ' The lower-cased literal matches, and the stored spelling comes back.
        Assert.Equal(strName, GetValuefromSQL("SELECT グループ FROM グループマスタ WHERE グループ = '" & strName.ToLower & "'"))
        Assert.NotEqual("", GetIDfromName("グループマスタ", {"グループ"}, {strName.ToUpper}, {GetType(String)}))
    End Sub

    <Fact>
    Public Sub IdentityBelongsToTheConnectionAndNothingStaysLocked()
        Using Cn As IDisposable = OpenConnection()
            Execute(Cn, "INSERT INTO 会場マスタ (会場, 登録日時, 登録者ID) VALUES (?, #" & Now.ToString & "#, 0)", "第一会場")
            ' While the first connection is open, another thread reads and writes on connections of its own.
            Dim t As New Threading.Thread(
                Sub()
                    Using Cn2 As IDisposable = OpenConnection()
                        Execute(Cn2, "INSERT INTO 会場マスタ (会場, 登録日時, 登録者ID) VALUES (?, #" & Now.ToString & "#, 0)", "第二会場")
                    End Using
                    GetTableFromSQL("SELECT * FROM 会場マスタ")
                End Sub)
            t.Start()
            t.Join()
            ' GetIdentity on Cn still gives 第一会場's ID, not the later insert made by the other
            ' thread.
            Assert.Equal(GetIDfromName("会場マスタ", {"会場"}, {"第一会場"}, {GetType(String)}), GetIdentity(Cn).ToString)
            ' Updating the row the other thread added shows that neither its connection nor its
            ' read left that row locked.
            Execute(Cn, "UPDATE 会場マスタ SET 会場 = ? WHERE 会場 = ?", "第三会場", "第二会場")
        End Using
        Assert.NotEqual("", GetIDfromName("会場マスタ", {"会場"}, {"第三会場"}, {GetType(String)}))
    End Sub

    <Fact>
    Public Sub Ver100FileIsReadWithItsGroupColumn()
        ' A small file of Ver.1.00's form, read with dlgRestore's SQL.
        Dim strOld As String = Path.Combine(strFolder, "Old.mdb")
        File.WriteAllBytes(strOld, {})
        ' From here on, every call in this test, including GetTableFromSQL, uses Old.mdb.
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" & strOld
        Using Cn As IDisposable = OpenConnection()
            ' Group and View are bracketed in the DDL. The SELECT below names GroupTable.Group
            ' qualified and unbracketed, and the result column comes back as Group.
            Execute(Cn, "CREATE TABLE GroupTable (GroupID INT, [Group] TEXT, [View] INT)")
            Execute(Cn, "CREATE TABLE MemberTable (MemberID INT, Name TEXT, Phonetic TEXT, SexID INT, Birthday DATETIME, GroupID INT, Event TEXT, [View] INT)")
            Execute(Cn, "INSERT INTO GroupTable VALUES (1, '陸上部', 1)")
            Execute(Cn, "INSERT INTO MemberTable VALUES (1, '山田', 'ﾔﾏﾀﾞ', 1, #2000/04/01#, 1, '1', 1)")
            Execute(Cn, "INSERT INTO MemberTable VALUES (2, '鈴木', 'ｽｽﾞｷ', 1, #2000/04/02#, 1, '1', 0)")
        End Using
        Dim strSQL As String = "SELECT MemberTable.MemberID, MemberTable.Name, MemberTable.Phonetic, MemberTable.SexID, MemberTable.Birthday, MemberTable.GroupID, GroupTable.Group, MemberTable.Event"
        strSQL &= " FROM MemberTable LEFT JOIN GroupTable ON MemberTable.GroupID=GroupTable.GroupID"
        ' View = 1 keeps 山田 and drops 鈴木, which is why only one row is expected.
        strSQL &= " WHERE MemberTable.[View] = 1 ORDER BY MemberTable.MemberID"
        Dim dt As DataTable = GetTableFromSQL(strSQL)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("陸上部", dt.Rows(0)("Group"))
        Assert.Equal(#4/1/2000#, dt.Rows(0)("Birthday"))
    End Sub

End Class
