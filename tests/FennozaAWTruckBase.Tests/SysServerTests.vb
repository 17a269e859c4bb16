''' <summary>SysServer's own rules that need no database.</summary>
Public Class SysServerTests
    ''' <summary>
    ''' This service never connects, so none of these tests needs a database.
    ''' </summary>
    Private ReadOnly objService As New SysServer

    <Fact>
    Public Sub FormatSQLStringDoublesQuotesAndBackslashes()
        ' Each ' and \ is doubled; Nothing gives empty text.
        Assert.Equal("O''Neil \\ ''x''", objService.SB_FormatSQLString("O'Neil \ 'x'"))
        Assert.Equal("", objService.SB_FormatSQLString(Nothing))
    End Sub

    <Fact>
    Public Sub ConversionsGiveTheEmptyValuesOnNull()
        ' A Null column value becomes empty text, 0 or 1 January 1900.
        Assert.Equal("", objService.SB_MyTrim(DBNull.Value))
        Assert.Equal(0D, objService.SB_MyVal(DBNull.Value))
        Assert.Equal(#1/1/1900#, objService.DB_MyDate(DBNull.Value))
    End Sub

    <Fact>
    Public Sub ConversionsReadColumnValues()
        Assert.Equal("Depot 7", objService.SB_MyTrim("  Depot 7 "))
        Assert.Equal(12.3456D, objService.SB_MyVal(12.3456D))
        Assert.Equal(42D, objService.SB_MyVal(42))
        Assert.Equal(#3/5/2021 2:07:09 PM#, objService.DB_MyDate(#3/5/2021 2:07:09 PM#))
    End Sub

    <Fact>
    Public Sub SetServiceRefusesAServiceThatNeverConnected()
        Dim objDriver As New TrkDriver
        ' SetService refuses a service that never connected, and SaveToDB then fails with the
        ' no-connection message.
        Assert.False(objDriver.SetService(objService))
        Assert.False(objDriver.SaveToDB())
        Assert.Contains("没有数据库联结!", objDriver.ErrorMessage)
    End Sub
End Class
