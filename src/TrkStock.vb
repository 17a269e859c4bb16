' Keeps one row of the TrkStock table in memory as private fields and exposes each column as a
' property. It reads, inserts, updates or deletes that row through the server held in
' G_objService, which SetService must set before any database call. A status value drives
' persistence: ClearData leaves it Nothing, LoadFromDB and a successful SaveToDB make it Loaded,
' property setters turn Loaded into Changed, and callers or CopyFromDB set New to get an insert.
' SaveToDB picks GetInsertSQL or GetUpdateSQL by that status, while LoadDataFromDB fills the
' fields from a SELECT. Failures are trapped rather than raised: the public database methods
' return False, usually with a reason appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports System.Math
Imports AWSysBase

Public Class TrkStock

    Inherits SysBaseCargo

#Region "-------- 私有变量 -------- "

    ''' <summary>
    ''' Persistence state that SaveToDB switches on: Nothing after ClearData, Loaded after a load or
    ''' save, Changed once a setter edits a Loaded record, and New only when set through ObjStatus
    ''' or by CopyFromDB.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text is appended here by the database methods and never cleared by them, so after
    ''' two failed calls it holds both messages in order; clear it through ErrorMessage between
    ''' calls if only the latest reason is wanted.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row; -1, set by ClearData and CopyFromDB, means no stored row. With it,
    ''' argument-less LoadFromDB, CopyFromDB and Delete stop at their negative-key check. It is also
    ''' the WHERE key of every UPDATE.
    ''' </summary>
    Private lTrkStockID As Integer '编号

    ''' <summary>
    ''' Reset to -1 by ClearData, unlike the other numeric data fields, which reset to 0.
    ''' </summary>
    Private lOrderBillID As Integer '订单编号
    Private strStockFlowNo As String '流水号
    ''' <summary>
    ''' Kept as an integer index, while StockSiteNo below holds text; each is loaded and saved as
    ''' its own column.
    ''' </summary>
    Private lStockSiteIdx As Integer '自动进仓库库位
    Private strStockSiteNo As String '实际仓库库位
    Private lStockSiteType As Integer '仓库类型
    Private strStockCompanyNo As String '仓库企业编号
    Private cStockInPkgQty As Decimal '库存: 进仓件数
    Private cStockInQty As Decimal '库存: 进仓托数
    Private cStockInWT As Decimal '库存: 进仓重量
    Private cStockInVol As Decimal '库存: 进仓体积
    Private strStockInNote As String '库存: 进仓批注
    ''' <summary>
    ''' The three date fields reset to 1900-01-01 and are written to SQL as quoted yyyy-MM-dd
    ''' HH:mm:ss text, so an untouched date is stored as 1900-01-01 00:00:00.
    ''' </summary>
    Private dtStockInDate As Date '库存: 进仓时间

    Private cStockOutPkgQty As Decimal '库存: 出仓件数
    Private cStockOutQty As Decimal '库存: 出仓托数
    Private cStockOutWT As Decimal '库存: 出仓重量
    Private cStockOutVol As Decimal '库存: 出仓体积
    Private strStockOutNote As String '库存: 出仓批注
    Private dtStockOutDate As Date '库存: 出仓时间

    Private cStockPreInPkgQty As Decimal '预计入仓件数
    Private cStockPreInQty As Decimal '预计入仓托数
    Private cStockPreInWT As Decimal '预计入仓重量
    Private cStockPreInVol As Decimal '预计入仓体积
    Private cStockPreOutPkgQty As Decimal '预计出仓件数
    Private cStockPreOutQty As Decimal '预计出仓托数
    Private cStockPreOutWT As Decimal '预计出仓重量
    Private cStockPreOutVol As Decimal '预计出仓体积

    Private dtMakingDate As Date '制作日期
    Private strMakingPersonNo As String '制单员
    Private cStockBadInQty As Decimal '不合格入仓数量
    Private cStockBadInWT As Decimal '不合格入仓重量
    Private cStockBadInVol As Decimal '不合格入仓体积
    Private cStockSmallQty As Decimal '零担数量
    Private cStockSmallWT As Decimal '零担重量
    Private cStockSmallVol As Decimal '零担体积

#End Region

#Region "-------- 公用过程 -------- "

    ''' <summary>
    ''' A new object comes out of ClearData with status Nothing and key -1; SaveToDB rejects the
    ''' Nothing status through its Case Else branch.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    '设置服务器
    Public Function SetService(objSvc As AWSysBase.SysServer) As Boolean
        ' The server is stored only when it reports a live connection. Otherwise any server stored
        ' earlier stays in use and False is returned. Every database method in this class goes
        ' through G_objService, so this must have succeeded before LoadFromDB, SaveToDB, Delete or
        ' CopyFromDB are called.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Writing a status here is how a fresh object is moved to New so SaveToDB inserts it. The
    ''' setter does not call ChangeObjStatus and accepts any value; setting Loaded on an edited
    ''' object makes SaveToDB skip writing it.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Read and written directly; the setter is how a caller clears text that the database methods
    ''' have accumulated.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    '编号
    Public Property TrkStockID() As Integer
        Get
            TrkStockID = lTrkStockID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus. Changing the key on
            ' a Loaded object leaves it Loaded, so SaveToDB writes nothing. On a Changed object
            ' the new key becomes the WHERE target of the UPDATE.
            lTrkStockID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer '订单编号
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: the value is compared first, so assigning
            ' the current value does not flip a Loaded object to Changed, and only a real change
            ' calls ChangeObjStatus. VB's <> on strings treats Nothing and an empty string as
            ' equal.
            If lOrderBillID <> Value Then lOrderBillID = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockFlowNo() As String '流水号
        Get
            StockFlowNo = strStockFlowNo
        End Get
        Set(ByVal Value As String)
            If strStockFlowNo <> Value Then strStockFlowNo = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSiteIdx() As Integer '自动进仓库库位
        Get
            StockSiteIdx = lStockSiteIdx
        End Get
        Set(ByVal Value As Integer)
            If lStockSiteIdx <> Value Then lStockSiteIdx = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSiteNo() As String '实际仓库库位
        Get
            StockSiteNo = strStockSiteNo
        End Get
        Set(ByVal Value As String)
            If strStockSiteNo <> Value Then strStockSiteNo = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSiteType() As Integer '仓库类型
        Get
            StockSiteType = lStockSiteType
        End Get
        Set(ByVal Value As Integer)
            If lStockSiteType <> Value Then lStockSiteType = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockCompanyNo() As String '仓库企业编号
        Get
            StockCompanyNo = strStockCompanyNo
        End Get
        Set(ByVal Value As String)
            If strStockCompanyNo <> Value Then strStockCompanyNo = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInPkgQty() As Decimal '库存: 进仓件数
        Get
            StockInPkgQty = cStockInPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockInPkgQty <> Value Then cStockInPkgQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInQty() As Decimal '库存: 进仓托数
        Get
            StockInQty = cStockInQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockInQty <> Value Then cStockInQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInWT() As Decimal '库存: 进仓重量
        Get
            StockInWT = cStockInWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockInWT <> Value Then cStockInWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInVol() As Decimal '库存: 进仓体积
        Get
            StockInVol = cStockInVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockInVol <> Value Then cStockInVol = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInNote() As String '库存: 进仓批注
        Get
            StockInNote = strStockInNote
        End Get
        Set(ByVal Value As String)
            If strStockInNote <> Value Then strStockInNote = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockInDate() As Date '库存: 进仓时间
        Get
            StockInDate = dtStockInDate
        End Get
        Set(ByVal Value As Date)
            If dtStockInDate <> Value Then dtStockInDate = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutPkgQty() As Decimal '库存: 出仓件数
        Get
            StockOutPkgQty = cStockOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockOutPkgQty <> Value Then cStockOutPkgQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutQty() As Decimal '库存: 出仓托数
        Get
            StockOutQty = cStockOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockOutQty <> Value Then cStockOutQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutWT() As Decimal '库存: 出仓重量
        Get
            StockOutWT = cStockOutWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockOutWT <> Value Then cStockOutWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutVol() As Decimal '库存: 出仓体积
        Get
            StockOutVol = cStockOutVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockOutVol <> Value Then cStockOutVol = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutNote() As String '库存: 出仓批注
        Get
            StockOutNote = strStockOutNote
        End Get
        Set(ByVal Value As String)
            If strStockOutNote <> Value Then strStockOutNote = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutDate() As Date '库存: 出仓时间
        Get
            StockOutDate = dtStockOutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockOutDate <> Value Then dtStockOutDate = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreInPkgQty() As Decimal '预计入仓件数
        Get
            StockPreInPkgQty = cStockPreInPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreInPkgQty <> Value Then cStockPreInPkgQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreInQty() As Decimal '预计入仓托数
        Get
            StockPreInQty = cStockPreInQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreInQty <> Value Then cStockPreInQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreInWT() As Decimal '预计入仓重量
        Get
            StockPreInWT = cStockPreInWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreInWT <> Value Then cStockPreInWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreInVol() As Decimal '预计入仓体积
        Get
            StockPreInVol = cStockPreInVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreInVol <> Value Then cStockPreInVol = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreOutPkgQty() As Decimal '预计出仓件数
        Get
            StockPreOutPkgQty = cStockPreOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreOutPkgQty <> Value Then cStockPreOutPkgQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreOutQty() As Decimal '预计出仓托数
        Get
            StockPreOutQty = cStockPreOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreOutQty <> Value Then cStockPreOutQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreOutWT() As Decimal '预计出仓重量
        Get
            StockPreOutWT = cStockPreOutWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreOutWT <> Value Then cStockPreOutWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockPreOutVol() As Decimal '预计出仓体积
        Get
            StockPreOutVol = cStockPreOutVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockPreOutVol <> Value Then cStockPreOutVol = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date '制作日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then dtMakingDate = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String '制单员
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then strMakingPersonNo = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockBadInQty() As Decimal '不合格入仓数量
        Get
            StockBadInQty = cStockBadInQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockBadInQty <> Value Then cStockBadInQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockBadInWT() As Decimal '不合格入仓重量
        Get
            StockBadInWT = cStockBadInWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockBadInWT <> Value Then cStockBadInWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockBadInVol() As Decimal '不合格入仓体积
        Get
            StockBadInVol = cStockBadInVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockBadInVol <> Value Then cStockBadInVol = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSmallQty() As Decimal '零担数量
        Get
            StockSmallQty = cStockSmallQty
        End Get
        Set(ByVal Value As Decimal)
            If cStockSmallQty <> Value Then cStockSmallQty = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSmallWT() As Decimal '零担重量
        Get
            StockSmallWT = cStockSmallWT
        End Get
        Set(ByVal Value As Decimal)
            If cStockSmallWT <> Value Then cStockSmallWT = Value : ChangeObjStatus()
        End Set
    End Property
    Public Property StockSmallVol() As Decimal '零担体积
        Get
            StockSmallVol = cStockSmallVol
        End Get
        Set(ByVal Value As Decimal)
            If cStockSmallVol <> Value Then cStockSmallVol = Value : ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by key into the fields. A negative or omitted key falls back to TrkStockID. If
    ''' that is negative too, for example -1 on a cleared object, the function returns False with no
    ''' message and leaves the object as it was. On any other failure, including a missing row,
    ''' ClearData wipes the object, so its previous contents and key are lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lTrkStockID
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        ' The connection is checked on every call, so a server that has lost its connection since
        ' SetService leads to a message instead of SQL being run.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both when no row matches and when it trapped an error;
            ' either way the shared exit below clears the object.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lTrkStockID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Set only after the fields are filled, because LoadDataFromDB writes the private fields
        ' directly and never passes through the setters or ChangeObjStatus.
        lObjStatus = SysConst.cSysObjLoaded
        Exit Function
' Shared failure exit, reached by GoTo or by a trapped run-time error; ErrorToString adds the text
' of any current run-time error after the message set before the jump.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Loads a row and turns the object into an unsaved duplicate of it. On success the key is -1
    ''' and the status is New, so the next SaveToDB inserts a second row with the same values and
    ''' stores its new key. If both the argument and TrkStockID are negative, it returns False
    ''' without touching the object. A failed load leaves the object cleared by LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkStockID
        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' If this key is already loaded and has no unsaved edits, the row is not read again.
            ' The status just flips to New and TrkStockID goes to -1 until SaveToDB stores the
            ' new key. A Changed object takes the next branch and is reloaded, which drops its
            ' edits.
            If lKey = lTrkStockID And lObjStatus = SysConst.cSysObjLoaded Then
                lTrkStockID = -1
                lObjStatus = SysConst.cSysObjNew
                CopyFromDB = True
            ElseIf LoadFromDB(lKey) Then
                lTrkStockID = -1
                lObjStatus = SysConst.cSysObjNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. It returns True after an insert, after an update,
    ''' or for Loaded without running any SQL. Every failure path leaves the status as it was, so
    ''' after a failure the call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.cSysObjNew
                    strSQL = GetInsertSQL()
                    ' The value returned by DB_GetInsertID is stored before it is checked. Only a
                    ' value above 0 counts as success, so a return of 0 or less stays in
                    ' TrkStockID while the status remains New.
                    lTrkStockID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkStockID > 0 Then
                        lObjStatus = SysConst.cSysObjLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' The UPDATE rewrites every data column and targets the current TrkStockID; the
                ' key column itself is never set.
                Case SysConst.cSysObjChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.cSysObjLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unchanged Loaded object is reported as saved after only the connection check.
                Case SysConst.cSysObjLoaded
                    SaveToDB = True
                ' Nothing and cSysObjCopy reach this branch. A cleared or newly constructed object
                ' cannot be saved until its status is set to New.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
' Unlike in LoadFromDB, this failure exit keeps the fields and status, so edits survive a failed
' save.
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    '根据主键(或指定主键)删除对象为Nothing状态
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes the row with the given key, defaulting to TrkStockID. After success ClearData
        ' runs even when an explicit key names a row other than the one loaded, so this object
        ' ends with status Nothing and key -1 either way. On failure the fields are kept and False
        ' is returned.
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lTrkStockID
        ' This path replaces ErrorMessage instead of appending to it, unlike the other failures in
        ' this class.
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        Delete = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From TrkStock Where TrkStockID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.cSysObjNothing
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

#End Region

#Region "-------- 保持数据层 -------- "

    '从数据库读取数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field from the single row selected by key. It assigns the private fields
        ' directly, so no status change happens here and the caller sets the status. It returns
        ' False for an absent row or a trapped error and closes the recordset on the success,
        ' empty and error paths.
        On Error GoTo L0
        Dim myRS As ADODB.Recordset, strSQL As String
        ' The key is an Integer, so it is concatenated into the WHERE clause as plain digits.
        strSQL = "Select * From TrkStock Where TrkStockID = " & lKey
        myRS = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF right after the query means no row has this key; the recordset is closed before
        ' returning False.
        If myRS.EOF Then
            LoadDataFromDB = False : myRS.Close() : Exit Function
        End If
        LoadDataFromDB = True
        ' Each column is converted through the server's helpers: SB_MyVal for keys and numbers,
        ' SB_MyTrim for text, DB_MyDate for dates. The key is also re-read from the row. These
        ' column names must match those in GetUpdateSQL and GetInsertSQL.
        lTrkStockID = G_objService.SB_MyVal(myRS.Fields("TrkStockID").Value)
        lOrderBillID = G_objService.SB_MyVal(myRS.Fields("OrderBillID").Value)
        strStockFlowNo = G_objService.SB_MyTrim(myRS.Fields("StockFlowNo").Value)
        lStockSiteIdx = G_objService.SB_MyVal(myRS.Fields("StockSiteIdx").Value)
        strStockSiteNo = G_objService.SB_MyTrim(myRS.Fields("StockSiteNo").Value)
        lStockSiteType = G_objService.SB_MyVal(myRS.Fields("StockSiteType").Value)
        strStockCompanyNo = G_objService.SB_MyTrim(myRS.Fields("StockCompanyNo").Value)
        cStockInPkgQty = G_objService.SB_MyVal(myRS.Fields("StockInPkgQty").Value)
        cStockInQty = G_objService.SB_MyVal(myRS.Fields("StockInQty").Value)
        cStockInWT = G_objService.SB_MyVal(myRS.Fields("StockInWT").Value)
        cStockInVol = G_objService.SB_MyVal(myRS.Fields("StockInVol").Value)
        strStockInNote = G_objService.SB_MyTrim(myRS.Fields("StockInNote").Value)
        dtStockInDate = G_objService.DB_MyDate(myRS.Fields("StockInDate").Value)
        cStockOutPkgQty = G_objService.SB_MyVal(myRS.Fields("StockOutPkgQty").Value)
        cStockOutQty = G_objService.SB_MyVal(myRS.Fields("StockOutQty").Value)
        cStockOutWT = G_objService.SB_MyVal(myRS.Fields("StockOutWT").Value)
        cStockOutVol = G_objService.SB_MyVal(myRS.Fields("StockOutVol").Value)
        strStockOutNote = G_objService.SB_MyTrim(myRS.Fields("StockOutNote").Value)
        dtStockOutDate = G_objService.DB_MyDate(myRS.Fields("StockOutDate").Value)
        cStockPreInPkgQty = G_objService.SB_MyVal(myRS.Fields("StockPreInPkgQty").Value)
        cStockPreInQty = G_objService.SB_MyVal(myRS.Fields("StockPreInQty").Value)
        cStockPreInWT = G_objService.SB_MyVal(myRS.Fields("StockPreInWT").Value)
        cStockPreInVol = G_objService.SB_MyVal(myRS.Fields("StockPreInVol").Value)
        cStockPreOutPkgQty = G_objService.SB_MyVal(myRS.Fields("StockPreOutPkgQty").Value)
        cStockPreOutQty = G_objService.SB_MyVal(myRS.Fields("StockPreOutQty").Value)
        cStockPreOutWT = G_objService.SB_MyVal(myRS.Fields("StockPreOutWT").Value)
        cStockPreOutVol = G_objService.SB_MyVal(myRS.Fields("StockPreOutVol").Value)
        dtMakingDate = G_objService.DB_MyDate(myRS.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(myRS.Fields("MakingPersonNo").Value)
        cStockBadInQty = G_objService.SB_MyVal(myRS.Fields("StockBadInQty").Value)
        cStockBadInWT = G_objService.SB_MyVal(myRS.Fields("StockBadInWT").Value)
        cStockBadInVol = G_objService.SB_MyVal(myRS.Fields("StockBadInVol").Value)
        cStockSmallQty = G_objService.SB_MyVal(myRS.Fields("StockSmallQty").Value)
        cStockSmallWT = G_objService.SB_MyVal(myRS.Fields("StockSmallWT").Value)
        cStockSmallVol = G_objService.SB_MyVal(myRS.Fields("StockSmallVol").Value)
        myRS.Close()
        Exit Function
L0:
        ' myRS is still Nothing if DB_ExecSelectSQL failed before returning, hence the check
        ' before Close.
        If Not myRS Is Nothing Then myRS.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    '生成更新SQL语句
    Friend Function GetUpdateSQL() As String
        ' Builds an UPDATE that sets all data columns from the fields. Numbers go through
        ' SB_FormatSQLNumber unquoted, text goes through SB_FormatSQLString inside single quotes,
        ' and dates are formatted as quoted text; a date of 1900-01-01 becomes
        ' StockInDate='1900-01-01 00:00:00'. A column added to the class needs matching entries
        ' here, in GetInsertSQL, in LoadDataFromDB and in ClearData.
        Dim strSQL As String
        strSQL = "Update TrkStock Set "
        strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "StockFlowNo='" & G_objService.SB_FormatSQLString(strStockFlowNo) & "',"
        strSQL = strSQL & "StockSiteIdx=" & G_objService.SB_FormatSQLNumber(lStockSiteIdx) & ","
        strSQL = strSQL & "StockSiteNo='" & G_objService.SB_FormatSQLString(strStockSiteNo) & "',"
        strSQL = strSQL & "StockSiteType=" & G_objService.SB_FormatSQLNumber(lStockSiteType) & ","
        strSQL = strSQL & "StockCompanyNo='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & "StockInPkgQty=" & G_objService.SB_FormatSQLNumber(cStockInPkgQty) & ","
        strSQL = strSQL & "StockInQty=" & G_objService.SB_FormatSQLNumber(cStockInQty) & ","
        strSQL = strSQL & "StockInWT=" & G_objService.SB_FormatSQLNumber(cStockInWT) & ","
        strSQL = strSQL & "StockInVol=" & G_objService.SB_FormatSQLNumber(cStockInVol) & ","
        strSQL = strSQL & "StockInNote='" & G_objService.SB_FormatSQLString(strStockInNote) & "',"
        strSQL = strSQL & "StockInDate='" & Format(dtStockInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StockOutPkgQty=" & G_objService.SB_FormatSQLNumber(cStockOutPkgQty) & ","
        strSQL = strSQL & "StockOutQty=" & G_objService.SB_FormatSQLNumber(cStockOutQty) & ","
        strSQL = strSQL & "StockOutWT=" & G_objService.SB_FormatSQLNumber(cStockOutWT) & ","
        strSQL = strSQL & "StockOutVol=" & G_objService.SB_FormatSQLNumber(cStockOutVol) & ","
        strSQL = strSQL & "StockOutNote='" & G_objService.SB_FormatSQLString(strStockOutNote) & "',"
        strSQL = strSQL & "StockOutDate='" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StockPreInPkgQty=" & G_objService.SB_FormatSQLNumber(cStockPreInPkgQty) & ","
        strSQL = strSQL & "StockPreInQty=" & G_objService.SB_FormatSQLNumber(cStockPreInQty) & ","
        strSQL = strSQL & "StockPreInWT=" & G_objService.SB_FormatSQLNumber(cStockPreInWT) & ","
        strSQL = strSQL & "StockPreInVol=" & G_objService.SB_FormatSQLNumber(cStockPreInVol) & ","
        strSQL = strSQL & "StockPreOutPkgQty=" & G_objService.SB_FormatSQLNumber(cStockPreOutPkgQty) & ","
        strSQL = strSQL & "StockPreOutQty=" & G_objService.SB_FormatSQLNumber(cStockPreOutQty) & ","
        strSQL = strSQL & "StockPreOutWT=" & G_objService.SB_FormatSQLNumber(cStockPreOutWT) & ","
        strSQL = strSQL & "StockPreOutVol=" & G_objService.SB_FormatSQLNumber(cStockPreOutVol) & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "StockBadInQty=" & G_objService.SB_FormatSQLNumber(cStockBadInQty) & ","
        strSQL = strSQL & "StockBadInWT=" & G_objService.SB_FormatSQLNumber(cStockBadInWT) & ","
        strSQL = strSQL & "StockBadInVol=" & G_objService.SB_FormatSQLNumber(cStockBadInVol) & ","
        strSQL = strSQL & "StockSmallQty=" & G_objService.SB_FormatSQLNumber(cStockSmallQty) & ","
        strSQL = strSQL & "StockSmallWT=" & G_objService.SB_FormatSQLNumber(cStockSmallWT) & ","
        ' The last SET item has no trailing comma so the WHERE clause can follow directly; a
        ' column appended after it needs a comma added here.
        strSQL = strSQL & "StockSmallVol=" & G_objService.SB_FormatSQLNumber(cStockSmallVol) & ""
        ' Uses the in-memory key. For an object loaded by key, this is the row that was read,
        ' unless TrkStockID was changed through its setter.
        strSQL = strSQL & " Where TrkStockID=" & lTrkStockID
        GetUpdateSQL = strSQL
    End Function

    '生成增加数据行的SQL语句
    Friend Function GetInsertSQL() As String
        ' Builds an INSERT whose column list and VALUES list must stay in the same order, since
        ' values are matched by position; both lists hold 34 entries. TrkStockID is not listed,
        ' and SaveToDB takes the new key from DB_GetInsertID instead.
        Dim strSQL As String
        strSQL = "Insert Into TrkStock ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "StockFlowNo,"
        strSQL = strSQL & "StockSiteIdx,"
        strSQL = strSQL & "StockSiteNo,"
        strSQL = strSQL & "StockSiteType,"
        strSQL = strSQL & "StockCompanyNo,"
        strSQL = strSQL & "StockInPkgQty,"
        strSQL = strSQL & "StockInQty,"
        strSQL = strSQL & "StockInWT,"
        strSQL = strSQL & "StockInVol,"
        strSQL = strSQL & "StockInNote,"
        strSQL = strSQL & "StockInDate,"
        strSQL = strSQL & "StockOutPkgQty,"
        strSQL = strSQL & "StockOutQty,"
        strSQL = strSQL & "StockOutWT,"
        strSQL = strSQL & "StockOutVol,"
        strSQL = strSQL & "StockOutNote,"
        strSQL = strSQL & "StockOutDate,"
        strSQL = strSQL & "StockPreInPkgQty,"
        strSQL = strSQL & "StockPreInQty,"
        strSQL = strSQL & "StockPreInWT,"
        strSQL = strSQL & "StockPreInVol,"
        strSQL = strSQL & "StockPreOutPkgQty,"
        strSQL = strSQL & "StockPreOutQty,"
        strSQL = strSQL & "StockPreOutWT,"
        strSQL = strSQL & "StockPreOutVol,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "StockBadInQty,"
        strSQL = strSQL & "StockBadInWT,"
        strSQL = strSQL & "StockBadInVol,"
        strSQL = strSQL & "StockSmallQty,"
        strSQL = strSQL & "StockSmallWT,"
        strSQL = strSQL & "StockSmallVol"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockFlowNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockSiteIdx) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockSiteNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockSiteType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockInPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockInVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockInNote) & "',"
        ' Date values use the same quoted yyyy-MM-dd HH:mm:ss text as GetUpdateSQL, so both
        ' statements store a given date identically.
        strSQL = strSQL & "'" & Format(dtStockInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockOutPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockOutQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockOutWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockOutVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockOutNote) & "',"
        strSQL = strSQL & "'" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreInPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreOutPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreOutQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreOutWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockPreOutVol) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockBadInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockBadInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockBadInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockSmallWT) & ","
        ' As in the column list, the final value has no comma before the closing parenthesis.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockSmallVol) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

#End Region

#Region "-------- 私有过程 -------- "

    ''' <summary>
    ''' Resets every field to its empty value and the status to Nothing. The constructor,
    ''' LoadFromDB's failure exit and a successful Delete all rely on it to leave the object in one
    ''' known state.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.cSysObjNothing
        ' A key of -1 makes argument-less LoadFromDB, CopyFromDB and Delete fail their
        ' negative-key check until a key is assigned or loaded.
        lTrkStockID = -1
        lOrderBillID = -1
        strStockFlowNo = ""
        lStockSiteIdx = 0
        strStockSiteNo = ""
        lStockSiteType = 0
        strStockCompanyNo = ""
        cStockInPkgQty = 0
        cStockInQty = 0
        cStockInWT = 0
        cStockInVol = 0
        strStockInNote = ""
        ' A fixed 1900-01-01 is the reset value because a Date has no empty state; it is also what
        ' the SQL builders write for an untouched date.
        dtStockInDate = CDate("1900-01-01")
        cStockOutPkgQty = 0
        cStockOutQty = 0
        cStockOutWT = 0
        cStockOutVol = 0
        strStockOutNote = ""
        dtStockOutDate = CDate("1900-01-01")
        cStockPreInPkgQty = 0
        cStockPreInQty = 0
        cStockPreInWT = 0
        cStockPreInVol = 0
        cStockPreOutPkgQty = 0
        cStockPreOutQty = 0
        cStockPreOutWT = 0
        cStockPreOutVol = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        cStockBadInQty = 0
        cStockBadInWT = 0
        cStockBadInVol = 0
        cStockSmallQty = 0
        cStockSmallWT = 0
        cStockSmallVol = 0
    End Sub

    ''' <summary>
    ''' The constructor's only step, so a new object starts in exactly the state of a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only a Loaded record turns into Changed here. Nothing, New, Changed and cSysObjCopy are left
    ''' as they are. Edits to a fresh or cleared object therefore do not make it savable, so set
    ''' ObjStatus to cSysObjNew first.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.cSysObjNothing
            Case SysConst.cSysObjChanged
            Case SysConst.cSysObjLoaded
                lObjStatus = SysConst.cSysObjChanged
            Case SysConst.cSysObjCopy
        End Select
    End Sub

#End Region

End Class
