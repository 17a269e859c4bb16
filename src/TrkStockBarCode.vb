Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports ADODB
Imports AWSysBase.SysConst
Imports AWSysBase



Public Class TrkStockBarCode
    Inherits AWSysBase.SysBaseCargo


    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String
    Private lTrkStockBarCodeID As Integer
    Private lTrkStockDetailID As Integer
    Private lTrkCargoBarCodeID As Integer
    Private lStkBCStatus As Integer     'S编码的状态=STK_BC_STATUS在库，STK_BC_STATUS_OUT出库
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtOutDate As Date
    Private strOutPersonNo As String


    '---------------------------------------------------------------------------------------
    ' procedure  : (New)-(Sub)
    ' class      : TrkStockBarCode
    ' Description: (事件) 新对象时，初始化新对象为缺省的值。
    '---------------------------------------------------------------------------------------
    Public Sub New() '实例新对象
        SetDefaultNew()
    End Sub


    '---------------------------------------------------------------------------------------
    ' procedure  : SetService-(Function) As Boolean
    ' class      : TrkStockBarCode
    ' Description: 设置操作本对象数据所用的SysServer对象，和本类必须处于同一DLL中。
    ' Parameters : objService->SysServer,操作本对象数据所用的SysServer对象，和本类必须处于同
    '                                    一DLL中。
    ' Returns    : 成功->True,不成功->False。
    '---------------------------------------------------------------------------------------
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        ' Only a connected service is stored. When the service is not connected, the previous
        ' G_objService stays in place and all database methods keep using it.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '
    '三个特殊属性
    '

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    '最后操作信息
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    '         (Property、属性)
    '       本属性的读写将不改变对象的状态。


    Public Property TrkStockBarCodeID() As Integer
        Get
            Return lTrkStockBarCodeID
        End Get
        Set(ByVal Value As Integer)
            ' The key is never in the SET list of the update and only selects the row that
            ' UPDATE and DELETE address, so changing it leaves the status as it is.
            lTrkStockBarCodeID = Value
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property TrkStockDetailID() As Integer
        Get
            Return lTrkStockDetailID
        End Get
        Set(ByVal Value As Integer)
            ' The value is compared before assigning, so setting the same value does not mark
            ' an unchanged object for update.
            If lTrkStockDetailID <> Value Then
                lTrkStockDetailID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property TrkCargoBarCodeID() As Integer
        Get
            Return lTrkCargoBarCodeID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCargoBarCodeID <> Value Then
                lTrkCargoBarCodeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property StkBCStatus() As Integer
        Get
            Return lStkBCStatus
        End Get
        Set(ByVal Value As Integer)
            If lStkBCStatus <> Value Then
                lStkBCStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property OutDate() As Date
        Get
            Return dtOutDate
        End Get
        Set(ByVal Value As Date)
            If dtOutDate <> Value Then
                dtOutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '         (Property、属性)
    '       本属性的改变将导致对象状态变化为更改()


    Public Property OutPersonNo() As String
        Get
            Return strOutPersonNo
        End Get
        Set(ByVal Value As String)
            If strOutPersonNo <> Value Then
                strOutPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' (Function)-LoadFromDB
    ' 语法           ：LoadFromDB(ByVal lKey As long=-1) as Boolean
    ' 目的           ：装载数据库中的一个数据项（记录）到本对象。

    ' 参数           ：lKey - (Long,in,OPT) 所取记录的关键字段(实体属性)，缺省表示使用本对象已经
    ' 的关键字段值。比如：本对象出自表Workers，则关键字段为WorkerID.
    ' 返回值         ：True - 装入成功; False - 装入失败.
    ' 说明           ：成功后，本对对象的状态变为正常.

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandler

        If lKey < 0 Then
            lKey = lTrkStockBarCodeID
        End If

        ' A negative key, whether passed in or held, means no record. The function returns
        ' False without touching the object or the error message.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler
            ' The key is set to the requested value, which may differ from the key held before
            ' the call.
            lTrkStockBarCodeID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' The status becomes loaded only after a successful read, so a following SaveToDB does
        ' nothing until a property changes.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Exit Function

ErrorHandler:
        ' A failed load resets the whole object through ClearData: status new, key -1, and all
        ' fields at their defaults. Any previously loaded content is lost.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ' (Function)-CopyFromDB
    ' 语法           ：CopyFromDB(ByVal lKey As long=-1) as Boolean
    ' 目的           ：把数据库中的一个数据项（记录）载入到本对象，用于拷贝成一个新记录.

    '                 (String,out,OPT) 所取记录的关键字段(实体属性)，缺省表示使用本对象已经
    '                  的关键字段值。比如：本对象出自表Workers，则关键字段为WorkerID.
    ' 返回值         ：成功->True，不成功->False.
    ' 说明           ：本函数不是简单地将数据库的一记录装入本对象，还包括其它设置，为增加记录
    '                 做准备。成功后，本对象的关键字段值为-1，本对象的状态是新增。
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then
            lKey = lTrkStockBarCodeID
        End If

        CopyFromDB = False
        If lKey < 0 Then
            Exit Function
        End If


        ' When the requested key is the one already held and the object is unchanged, no
        ' database read is made. The status becomes new and the key -1. SaveToDB then inserts
        ' the row and takes the key that the database returns.
        If lKey = lTrkStockBarCodeID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkStockBarCodeID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        If LoadFromDB(lKey) Then
            ' After a copy the key is -1 and the status is new, so the next SaveToDB inserts a
            ' new row instead of overwriting the source row.
            lTrkStockBarCodeID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ' (Function)-SaveToDB
    ' 语法           ：SaveToDB() as Boolean
    ' 目的           ：把本对象内容保存到数据库中。
    ' 参数           ：
    ' 返回值         ：成功-> True, 不成功-> False.
    ' 说明           ：成功时，本对象的状态变成正常，如果是新增状态，则包括新的关键字段值。

    Public Function SaveToDB() As Boolean

        On Error GoTo ErrorHandler

        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            ' The status alone chooses between insert and update, so it must reflect whether
            ' the row already exists.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The key field takes the value returned for the insert. Only a value
                    ' above zero counts as success and makes the object loaded.
                    lTrkStockBarCodeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkStockBarCodeID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                ' An unchanged object needs no database work and counts as a successful save.
                Case SysObjStatusConstants.SysObjStatusLoaded
                    Return True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ' (Function)-Delete
    ' 语法           ：Delete(ByVal lKey As long=-1) As Boolean
    ' 目的           ：把本对象的内容从数据库中删除。
    ' 参数           ：lKey - (Long,in,OPT) 所取记录的关键字段(实体属性)，缺省表示使用本对象已经
    ' 返回值         ：成功-> True, 不成功-> False
    ' 说明           ：删除成功后，该对象内容清空。
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandler

        Dim strSQL As String

        If lKey < 0 Then
            lKey = lTrkStockBarCodeID
        End If

        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From TrkStockBarCode Where TrkStockBarCodeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The status is set here but reset again by ClearData below. A successful
                ' delete always leaves the object new with key -1.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function


    '
    '一般私有函数
    '

    ' (Function)-LoadDataFromDB
    ' 语法           ：LoadDataFromDB(ByVal lKey As long) As Boolean
    ' 目的           ：从数据库中获取数据到本对象，并不改变本对象的状态.
    ' 参数           ：lKey - (Long,in) 所取记录的关键字段。
    ' 返回值         ：成功-> True, 不成功-> False
    ' 说明           ：把数据库中的数据内容
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As Recordset

        On Error GoTo ErrorHandler

        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkStockBarCode Where TrkStockBarCodeID = " & lKey, False)

        LoadDataFromDB = False
        ' No matching row returns False, and LoadFromDB then clears the object.
        If rsData.EOF Then rsData.Close() : Exit Function
        LoadDataFromDB = True

        lTrkStockBarCodeID = G_objService.SB_MyVal(rsData.Fields("TrkStockBarCodeID").Value) 'TrkStockBarCodeID
        lTrkStockDetailID = G_objService.SB_MyVal(rsData.Fields("TrkStockDetailID").Value) 'TrkStockDetailID
        lTrkCargoBarCodeID = G_objService.SB_MyVal(rsData.Fields("TrkCargoBarCodeID").Value) 'TrkCargoBarCodeID
        lStkBCStatus = G_objService.SB_MyVal(rsData.Fields("StkBCStatus").Value) 'StkBCStatus
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value) 'MakingDate
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value) 'MakingPersonNo
        dtOutDate = G_objService.DB_MyDate(rsData.Fields("OutDate").Value) 'OutDate
        strOutPersonNo = G_objService.SB_MyTrim(rsData.Fields("OutPersonNo").Value) 'OutPersonNo

        rsData.Close()
        Exit Function

ErrorHandler:
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function


    ' (Function)-GetUpdateSQL
    ' 语法           ：GetUpdateSQL() as String
    ' 目的           ：获取基于本对象最新数据的更新SQL语句（字符串）。
    ' 参数           ：
    ' 返回值         ：更新SQL语句（字符串）。
    ' 说明           ：本函数不对更新语句的正确性进行检查。

    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TrkStockBarCode Set "
        strSQL = strSQL & "TrkStockDetailID=" & G_objService.SB_FormatSQLNumber(lTrkStockDetailID) & ","
        strSQL = strSQL & "TrkCargoBarCodeID=" & G_objService.SB_FormatSQLNumber(lTrkCargoBarCodeID) & ","
        strSQL = strSQL & "StkBCStatus=" & G_objService.SB_FormatSQLNumber(lStkBCStatus) & ","
        ' Dates are written as text in yyyy-MM-dd HH:mm:ss form, for example 1900-01-01
        ' 00:00:00 for the default.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutDate='" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutPersonNo='" & G_objService.SB_FormatSQLString(strOutPersonNo) & "'"
        ' The update addresses the row by the key currently held, so the object must hold the
        ' key of an existing row.
        strSQL = strSQL & " Where TrkStockBarCodeID=" & lTrkStockBarCodeID

        GetUpdateSQL = strSQL
    End Function


    ' (Function)-GetInsertSQL
    ' 语法           ：GetInsertSQL() as String
    ' 目的           ：获取基于本对象最新数据的新增SQL语句（字符串）。
    ' 参数           ：
    ' 返回值         ：新增SQL语句（字符串）。
    ' 说明           ：关键字段由后台数据库生成。
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TrkStockBarCode ("
        strSQL = strSQL & "TrkStockDetailID,"
        strSQL = strSQL & "TrkCargoBarCodeID,"
        strSQL = strSQL & "StkBCStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutDate,"
        strSQL = strSQL & "OutPersonNo"
        strSQL = strSQL & ") Values("
        ' The values must stay in the same order as the column list above.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkStockDetailID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCargoBarCodeID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStkBCStatus) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPersonNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ' (Function)-ClearData
    ' 语法           ：ClearData(ByVal bCopy As Boolean=False)
    ' 目的           ：清除本对象中的数据，其状态将变为新增状态.
    ' 参数           ：bCopy - (Boolean,in,OPT) 本参数一般由系统内部使用，指示清除对象中
    '                        的数据主要用于拷贝状态时的数据处理。用户不用指定缺省值False。
    ' 返回值         ：
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' The key fields are set to -1 because LoadFromDB, CopyFromDB and Delete treat any
        ' negative key as no record. Both dates become 1900-01-01, which GetInsertSQL and
        ' GetUpdateSQL write as '1900-01-01 00:00:00'.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lTrkStockBarCodeID = -1
        lTrkStockDetailID = -1
        lTrkCargoBarCodeID = -1
        lStkBCStatus = 0 'S编码的状态
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtOutDate = CDate("1900-01-01")
        strOutPersonNo = ""
    End Sub

    '
    '一般私有过程。
    '

    '---------------------------------------------------------------------------------------
    ' procedure  : SetDefaultNew-(Sub)
    ' class      : TrkStockBarCode
    ' Description: 按新建立对象设置的缺省值。
    ' Syntax     : SetDefaultNew()
    ' Parameters : N/A
    ' Returns    : N/A
    '---------------------------------------------------------------------------------------
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ' (Sub)-ChangeObjStatus
    ' 语法           ：ChangeObjStatus()
    ' 目的           ：设置对象的状态为更改。
    ' 参数           ：N/A
    ' 返回值         ：N/A
    ' 说明           ：所有对数据成员的变动都要调用本函数。
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            ' Only a loaded object moves to update. A new object stays new, so later edits are
            ' still saved by an insert. A null object keeps its status, and SaveToDB then
            ' rejects it in Case Else.
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

End Class
