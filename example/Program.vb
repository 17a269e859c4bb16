''' <summary>
''' Adds a site and a transport bill with one item, then reads them back and prints them.
''' Usage: dotnet run --project example -- "connection string"
''' </summary>
Module Program
    ''' <summary>
    ''' Main returns the exit code: 0 when all three records are saved and read back, and 1 at the
    ''' first failure, after printing that object's ErrorMessage.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim objService As New SysServer
        ' OrElse skips DB_Connect when no argument is given, so args(0) is never read from an
        ' empty array.
        If args.Length = 0 OrElse Not objService.DB_Connect(args(0)) Then
            Console.WriteLine("Give the connection string of a database with db/schema.sql loaded.")
            Return 1
        End If

        Dim objSite As New MTSite
        objSite.SetService(objService)
        ' The twelve-digit timestamp gives runs in different seconds distinct site numbers, and
        ' the bill's flow number below is built from it.
        objSite.SiteNo = "SH" & Format(Now, "yyMMddHHmmss")
        objSite.SiteNameC = "上海仓库"
        objSite.SiteNameE = "Shanghai depot"
        objSite.SiteAddr = "88 Harbour Road"
        If Not objSite.SaveToDB() Then Console.WriteLine("Site: " & objSite.ErrorMessage) : Return 1

        Dim objBill As New TrkTransBill
        objBill.SetService(objService)
        objBill.TransBillFlowNo = "TB-" & objSite.SiteNo
        objBill.TransSiteNo = objSite.SiteNo
        objBill.TransDepartDate = Now.Date
        objBill.TransBillQty = 12
        objBill.TransBillWT = 340.5D
        If Not objBill.SaveToDB() Then Console.WriteLine("Bill: " & objBill.ErrorMessage) : Return 1

        Dim objItem As New TrkTransItem
        objItem.SetService(objService)
        ' The item links to the bill through the key the bill holds after its save, so the bill
        ' must be saved first.
        objItem.TrkTransBillID = objBill.TrkTransBillID
        objItem.TransItemQty = 12
        objItem.TransItemWT = 340.5D
        If Not objItem.SaveToDB() Then Console.WriteLine("Item: " & objItem.ErrorMessage) : Return 1

        ' Separate reader objects make the printed values come from the database, not from the
        ' objects just written.
        Dim objSiteRead As New MTSite
        objSiteRead.SetService(objService)
        Dim objBillRead As New TrkTransBill
        objBillRead.SetService(objService)
        Dim objItemRead As New TrkTransItem
        objItemRead.SetService(objService)
        ' Each read uses a key taken from a saved object, so a failure here points to the read,
        ' not to a missing key.
        If Not objSiteRead.LoadFromDB(objSite.SiteNo) Then Console.WriteLine("Site: " & objSiteRead.ErrorMessage) : Return 1
        If Not objBillRead.LoadFromDB(objBill.TrkTransBillID) Then Console.WriteLine("Bill: " & objBillRead.ErrorMessage) : Return 1
        If Not objItemRead.LoadFromDB(objItem.TrkTransItemID) Then Console.WriteLine("Item: " & objItemRead.ErrorMessage) : Return 1

        Console.WriteLine($"Site {objSiteRead.SiteNo}: {objSiteRead.SiteNameC} / {objSiteRead.SiteNameE}, {objSiteRead.SiteAddr}")
        Console.WriteLine($"Bill {objBillRead.TrkTransBillID} {objBillRead.TransBillFlowNo}: from {objBillRead.TransSiteNo} on {objBillRead.TransDepartDate:yyyy-MM-dd}, qty {objBillRead.TransBillQty}, weight {objBillRead.TransBillWT}")
        Console.WriteLine($"Item {objItemRead.TrkTransItemID} of bill {objItemRead.TrkTransBillID}: qty {objItemRead.TransItemQty}, weight {objItemRead.TransItemWT}")
        Return 0
    End Function
End Module
