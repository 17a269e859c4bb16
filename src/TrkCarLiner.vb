' Holds one TrkCarLiner row in private fields, exposes each column as a property, and uses
' lObjStatus to decide what SaveToDB must do. SetService stores a connected service in
' G_objService, which every database method uses, so it must succeed before any load, save or
' delete. LoadFromDB reads a row through LoadDataFromDB and marks the object Loaded. After that,
' any property setter that really changes a value moves it to Changed through ChangeObjStatus.
' SaveToDB then inserts a New object or updates a Changed one. Failures return False and add text
' to ErrorMessage rather than raising.
Imports AWSysBase.SysConst
Public Class TrkCarLiner
    Inherits AWSysBase.SysBaseCargo
    ''' <summary>
    ''' This single state chooses the SaveToDB branch: New inserts, Changed updates, Loaded writes
    ''' nothing, and any other value is reported as an error.
    ''' </summary>
    Private lObjStatus As AWSysBase.SysConst.SysObjStatusConstants  '对象状态
    ''' <summary>
    ''' Load, save and delete append to this text instead of replacing it, so messages from earlier
    ''' calls pile up until a caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String       '错误信息

    '/////////////////////////////////////////////////
    '//   TrkCarLiner表（车运单分像）的属性定义
    '/////////////////////////////////////////////////
    Private lTrkCarLinerID As Integer '货物ID主关键字
    Private lTrkCarBillID As Integer  '货物对应的运单ID
    Private strLinerSiteNo As String  '站点编号
    Private lLinerSiteIdx As Integer  '站点序号
    Private lLinerkSiteType As Integer '站点类型(一般派车起点，装卸点，终点）
    ''' <summary>
    ''' All four liner dates and MakingDate start as 1900-01-01 after ClearData, and that value is
    ''' written to the database like any other date.
    ''' </summary>
    Private dtLinerPreArrDate As Date  '预计到达时间
    Private dtLinerActArrDate As Date   '实际到达时间
    Private dtLinerPreIssueDate As Date  '预计发出时间
    Private dtLinerActIssueDate As Date  '实际发出时间
    Private cLinerInQty As Decimal      '入库件数
    Private cLinerInWT As Decimal       '入库重量
    Private cLinerInVol As Decimal      '入库体积
    Private cLinerOutQty As Decimal    '出库件数
    Private cLinerOutWT As Decimal    '出库重量
    Private cLinerOutVol As Decimal    '出库体积
    Private strLinerNote As String     '线路备注
    Private dtMakingDate As DateTime    '开票日期
    Private strMakingPersonNo As String '开票人编号
    '/////////////////////////////////////////////////
    '//   声明TrkCarLiner表（车运单分像）的属性存取函数
    '/////////////////////////////////////////////////
    Public Sub New()
        ' A new object starts cleared, as New with ID -1, so its first SaveToDB inserts.
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service is not connected, G_objService is left as it was and False is returned; a
    ''' Nothing argument raises on the DB_IsConnect call.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '原则：
    '当属性值变化时改变对象状态，触发查询、更新操作

    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants  '对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As AWSysBase.SysConst.SysObjStatusConstants)
            ' The status is taken as given. Setting Loaded by hand makes SaveToDB skip the
            ' write.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    Public Property ErrorMessage() As String       '错误信息
        Get
            ' The getter returns the accumulated text from every failed call since the last reset.
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal value As String)
            ' Assign an empty string here before a call to see only that call's messages.
            strErrorMsg = value
        End Set
    End Property
    '/////////////////////////////////////////////////
    '//   TrkCarLiner表（车运单分像）的属性存取函数
    '/////////////////////////////////////////////////
    Public Property TrkCarLinerID() As Integer '货物ID主关键字
        Get
            TrkCarLinerID = lTrkCarLinerID
        End Get
        Set(ByVal value As Integer)
            ' Setting the key does not change the status. A New object given an ID still inserts
            ' on SaveToDB, and the insert overwrites the ID; use LoadFromDB(key) to bind the
            ' object to an existing row.
            lTrkCarLinerID = value
        End Set
    End Property
    Public Property TrkCarBillID() As Integer  '货物对应的运单ID
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal value As Integer)
            ' Every data setter marks the record dirty only when the value actually differs, so
            ' assigning the same value keeps Loaded.
            If lTrkCarBillID <> value Then
                lTrkCarBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerSiteNo() As String  '站点编号
        Get
            LinerSiteNo = strLinerSiteNo
        End Get
        Set(ByVal value As String)
            ' VB string inequality treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field leaves the status unchanged.
            If strLinerSiteNo <> value Then
                strLinerSiteNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerSiteIdx() As Integer  '站点序号
        Get
            LinerSiteIdx = lLinerSiteIdx
        End Get
        Set(ByVal value As Integer)
            If lLinerSiteIdx <> value Then
                lLinerSiteIdx = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerkSiteType() As Integer '站点类型(一般派车起点，装卸点，终点）
        Get
            LinerkSiteType = lLinerkSiteType
        End Get
        Set(ByVal value As Integer)
            If lLinerkSiteType <> value Then
                lLinerkSiteType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerPreArrDate() As Date  '预计到达时间
        Get
            LinerPreArrDate = dtLinerPreArrDate
        End Get
        Set(ByVal value As Date)
            ' The comparison includes the time of day, so the same date with a different time
            ' counts as a change and marks a Loaded object Changed.
            If dtLinerPreArrDate <> value Then
                dtLinerPreArrDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerActArrDate() As Date   '实际到达时间
        Get
            LinerActArrDate = dtLinerActArrDate
        End Get
        Set(ByVal value As Date)
            If dtLinerActArrDate <> value Then
                dtLinerActArrDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerPreIssueDate() As Date  '预计发出时间
        Get
            LinerPreIssueDate = dtLinerPreIssueDate
        End Get
        Set(ByVal value As Date)
            If dtLinerPreIssueDate <> value Then
                dtLinerPreIssueDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerActIssueDate() As Date  '实际发出时间
        Get
            LinerActIssueDate = dtLinerActIssueDate
        End Get
        Set(ByVal value As Date)
            If dtLinerActIssueDate <> value Then
                dtLinerActIssueDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerInQty() As Decimal      '入库件数
        Get
            LinerInQty = cLinerInQty
        End Get
        Set(ByVal value As Decimal)
            ' Decimal comparison is by value, so assigning 5.00 when 5 is stored is not a change.
            If cLinerInQty <> value Then
                cLinerInQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerInWT() As Decimal       '入库重量
        Get
            LinerInWT = cLinerInWT
        End Get
        Set(ByVal value As Decimal)
            If cLinerInWT <> value Then
                cLinerInWT = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerInVol() As Decimal      '入库体积
        Get
            LinerInVol = cLinerInVol
        End Get
        Set(ByVal value As Decimal)
            If cLinerInVol <> value Then
                cLinerInVol = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerOutQty() As Decimal   '出库件数
        Get
            LinerOutQty = cLinerOutQty
        End Get
        Set(ByVal value As Decimal)
            If cLinerOutQty <> value Then
                cLinerOutQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerOutWT() As Decimal    '出库重量
        Get
            LinerOutWT = cLinerOutWT
        End Get
        Set(ByVal value As Decimal)
            If cLinerOutWT <> value Then
                cLinerOutWT = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerOutVol() As Decimal    '出库体积
        Get
            LinerOutVol = cLinerOutVol
        End Get
        Set(ByVal value As Decimal)
            If cLinerOutVol <> value Then
                cLinerOutVol = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerNote() As String   '线路备注
        Get
            LinerNote = strLinerNote
        End Get
        Set(ByVal value As String)
            If strLinerNote <> value Then
                strLinerNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As DateTime   '开票日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As DateTime)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String   '开票人编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '/////////////////////////////////////////////////
    '//   对象操作函数的定义
    '/////////////////////////////////////////////////
    '对象操作
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bLoad As Boolean
        ' With the default -1 the object reloads its own row; for example, an object holding ID 15
        ' rereads row 15, while LoadFromDB(20) replaces it with row 20.
        If lKey < 0 Then lKey = lTrkCarLinerID
        ' This early exit runs before any database access and leaves the fields, status and error
        ' text untouched, unlike the failure path at L1.
        If lKey < 0 Then LoadFromDB = False : Exit Function
        bLoad = False
        '从数据库装入一个对象
        If G_objService.DB_IsConnect() Then
            ' A missing row and a read error both land here as False and are handled the same way
            ' by L1.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            ' The key is stored again after the read so the object is bound to exactly the
            ' requested ID.
            lTrkCarLinerID = lKey
            bLoad = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Loaded is set only after every field has been assigned, so later setters can move it to
        ' Changed.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded '对象状态_在数据库中
        LoadFromDB = bLoad
        Exit Function
L1:
        ' Any failure wipes every field and resets the object to New with ID -1.
        Call ClearData()
        ' The connection message, if any, comes first, followed by the current error text.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Copies a row into this object as an unsaved duplicate: the fields keep the row's values, but
    ''' the ID becomes -1 and the status New, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkCarLinerID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTrkCarLinerID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkCarLinerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
            CopyFromDB = True
        Else
            ' A failed load has already cleared the object through LoadFromDB, so False here also
            ' leaves blank New data behind.
            If LoadFromDB(lKey) Then
                lTrkCarLinerID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        ' If G_objService is Nothing, this check raises, and On Error sends control to L2.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
                    '生成插入语句
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored even when it is 0 or negative. The status then
                    ' stays New, so a repeated save inserts again.
                    lTrkCarLinerID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success, which matches the -1 convention used
                    ' for "no row".
                    If lTrkCarLinerID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded ' 对象状态_在数据库中
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged
                    '生成更新语句
                    strSQL = GetUpdateSQL()
                    ' The update rewrites every column of the row whose key is lTrkCarLinerID, not
                    ' only the properties that changed.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded ' 对象状态_在数据库中
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusLoaded
                    ' A Loaded object already matches its row, so no SQL runs and the call still
                    ' reports success.
                    SaveToDB = True
                ' This also catches Deleted. A failed save leaves the fields and the status as
                ' they were, unlike a failed load.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        ' Reached only on success, because every failing branch jumps to L2.
        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lTrkCarLinerID
        If lKey < 0 Then
            ' This message replaces any earlier text instead of appending to it, and no error text
            ' is added.
            Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        Else
            Delete = False
        End If
        If G_objService.DB_IsConnect Then
            ' lKey is an Integer, so the statement always receives a plain numeric literal.
            strSQL = "Delete From TrkCarLiner Where TrkCarLinerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below resets the status and every field as well, including when lKey
                ' named a different row than the one this object holds; after Delete(otherKey),
                ' this object is blank and New.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' On failure the fields and status are kept, so the caller can retry or inspect
                ' the data.
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills the fields from the first row matching the key. True means a row was found and read.
    ''' No row or any error gives False. Status is left to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rdsTmp As ADODB.Recordset
        ' If the query itself fails, rdsTmp stays Nothing, which is why the L0 path checks it
        ' before closing.
        rdsTmp = G_objService.DB_ExecSelectSQL("Select * From TrkCarLiner Where TrkCarLinerID = " & lKey, False)
        ' When no row is found, no error text is added here; LoadFromDB then appends the current
        ' error text at L1.
        If rdsTmp.EOF Then LoadDataFromDB = False : rdsTmp.Close() : Exit Function
        LoadDataFromDB = True
        ' The fields are assigned directly rather than through the properties, so loading does not
        ' trigger ChangeObjStatus. LoadFromDB sets Loaded afterwards.
        lTrkCarLinerID = G_objService.SB_MyVal(rdsTmp.Fields("TrkCarLinerID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rdsTmp.Fields("TrkCarBillID").Value)
        strLinerSiteNo = G_objService.SB_MyTrim(rdsTmp.Fields("LinerSiteNo").Value)
        lLinerSiteIdx = G_objService.SB_MyVal(rdsTmp.Fields("LinerSiteIdx").Value)
        lLinerkSiteType = G_objService.SB_MyVal(rdsTmp.Fields("LinerkSiteType").Value)
        dtLinerPreArrDate = G_objService.DB_MyDate(rdsTmp.Fields("LinerPreArrDate").Value)
        dtLinerActArrDate = G_objService.DB_MyDate(rdsTmp.Fields("LinerActArrDate").Value)
        dtLinerPreIssueDate = G_objService.DB_MyDate(rdsTmp.Fields("LinerPreIssueDate").Value)
        dtLinerActIssueDate = G_objService.DB_MyDate(rdsTmp.Fields("LinerActIssueDate").Value)
        cLinerInQty = G_objService.SB_MyVal(rdsTmp.Fields("LinerInQty").Value)
        cLinerInWT = G_objService.SB_MyVal(rdsTmp.Fields("LinerInWT").Value)
        cLinerInVol = G_objService.SB_MyVal(rdsTmp.Fields("LinerInVol").Value)
        cLinerOutQty = G_objService.SB_MyVal(rdsTmp.Fields("LinerOutQty").Value)
        cLinerOutWT = G_objService.SB_MyVal(rdsTmp.Fields("LinerOutWT").Value)
        cLinerOutVol = G_objService.SB_MyVal(rdsTmp.Fields("LinerOutVol").Value)
        strLinerNote = G_objService.SB_MyTrim(rdsTmp.Fields("LinerNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rdsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdsTmp.Fields("MakingPersonNo").Value)
        rdsTmp.Close()
        Exit Function
L0:
        ' Closing here stops a failed field read from leaving the recordset open.
        If Not rdsTmp Is Nothing Then rdsTmp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one UPDATE statement for all 17 data columns. Strings are wrapped in single quotes
    ''' around SB_FormatSQLString output, numbers go through SB_FormatSQLNumber, and dates use a
    ''' fixed 24-hour pattern; for example, 2:05 PM on 3 April 2024 is written as '2024-04-03
    ''' 14:05:00'.
    ''' </summary>
    Friend Function GetUpdateSQL() As String          '生成更新编码SQL
        Dim strSQL As String
        strSQL = "Update TrkCarLiner Set "
        strSQL = strSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSQL = strSQL & "LinerSiteNo='" & G_objService.SB_FormatSQLString(strLinerSiteNo) & "',"
        strSQL = strSQL & "LinerSiteIdx=" & G_objService.SB_FormatSQLNumber(lLinerSiteIdx) & ","
        strSQL = strSQL & "LinerkSiteType=" & G_objService.SB_FormatSQLNumber(lLinerkSiteType) & ","
        ' The pattern is spelled out so the text does not follow the machine's regional settings;
        ' a cleared date becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "LinerPreArrDate='" & Format(dtLinerPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerActArrDate='" & Format(dtLinerActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerPreIssueDate='" & Format(dtLinerPreIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerActIssueDate='" & Format(dtLinerActIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerInQty=" & G_objService.SB_FormatSQLNumber(cLinerInQty) & ","
        strSQL = strSQL & "LinerInWT=" & G_objService.SB_FormatSQLNumber(cLinerInWT) & ","
        strSQL = strSQL & "LinerInVol=" & G_objService.SB_FormatSQLNumber(cLinerInVol) & ","
        strSQL = strSQL & "LinerOutQty=" & G_objService.SB_FormatSQLNumber(cLinerOutQty) & ","
        strSQL = strSQL & "LinerOutWT=" & G_objService.SB_FormatSQLNumber(cLinerOutWT) & ","
        strSQL = strSQL & "LinerOutVol=" & G_objService.SB_FormatSQLNumber(cLinerOutVol) & ","
        strSQL = strSQL & "LinerNote='" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        ' The WHERE clause uses the in-memory ID. Saving with a wrong ID updates whichever row has
        ' that key.
        strSQL = strSQL & " Where TrkCarLinerID=" & lTrkCarLinerID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds the INSERT statement. TrkCarLinerID is left out because the database supplies it and
    ''' DB_GetInsertID returns it to SaveToDB.
    ''' </summary>
    Friend Function GetInsertSQL() As String          '生成插入语句
        Dim strSQL As String
        strSQL = "Insert Into TrkCarLiner ("
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "LinerSiteNo,"
        strSQL = strSQL & "LinerSiteIdx,"
        strSQL = strSQL & "LinerkSiteType,"
        strSQL = strSQL & "LinerPreArrDate,"
        strSQL = strSQL & "LinerActArrDate,"
        strSQL = strSQL & "LinerPreIssueDate,"
        strSQL = strSQL & "LinerActIssueDate,"
        strSQL = strSQL & "LinerInQty,"
        strSQL = strSQL & "LinerInWT,"
        strSQL = strSQL & "LinerInVol,"
        strSQL = strSQL & "LinerOutQty,"
        strSQL = strSQL & "LinerOutWT,"
        strSQL = strSQL & "LinerOutVol,"
        strSQL = strSQL & "LinerNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        ' The 17 values below must stay in the same order as the 17 column names above. Adding or
        ' moving a column means changing both lists, and GetUpdateSQL too.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerSiteNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lLinerSiteIdx) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lLinerkSiteType) & ","
        strSQL = strSQL & "'" & Format(dtLinerPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLinerActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLinerPreIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLinerActIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerOutQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerOutWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cLinerOutVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清空对象数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to New means a SaveToDB after clearing inserts a fresh row instead of updating
        ' the old one.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
        '/////////////////////////////////////////////////
        '//   声明TrkCarLiner表（车运单分像）的相关变量
        '/////////////////////////////////////////////////
        lTrkCarLinerID = -1 '货物ID主关键字
        ' The bill link also starts at -1, so an object saved without setting TrkCarBillID stores
        ' -1 in that column.
        lTrkCarBillID = -1 '货物对应的运单ID
        strLinerSiteNo = ""    '站点编号
        lLinerSiteIdx = 0 '站点序号，用语表现不同站点的货物
        lLinerkSiteType = 0 '站点类型(一般派车起点，装卸点，终点）
        ' The literal is in year-month-day form, so the same date is produced whatever the
        ' regional settings are.
        dtLinerPreArrDate = CDate("1900-01-01")   '预计到达时间
        dtLinerActArrDate = CDate("1900-01-01")   '实际到达时间
        dtLinerPreIssueDate = CDate("1900-01-01") '预计发出时间
        dtLinerActIssueDate = CDate("1900-01-01") '实际发出时间
        cLinerInQty = 0 '入库件数
        cLinerInWT = 0     '入库重量
        cLinerInVol = 0   '入库体积
        cLinerOutQty = 0   '出库件数
        cLinerOutWT = 0   '出库重量
        cLinerOutVol = 0    '出库体积
        ' The note is cleared to an empty string, matching the other text fields.
        strLinerNote = ""
        dtMakingDate = CDate("1900-01-01")   '开票日期
        strMakingPersonNo = "" '开票人编号
    End Sub
    ''' <summary>
    ''' New objects get exactly the values ClearData sets, so any default added to ClearData also
    ''' applies to construction.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设置一些默认值
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a record that matches its database row (Loaded) becomes Changed when a field
    ''' changes. A new object stays New, so SaveToDB still inserts it, and Deleted is left
    ''' unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变对象状态
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew '对象状态_新对象
            Case SysObjStatusConstants.SysObjStatusChanged '对象状态_更新
            Case SysObjStatusConstants.SysObjStatusLoaded '对象状态_在数据库中
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged '对象状态_更新
            Case SysObjStatusConstants.SysObjStatusDeleted '对象状态_删除
        End Select
    End Sub
End Class
