''' <summary>SysServer against the test database.</summary>
<Collection("Database")>
Public Class SysServerDatabaseTests
    Private ReadOnly objDatabase As DatabaseFixture
    Private ReadOnly objService As SysServer

    Public Sub New(objDatabase As DatabaseFixture)
        Me.objDatabase = objDatabase
        ' Every test here uses the fixture's connected SysServer; only the port test builds a
        ' second one.
        objService = objDatabase.Service
    End Sub

    <Fact>
    Public Sub ConnectsToTheDatabaseAndNotToAPortWhereNothingListens()
        Assert.True(objService.DB_IsConnect)
        ' Same settings but port 1, where nothing listens: DB_Connect answers False instead of
        ' throwing, and the separate instance stays unconnected while the shared one is untouched.
        Dim objSettings As New MySqlConnector.MySqlConnectionStringBuilder(objDatabase.ConnectionString) With {.Port = 1}
        Dim objNowhere As New SysServer
        Assert.False(objNowhere.DB_Connect(objSettings.ConnectionString))
        Assert.False(objNowhere.DB_IsConnect)
    End Sub

    <Fact>
    Public Sub SelectGivesTheRowsAndEOFWhenThereAreNone()
        ' DB_GetInsertID runs the insert and gives the key the database assigned, which the select
        ' then uses. MakingDate isn't set, so it reads back as DBNull.Value.
        Dim lKey As Integer = objService.DB_GetInsertID("Insert Into TrkScore (ScoreNote, ScoreNum1) Values ('select', 4.5)", False)
        Dim objRows As ADODB.Recordset = objService.DB_ExecSelectSQL("Select * From TrkScore Where TrkScoreID = " & lKey, False)
        Assert.False(objRows.EOF)
        Assert.Equal("select", CStr(objRows.Fields("ScoreNote").Value))
        Assert.Equal(4.5D, CDec(objRows.Fields("ScoreNum1").Value))
        Assert.True(IsDBNull(objRows.Fields("MakingDate").Value))
        ' No row has key -5, so the recordset is EOF; a select on a missing table throws, whereas
        ' DB_ExecUpdateSQL answers False instead.
        Assert.True(objService.DB_ExecSelectSQL("Select * From TrkScore Where TrkScoreID = -5", False).EOF)
        Assert.ThrowsAny(Of Exception)(Function() objService.DB_ExecSelectSQL("Select * From NoSuchTable", False))
    End Sub

    <Fact>
    Public Sub UpdateAnswersFalseOnABadStatement()
        ' An update that matches no row still succeeds; only a failing statement gives False.
        Assert.True(objService.DB_ExecUpdateSQL("Update TrkScore Set ScoreNote = 'x' Where TrkScoreID = -5", False))
        Assert.False(objService.DB_ExecUpdateSQL("Update NoSuchTable Set x = 1", False))
    End Sub

    <Fact>
    Public Sub GetInsertIDGivesEachNewKeyAndZeroWhenTheInsertFails()
        ' Each insert gets a higher key than the one before; a failing insert gives 0 instead of
        ' throwing.
        Dim lFirst As Integer = objService.DB_GetInsertID("Insert Into TrkPalletDtl (PalletDtlCode) Values ('a')", False)
        Dim lNext As Integer = objService.DB_GetInsertID("Insert Into TrkPalletDtl (PalletDtlCode) Values ('b')", False)
        Assert.True(lFirst > 0)
        Assert.True(lNext > lFirst)
        Assert.Equal(0, objService.DB_GetInsertID("Insert Into TrkPalletDtl (NoSuchColumn) Values ('c')", False))
    End Sub

    <Fact>
    Public Sub TextWithQuotesAndBackslashesReadsBackUnchanged()
        ' Single quotes, doubled quotes and backslashes all have to pass through
        ' SB_FormatSQLString into the literal and read back exactly. Undoubled, MySQL would take
        ' the backslashes as escapes.
        Const strText As String = "O'Neil's \ depot \\ 'a'' \'"
        Dim lKey As Integer = objService.DB_GetInsertID(
            "Insert Into TrkScore (ScoreNote) Values ('" & objService.SB_FormatSQLString(strText) & "')", False)
        Dim objRows As ADODB.Recordset = objService.DB_ExecSelectSQL("Select ScoreNote From TrkScore Where TrkScoreID = " & lKey, False)
        Assert.Equal(strText, CStr(objRows.Fields("ScoreNote").Value))
    End Sub

    <Fact>
    Public Sub SystemParametersGiveTheirTextOrEmpty()
        objDatabase.Execute("Replace Into SysPara (ParaNo, ParaValue) Values (@p0, @p1)", 901, "para 901")
        ' Parameter 902 is deleted so that it is surely missing; both readers then give empty
        ' text, not an error.
        objDatabase.Execute("Delete From SysPara Where ParaNo = @p0", 902)
        Assert.Equal("para 901", objService.LG_GetParaStr(901))
        Assert.Equal("para 901", objService.DB_GetSystemValue(901))
        Assert.Equal("", objService.LG_GetParaStr(902))
        Assert.Equal("", objService.DB_GetSystemValue(902))
    End Sub

    <Fact>
    Public Sub NextIndexStartsAtFirstAndFollowsTheHighestNumber()
        objDatabase.Execute("Delete From MTPark")
        ' On an empty table the first value 001 comes back as given. With 001, 002 and Gate stored
        ' the next is 003: the highest number plus one, kept three digits wide, with Gate not
        ' getting in the way.
        Assert.Equal("001", objService.SB_GetNextIndex("MTPark", "ParkNo", "", "001"))
        objDatabase.Execute("Insert Into MTPark (ParkNo) Values (@p0), (@p1), (@p2)", "001", "002", "Gate")
        Assert.Equal("003", objService.SB_GetNextIndex("MTPark", "ParkNo", "", "001"))
    End Sub
End Class
