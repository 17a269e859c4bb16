''' <summary>The master data: accident types, drivers, car parks and sites against the database.</summary>
<Collection("Database")>
Public Class MasterDataTests
    Private ReadOnly objDatabase As DatabaseFixture
    Private ReadOnly objService As SysServer

    Public Sub New(objDatabase As DatabaseFixture)
        Me.objDatabase = objDatabase
        objService = objDatabase.Service
        ' xUnit makes a new instance for each test, so parameter 106 is written again before every
        ' test; Replace Into overwrites the row if it exists. A park or site saved without its own
        ' ClassNo is expected to take this text.
        objDatabase.Execute("Replace Into SysPara (ParaNo, ParaValue) Values (106, @p0)", "Class 106")
    End Sub

    <Fact>
    Public Sub RoundTripOfMTAccident()
        RoundTrip.Run(objService, New MTAccident, "AccidentNo")
    End Sub

    <Fact>
    Public Sub RoundTripOfMTDriver()
        ' The chosen key is D'1\ and Run saves copies under D'1\C and D'1\D, so rows starting with
        ' D'1 (the quote doubled inside the literal) are cleared first; otherwise rows left by an
        ' earlier run would make the inserts fail as duplicates.
        objDatabase.Execute("Delete From MTDriver Where DriverNo Like 'D''1%'")
        RoundTrip.Run(objService, New MTDriver, "DriverNo", "D'1\")
    End Sub

    <Fact>
    Public Sub RoundTripOfMTPark()
        ' Emptied first so that P'1\ and its C and D copies from an earlier run don't collide with
        ' the inserts in Run.
        objDatabase.Execute("Delete From MTPark")
        RoundTrip.Run(objService, New MTPark, "ParkNo", "P'1\")
    End Sub

    <Fact>
    Public Sub RoundTripOfMTSite()
        ' Emptied for the same reason as the park table: S'1\ and its copies must not already
        ' exist.
        objDatabase.Execute("Delete From MTSite")
        RoundTrip.Run(objService, New MTSite, "SiteNo", "S'1\")
    End Sub

    ''' <summary>
    ''' Gives a connected park under a number the test picks; an empty text leaves SaveToDB to
    ''' assign one.
    ''' </summary>
    Private Function NewPark(strParkNo As String) As MTPark
        Dim objPark As New MTPark
        Assert.True(objPark.SetService(objService))
        objPark.ParkNo = strParkNo
        Return objPark
    End Function

    <Fact>
    Public Sub ParkWithoutNumberTakesTheNextOneAndAnExistingNumberIsRefused()
        objDatabase.Execute("Delete From MTPark")
        ' With the table empty, numberless parks get 001 and then 002. The first keeps no ClassNo
        ' of its own and so gets parameter 106's text, while the second keeps the class it was
        ' given.
        Dim objFirst As MTPark = NewPark("")
        Assert.True(objFirst.SaveToDB(), objFirst.ErrorMessage)
        Assert.Equal("001", objFirst.ParkNo)
        Assert.Equal("Class 106", objFirst.ClassNo)
        Dim objSecond As MTPark = NewPark("")
        objSecond.ClassNo = "Own class"
        Assert.True(objSecond.SaveToDB(), objSecond.ErrorMessage)
        Assert.Equal("002", objSecond.ParkNo)
        Assert.Equal("Own class", objSecond.ClassNo)

        ' Saving a new park under a number already stored fails with the duplicate message instead
        ' of overwriting that row.
        Dim objTwin As MTPark = NewPark("001")
        Assert.False(objTwin.SaveToDB())
        Assert.Equal("保存失败: 当前编号的记录已经存在!", objTwin.ErrorMessage)
    End Sub

    Private Function NewSite(strSiteNo As String) As MTSite
        Dim objSite As New MTSite
        Assert.True(objSite.SetService(objService))
        objSite.SiteNo = strSiteNo
        Return objSite
    End Function

    <Fact>
    Public Sub SiteNeedsANewNumberAndTakesClassFromParameter106()
        objDatabase.Execute("Delete From MTSite")
        ' A site given a new number saves and takes its class from parameter 106, as a park does.
        Dim objSite As MTSite = NewSite("S1")
        Assert.True(objSite.SaveToDB(), objSite.ErrorMessage)
        Assert.Equal("Class 106", objSite.ClassNo)

        Dim objTwin As MTSite = NewSite("S1")
        Assert.False(objTwin.SaveToDB())
        Assert.Equal("保存失败: 当前编号的记录已经存在!", objTwin.ErrorMessage)
        ' Unlike a park, a site is given no number: an empty SiteNo is refused with its own
        ' message.
        Dim objEmpty As MTSite = NewSite("")
        Assert.False(objEmpty.SaveToDB())
        Assert.Equal("编号不能为空!!", objEmpty.ErrorMessage)
    End Sub

    <Fact>
    Public Sub BuiltInSitesAreNotDeleted()
        objDatabase.Execute("Delete From MTSite")
        ' Parameters 26000 and 26001 hold HOME and PORT; Delete refuses those two numbers and
        ' leaves their rows loadable, while OTHER, named by neither, deletes normally.
        objDatabase.Execute("Replace Into SysPara (ParaNo, ParaValue) Values (26000, @p0), (26001, @p1)", "HOME", "PORT")
        For Each strSiteNo In {"HOME", "PORT", "OTHER"}
            Assert.True(NewSite(strSiteNo).SaveToDB())
        Next
        For Each strSiteNo In {"HOME", "PORT"}
            Dim objSite As MTSite = NewSite("")
            Assert.False(objSite.Delete(strSiteNo))
            Assert.Equal("系统内置站点，不可删除!", objSite.ErrorMessage)
            Assert.True(NewSite("").LoadFromDB(strSiteNo))
        Next
        Assert.True(NewSite("").Delete("OTHER"))
        Assert.False(NewSite("").LoadFromDB("OTHER"))
    End Sub

    <Theory>
    <InlineData(GetType(MTAccident))>
    <InlineData(GetType(MTDriver))>
    <InlineData(GetType(MTPark))>
    <InlineData(GetType(MTSite))>
    Public Sub CopyOrDeleteWithoutKeyAndLoadOfAMissingKeyAnswerFalse(objClass As Type)
        ' A fresh object holds no key, so CopyFromDB and Delete without an argument both answer
        ' False, and Delete leaves the number-required message. Loading a key that isn't stored
        ' also answers False; MTAccident takes a number, the others text.
        Dim objRow As Object = Activator.CreateInstance(objClass)
        Assert.True(objRow.SetService(objService))
        Assert.False(objRow.CopyFromDB())
        Assert.False(objRow.Delete())
        Assert.Equal("请输入编号!", CStr(objRow.ErrorMessage))
        Assert.False(objRow.LoadFromDB(If(objClass Is GetType(MTAccident), CObj(999999), "NoSuchNo")))
    End Sub
End Class
