''' <summary>The transport, cargo and stock objects against the database.</summary>
<Collection("Database")>
Public Class TransportTests
    Private ReadOnly objService As SysServer

    Public Sub New(objDatabase As DatabaseFixture)
        objService = objDatabase.Service
    End Sub

    ''' <summary>
    ''' Each class comes with the name of its integer key, which the database assigns. No vNewKey is
    ''' passed, so Run checks that the key is above 0 after the first save, then loads, updates
    ''' under fi-FI, copies and deletes.
    ''' </summary>
    <Theory>
    <InlineData(GetType(TrkAccident), "TrkAccidentID")>
    <InlineData(GetType(TrkCarBill), "TrkCarBillID")>
    <InlineData(GetType(TrkCarLiner), "TrkCarLinerID")>
    <InlineData(GetType(TrkCarVerify), "TrkCarVerifyID")>
    <InlineData(GetType(TrkDriver), "TrkDriverID")>
    <InlineData(GetType(TrkScore), "TrkScoreID")>
    <InlineData(GetType(TrkTrace), "TrkTraceID")>
    <InlineData(GetType(TrkTransBill), "TrkTransBillID")>
    <InlineData(GetType(TrkTransItem), "TrkTransItemID")>
    <InlineData(GetType(TrkTransBarCode), "TrkTransBarCodeID")>
    <InlineData(GetType(TrkCargoItem), "TrkCargoItemID")>
    <InlineData(GetType(TrkCargoBarCode), "TrkCargoBarCodeID")>
    <InlineData(GetType(TrkPallet), "TrkPalletID")>
    <InlineData(GetType(TrkPalletDtl), "TrkPalletDtlID")>
    <InlineData(GetType(TrkStockItem), "TrkStockItemID")>
    <InlineData(GetType(TrkStockDetail), "TrkStockDetailID")>
    <InlineData(GetType(TrkStockBarCode), "TrkStockBarCodeID")>
    <InlineData(GetType(TsLinerSite), "LinerSiteID")>
    <InlineData(GetType(TsMatContainer), "MatContainerID")>
    <InlineData(GetType(TsObjAddressContact), "TsObjAddressContactID")>
    Public Sub RoundTripOfEachClass(objClass As Type, strKey As String)
        RoundTrip.Run(objService, Activator.CreateInstance(objClass), strKey)
    End Sub

    <Fact>
    Public Sub SaveInAnotherStateAndDeleteWithoutKeyAreRefused()
        ' A TrkStock as constructed has a status that SaveToDB refuses, so it answers False with
        ' the state-error message.
        Dim objStock As New TrkStock
        Assert.True(objStock.SetService(objService))
        Assert.False(objStock.SaveToDB())
        Assert.Equal("当前对象状态错误!", objStock.ErrorMessage)
        ' A bill marked deleted is refused by SaveToDB in the same way. Delete without a key fails
        ' too, and its message ends with the number-required text, which may follow earlier text.
        Dim objBill As New TrkTransBill With {.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusDeleted}
        Assert.True(objBill.SetService(objService))
        Assert.False(objBill.SaveToDB())
        Assert.Equal("当前对象状态错误!", objBill.ErrorMessage)
        Assert.False(objBill.Delete())
        Assert.EndsWith("请输入编号!", objBill.ErrorMessage)
    End Sub

    <Fact>
    Public Sub TrkStockIsSavedOnceItsStatusIsSetToNew()
        Dim objStock As New TrkStock
        ' Once its status is set to new, TrkStock saves and goes through the same round trip as
        ' the classes above.
        objStock.ObjStatus = SysConst.cSysObjNew
        RoundTrip.Run(objService, objStock, "TrkStockID")
    End Sub
End Class
