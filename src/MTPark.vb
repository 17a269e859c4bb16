' Maps one row of the MTPark table to an in-memory object and writes it back. LoadFromDB fills the
' fields through LoadDataFromDB and marks the object Loaded. Each property setter then calls
' ChangeObjStatus, which moves a Loaded object to Changed, so SaveToDB knows to send the statement
' built by GetUpdateSQL instead of GetInsertSQL. CopyFromDB turns a loaded row into the start of a
' new record, and Delete removes a row by key and then empties the object through ClearData. The
' public load, copy, save and delete methods report failure by returning False and leaving text in
' ErrorMessage.
Imports ADODB
Imports AWSysBase.SysConst

''' <summary>
''' Holds one MTPark row in memory. ObjStatus decides what SaveToDB does: New inserts, Changed
''' updates, Loaded writes nothing. All database access goes through G_objService, set with
''' SetService.
''' </summary>
Public Class MTPark
    Inherits AWSysBase.SysBaseCargo
    '类对象状态
    Private lObjStatus As SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
    '编号
    Private strParkNo As String
    '车位中文名称
    Private strParkNameC As String
    '车位英文名称
    Private strParkNameE As String
    '助记符
    Private strRemberCode As String
    '有效标志
    Private lValidFlag As Integer
    '删除标志
    Private lDeleteFlag As Integer
    '车位类型
    Private lParkType As Integer
    '条码
    Private strParkBarCode As String
    '备注
    Private strNote As String
    '节点层次
    Private lSubLevel As Integer
    '父节点编号
    Private strFatherNo As String
    '所属仓库编号
    Private strWareHouseNo As String
    '标准代码
    Private strStandarCode As String
    '所属部门编号
    Private strSectionNo As String
    '所属科室编号
    Private strDepartmentNo As String
    '制单日期
    Private dtMakingDate As System.DateTime
    '制单人编号
    Private strMakingPersonNo As String
    '当前车位状态
    Private lParkStatus As Integer
    '所属车位分类编号
    Private strClassNo As String
    '车位长度
    Private cParkLength As Decimal
    '车位宽度
    Private cParkWidth As Decimal
    '车位高度
    Private cParkHeight As Decimal
    '有效X
    Private cParkX As Decimal
    '有效Y
    Private cParkY As Decimal
    '有效z
    Private cParkZ As Decimal
    ''' <summary>
    ''' Four layout values held as Double and read from and written to the LocateTop, LocateLeft,
    ''' LocateLen and LocateWid columns. Unlike the Decimal size fields above, they are compared
    ''' exactly in their setters.
    ''' </summary>
    Private dLocateTop As Double
    Private dLocateLeft As Double
    Private dLocateLen As Double
    Private dLocateWid As Double
    ''' <summary>
    ''' Integer columns ParkClass and ParkSizeType, kept separate from the ParkType and ClassNo
    ''' values above. The class does no range check on either.
    ''' </summary>
    Private lParkClass As Integer
    Private lParkSizeType As Integer
    '当前车辆编号
    Private strCarCodeCurr As String
    '上一次车辆编号
    Private strCarCodeBef As String

    '----------------------------------------------------------------------
    '初始化
    '----------------------------------------------------------------------
    Sub New()
        ' A new object starts empty in New status, ready to be filled and inserted.
        SetDefaultNew() '将扩展属性设为缺省值
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. On False the previously held
    ''' service, if any, stays in place, so a caller that ignores the result keeps using the old
    ''' connection.
    ''' </summary>
    Public Function SetService(objSvc As AWSysBase.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '----------------------------------------------------------------------
    '属性定义
    '----------------------------------------------------------------------
    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(value As AWSysBase.SysConst.SysObjStatusConstants)
            ' This setter writes the status directly and does not go through ChangeObjStatus, so
            ' it is the only way to force Changed, Deleted or New from outside. For example,
            ' setting Deleted makes SaveToDB refuse to write. Setting New on a loaded record makes
            ' SaveToDB try an insert, which the existence check rejects unless ParkNo has been
            ' changed first. Setting Loaded on an edited object drops the pending update.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    '错误信息
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(value As String)
            ' The failure paths in LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this
            ' text instead of replacing it. Assigning an empty string here is therefore the way to
            ' clear messages left over from earlier calls.
            strErrorMsg = value
        End Set
    End Property

    '编号
    Public Property ParkNo() As String
        Get
            ParkNo = strParkNo
        End Get
        Set(value As String)
            ' Unlike the other data setters, this one does not call ChangeObjStatus, so changing
            ' only the key never makes SaveToDB write. If another field is edited later, the
            ' update's Where clause uses whatever key is held at that moment, not the key the row
            ' was loaded with.
            strParkNo = value
        End Set
    End Property

    '车位中文名称
    Public Property ParkNameC() As String
        Get
            ParkNameC = strParkNameC
        End Get
        Set(value As String)
            ' Each setter compares before storing. Assigning an equal value leaves a Loaded record
            ' Loaded, and SaveToDB then writes nothing.
            If strParkNameC <> value Then
                strParkNameC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车位英文名称
    Public Property ParkNameE() As String
        Get
            ParkNameE = strParkNameE
        End Get
        Set(value As String)
            If strParkNameE <> value Then
                strParkNameE = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '助记符
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(value As String)
            If strRemberCode <> value Then
                strRemberCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '有效标志
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(value As Integer)
            ' Any integer is accepted and written as it is through SB_FormatSQLNumber. No set of
            ' allowed flag values is checked here.
            If lValidFlag <> value Then
                lValidFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '删除标志
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(value As Integer)
            ' This is only a stored column value. The Delete method below removes the row outright
            ' and never reads or sets this flag.
            If lDeleteFlag <> value Then
                lDeleteFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车位类型
    Public Property ParkType() As Integer
        Get
            ParkType = lParkType
        End Get
        Set(value As Integer)
            If lParkType <> value Then
                lParkType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '条码
    Public Property ParkBarCode() As String
        Get
            ParkBarCode = strParkBarCode
        End Get
        Set(value As String)
            If strParkBarCode <> value Then
                strParkBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '备注
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(value As String)
            If strNote <> value Then
                strNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '节点层次
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(value As Integer)
            If lSubLevel <> value Then
                lSubLevel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '父节点编号
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(value As String)
            If strFatherNo <> value Then
                strFatherNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所属仓库编号
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(value As String)
            If strWareHouseNo <> value Then
                strWareHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '标准代码
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(value As String)
            If strStandarCode <> value Then
                strStandarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所属部门编号
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所属科室编号
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期
    Public Property MakingDate() As System.DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(value As System.DateTime)
            ' The making date is not stamped automatically on insert. SaveToDB writes whatever
            ' this holds, which for a cleared object is the 1900-01-01 default set in ClearData.
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单人编号
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(value As String)
            ' Like the making date, this is written exactly as held. SaveToDB never fills it in on
            ' insert.
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前车位状态
    Public Property ParkStatus() As Integer
        Get
            ParkStatus = lParkStatus
        End Get
        Set(value As Integer)
            If lParkStatus <> value Then
                lParkStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所属车位分类编号
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(value As String)
            ' An empty ClassNo is replaced from the service parameter only when a New record is
            ' saved. On an update, an empty value is written to the column as it is.
            If strClassNo <> value Then
                strClassNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车位长度
    Public Property ParkLength() As Decimal
        Get
            ParkLength = cParkLength
        End Get
        Set(value As Decimal)
            ' Decimal equality is numeric, so assigning 2.50 when 2.5 is held counts as equal and
            ' does not move a Loaded object to Changed.
            If cParkLength <> value Then
                cParkLength = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车位宽度
    Public Property ParkWidth() As Decimal
        Get
            ParkWidth = cParkWidth
        End Get
        Set(value As Decimal)
            If cParkWidth <> value Then
                cParkWidth = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车位高度
    Public Property ParkHeight() As Decimal
        Get
            ParkHeight = cParkHeight
        End Get
        Set(value As Decimal)
            If cParkHeight <> value Then
                cParkHeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '有效X
    Public Property ParkX() As Decimal
        Get
            ParkX = cParkX
        End Get
        Set(value As Decimal)
            If cParkX <> value Then
                cParkX = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '有效Y
    Public Property ParkY() As Decimal
        Get
            ParkY = cParkY
        End Get
        Set(value As Decimal)
            If cParkY <> value Then
                cParkY = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '有效Z
    Public Property ParkZ() As Decimal
        Get
            ParkZ = cParkZ
        End Get
        Set(value As Decimal)
            If cParkZ <> value Then
                cParkZ = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocateTop() As Double
        Get
            LocateTop = dLocateTop
        End Get
        Set(value As Double)
            ' Double values are compared exactly here. A result such as 0.1 + 0.2 does not equal a
            ' stored 0.3, so it counts as a change and marks a Loaded object Changed.
            If dLocateTop <> value Then
                dLocateTop = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocateLeft() As Double
        Get
            LocateLeft = dLocateLeft
        End Get
        Set(value As Double)
            If dLocateLeft <> value Then
                dLocateLeft = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocateLen() As Double
        Get
            LocateLen = dLocateLen
        End Get
        Set(value As Double)
            If dLocateLen <> value Then
                dLocateLen = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocateWid() As Double
        Get
            LocateWid = dLocateWid
        End Get
        Set(value As Double)
            If dLocateWid <> value Then
                dLocateWid = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ParkClass() As Integer
        Get
            ParkClass = lParkClass
        End Get
        Set(value As Integer)
            If lParkClass <> value Then
                lParkClass = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ParkSizeType() As Integer
        Get
            ParkSizeType = lParkSizeType
        End Get
        Set(value As Integer)
            If lParkSizeType <> value Then
                lParkSizeType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前车辆编号
    Public Property CarCodeCurr() As String
        Get
            CarCodeCurr = strCarCodeCurr
        End Get
        Set(value As String)
            ' Setting the current car code does not copy the old value into CarCodeBef. The two
            ' are independent fields, and a caller must set both if it wants that history.
            If strCarCodeCurr <> value Then
                strCarCodeCurr = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '上一次车辆编号
    Public Property CarCodeBef() As String
        Get
            CarCodeBef = strCarCodeBef
        End Get
        Set(value As String)
            If strCarCodeBef <> value Then
                strCarCodeBef = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '----------------------------------------------------------------------
    ' 函数说明: 根据编号获取信息
    ' 输入参数: strKey,类编号
    '----------------------------------------------------------------------
    Function LoadFromDB(Optional strKey As String = "") As Boolean
        ' Errors raised by the service calls below jump to L1, which clears the whole object, so a
        ' failed load never leaves a half-filled record behind.
        On Error GoTo L1

        ' With no argument the current key is reused. Calling LoadFromDB() on an edited object
        ' therefore rereads the stored row and discards the unsaved edits.
        If strKey = "" Then
            strKey = strParkNo
        End If
        If strKey = "" Then
            ' An empty key returns before the error handler, so the current data is kept. Any
            ' later failure goes to L1, which clears every field and resets status to New.
            Return False
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect() = True Then
            ' When no row matches, LoadDataFromDB returns False without setting a message.
            ' ErrorMessage then holds any earlier text plus what ErrorToString yields.
            If LoadDataFromDB(strKey) = False Then
                GoTo L1
            Else
                ' The key as passed by the caller replaces the ParkNo value that LoadDataFromDB
                ' just read and trimmed from the row.
                strParkNo = strKey
                LoadFromDB = True
            End If
        Else
            ' This assignment replaces any earlier message. L1 then appends ErrorToString's text
            ' after it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Loaded is set only after a successful load, so later setter calls move the object to
        ' Changed.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Exit Function

L1:
        ClearData()
        ' Whatever message was set before the jump is kept, and the error text is added after it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 将数据库中的数据复制到内存中
    ' 输入参数: 关键字
    ' 输出参数: 判断是否成功
    '----------------------------------------------------------------------
    Function CopyFromDB(Optional strKey As String = "") As Boolean
        ' Turns a stored record into the template for a new one. Values are loaded and status
        ' becomes New, so SaveToDB inserts. ParkNo still holds the source key, so saving without
        ' changing it or emptying it fails the existence check.
        If strKey = "" Then
            strKey = strParkNo
        End If

        ' An empty key with no current ParkNo returns False before any database call, without
        ' changing ErrorMessage or the data.
        If strKey = "" Then CopyFromDB = False : Exit Function
        ' Shortcut when this key is already loaded and unedited: no reread, only the switch to
        ' New. A Changed object rereads instead, which discards its unsaved edits.
        If strKey = strParkNo And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If
        ' LoadFromDB clears the object when it fails, so a failed copy leaves an empty record in
        ' New status, not the data that was held before.
        If LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 保存函数
    '----------------------------------------------------------------------
    Function SaveToDB() As Boolean
        ' CheckKeyExist has no handler of its own, so a query error raised inside it also lands at
        ' L2 and makes this method return False.
        On Error GoTo L2

        Dim strSQL As String
        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew '新增状态
                    ' A key supplied by the caller is used unchanged. Only an empty key makes the
                    ' service produce the next index. It is given the two field names it returns
                    ' for the car-park maintain type plus the literal arguments shown, which are
                    ' passed on as they are.
                    If strParkNo.Length = 0 Then
                        '得到系统自动产生的序数
                        strParkNo = G_objService.SB_GetNextIndex( _
                        G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_TYPE_CARPARK, 0), _
                        G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_TYPE_CARPARK, 1), _
                        "", "001")

                    End If
                    ' This runs after a key is generated, so a generated number is checked too. On
                    ' a duplicate the status stays New and ParkNo keeps the tried value. The
                    ' message is set without the error-handler suffix.
                    If CheckKeyExist(strParkNo) = True Then
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False
                    End If
                    If strClassNo.Length = 0 Then
                        ' The default class is filled in before the insert and stays in the object
                        ' even if the insert fails.
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    ' The insert is built from every field as currently held, including any fields
                    ' never set, which carry their ClearData defaults.
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' Back to Loaded after the insert. Saving again without edits does nothing
                        ' and returns True.
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged '更新状态
                    ' Every column except ParkNo is rewritten, not only the ones that changed, so
                    ' the values held in memory overwrite the whole stored row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusLoaded '读取
                    SaveToDB = True
                ' Deleted or any other status is refused, and no SQL is sent.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        ' The message chosen before the jump is kept and the error text is appended. In every
        ' failing case the status is left unchanged, so a later retry follows the same branch.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 删除数据
    ' 输入参数: 车位编号,Optional
    '----------------------------------------------------------------------
    Function Delete(Optional strKey As String = "") As Boolean
        ' Deletes the row by key whatever the object status is. On success the object is cleared
        ' and left in New, even when strKey named a different record than the one loaded. On
        ' failure the in-memory data is kept.
        Dim bReturn As Boolean
        Dim strSQL As String
        strSQL = ""
        '判断参数是否正确
        On Error GoTo L1

        ' With no argument the key of the currently held record is used. An explicit key can name
        ' any row, whether or not it is the loaded one.
        If strKey.Length = 0 Then
            strKey = strParkNo
        End If

        If strKey.Length = 0 Then
            Delete = False
            ' This message replaces earlier text instead of appending, and the method returns
            ' before any database call.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bReturn = False

        '判断是否与数据库连接
        If G_objService.DB_IsConnect() = True Then
            ' The key goes through SB_FormatSQLString before it is placed between the quotes, as
            ' in the other statements this class builds.
            strSQL = strSQL & "Delete From MTPark Where ParkNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            ' The status becomes New at once. ClearData below resets it the same way.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' ClearData is reached only on the success path. Both failure branches jump past it to L1,
        ' so they keep the fields and the status.
        ClearData()
        Return bReturn
L1:
        ' Only the message changes here. Delete's own result is set to False, and the object's
        ' fields stay as they were.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    '----------------------------------------------------------------------
    ' 函数说明: 通过关键从数据库取数据
    ' 输入参数: 编号
    '----------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Errors raised while reading fields jump to L0. LoadFromDB, the only caller, then clears
        ' the object.
        On Error GoTo L0

        Dim rsData As ADODB.Recordset

        '执行SQL语句
        Dim bReturn As Boolean
        ' All columns are selected and then read by name below. If a named column is missing from
        ' the table, reading it raises an error that goes to L0.
        rsData = G_objService.DB_ExecSelectSQL("Select * From MTPark Where ParkNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rsData.EOF Then
            '数据库中没有记录
            bReturn = False
            ' The recordset is closed before leaving. The function result was never assigned, so
            ' the method returns the Boolean default, False, and sets no message.
            rsData.Close()
            Exit Function
        End If
        bReturn = True

        '转换成员变量
        strParkNo = G_objService.SB_MyTrim(rsData.Fields("ParkNo").Value)
        strParkNameC = G_objService.SB_MyTrim(rsData.Fields("ParkNameC").Value)
        strParkNameE = G_objService.SB_MyTrim(rsData.Fields("ParkNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        ' SB_MyVal's result is assigned to Integer, Decimal and Double fields alike, relying on
        ' the language's implicit conversion to each field type.
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        lParkType = G_objService.SB_MyVal(rsData.Fields("ParkType").Value)
        strParkBarCode = G_objService.SB_MyTrim(rsData.Fields("ParkBarCode").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsData.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        ' The date column goes through DB_MyDate, not SB_MyVal or SB_MyTrim, so the service
        ' decides how a stored date or an empty value becomes a DateTime.
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        lParkStatus = G_objService.SB_MyVal(rsData.Fields("ParkStatus").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        cParkLength = G_objService.SB_MyVal(rsData.Fields("ParkLength").Value)
        cParkWidth = G_objService.SB_MyVal(rsData.Fields("ParkWidth").Value)
        cParkHeight = G_objService.SB_MyVal(rsData.Fields("ParkHeight").Value)
        cParkX = G_objService.SB_MyVal(rsData.Fields("ParkX").Value)
        cParkY = G_objService.SB_MyVal(rsData.Fields("ParkY").Value)
        cParkZ = G_objService.SB_MyVal(rsData.Fields("ParkZ").Value)
        dLocateTop = G_objService.SB_MyVal(rsData.Fields("LocateTop").Value)
        dLocateLeft = G_objService.SB_MyVal(rsData.Fields("LocateLeft").Value)
        dLocateLen = G_objService.SB_MyVal(rsData.Fields("LocateLen").Value)
        dLocateWid = G_objService.SB_MyVal(rsData.Fields("LocateWid").Value)
        lParkClass = G_objService.SB_MyVal(rsData.Fields("ParkClass").Value)
        lParkSizeType = G_objService.SB_MyVal(rsData.Fields("ParkSizeType").Value)
        strCarCodeCurr = G_objService.SB_MyTrim(rsData.Fields("CarCodeCurr").Value)
        strCarCodeBef = G_objService.SB_MyTrim(rsData.Fields("CarCodeBef").Value)

        rsData.Close()
        Return bReturn
L0:
        ' rsData is still Nothing if the select call itself failed, so it is closed only when it
        ' was actually obtained.
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 获取UPDATE的SQL语句
    '----------------------------------------------------------------------
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' String columns are quoted after SB_FormatSQLString, and numeric columns go through
        ' SB_FormatSQLNumber without quotes. A new column must follow the same pattern, and it
        ' also needs a line in GetInsertSQL, LoadDataFromDB and ClearData.
        strSQL = "Update MTPark Set "
        strSQL = strSQL & "ParkNameC='" & G_objService.SB_FormatSQLString(strParkNameC) & "',"
        strSQL = strSQL & "ParkNameE='" & G_objService.SB_FormatSQLString(strParkNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & "DeleteFlag=" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "ParkType=" & G_objService.SB_FormatSQLNumber(lParkType) & ","
        strSQL = strSQL & "ParkBarCode='" & G_objService.SB_FormatSQLString(strParkBarCode) & "',"
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' The date is written with a 24-hour pattern. The cleared default, for example, becomes
        ' '1900-01-01 00:00:00' in the statement.
        strSQL = strSQL & "MakingDate='" & Microsoft.VisualBasic.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ParkStatus=" & G_objService.SB_FormatSQLNumber(lParkStatus) & ","
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "ParkLength=" & G_objService.SB_FormatSQLNumber(cParkLength) & ","
        strSQL = strSQL & "ParkWidth=" & G_objService.SB_FormatSQLNumber(cParkWidth) & ","
        strSQL = strSQL & "ParkHeight=" & G_objService.SB_FormatSQLNumber(cParkHeight) & ","
        strSQL = strSQL & "ParkX=" & G_objService.SB_FormatSQLNumber(cParkX) & ","
        strSQL = strSQL & "ParkY=" & G_objService.SB_FormatSQLNumber(cParkY) & ","
        strSQL = strSQL & "ParkZ=" & G_objService.SB_FormatSQLNumber(cParkZ) & ","
        strSQL = strSQL & "LocateTop=" & G_objService.SB_FormatSQLNumber(dLocateTop) & ","
        strSQL = strSQL & "LocateLeft=" & G_objService.SB_FormatSQLNumber(dLocateLeft) & ","
        strSQL = strSQL & "LocateLen=" & G_objService.SB_FormatSQLNumber(dLocateLen) & ","
        strSQL = strSQL & "LocateWid=" & G_objService.SB_FormatSQLNumber(dLocateWid) & ","
        strSQL = strSQL & "ParkClass=" & G_objService.SB_FormatSQLNumber(lParkClass) & ","
        strSQL = strSQL & "ParkSizeType=" & G_objService.SB_FormatSQLNumber(lParkSizeType) & ","
        strSQL = strSQL & "CarCodeCurr='" & G_objService.SB_FormatSQLString(strCarCodeCurr) & "',"
        ' This last assignment has no trailing comma, because the Where clause follows directly.
        strSQL = strSQL & "CarCodeBef='" & G_objService.SB_FormatSQLString(strCarCodeBef) & "'"
        ' The row is chosen by the key held at save time, so an update whose key matches no row
        ' changes nothing in the table.
        strSQL = strSQL & " Where ParkNo='" & G_objService.SB_FormatSQLString(strParkNo) & "'"
        GetUpdateSQL = strSQL
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 获取INSERT的SQL语句
    '----------------------------------------------------------------------
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list must stay in the same order. Both name 33 columns,
        ' and a value out of position would be written into the wrong column without any error
        ' here.
        strSQL = "Insert Into MTPark ("
        strSQL = strSQL & "ParkNo,"
        strSQL = strSQL & "ParkNameC,"
        strSQL = strSQL & "ParkNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "ParkType,"
        strSQL = strSQL & "ParkBarCode,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ParkStatus,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "ParkLength,"
        strSQL = strSQL & "ParkWidth,"
        strSQL = strSQL & "ParkHeight,"
        strSQL = strSQL & "ParkX,"
        strSQL = strSQL & "ParkY,"
        strSQL = strSQL & "ParkZ,"
        strSQL = strSQL & "LocateTop,"
        strSQL = strSQL & "LocateLeft,"
        strSQL = strSQL & "LocateLen,"
        strSQL = strSQL & "LocateWid,"
        strSQL = strSQL & "ParkClass,"
        strSQL = strSQL & "ParkSizeType,"
        strSQL = strSQL & "CarCodeCurr,"
        strSQL = strSQL & "CarCodeBef"
        strSQL = strSQL & ") Values("
        ' Unlike the update, the insert includes ParkNo itself, which SaveToDB has by this point
        ' either generated or checked as unused.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strParkNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strParkNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strParkNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lParkType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strParkBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' The date uses the same 24-hour pattern as the update, so an inserted row and an updated
        ' row store the making date the same way.
        strSQL = strSQL & "'" & Microsoft.VisualBasic.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lParkStatus) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkLength) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkWidth) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkHeight) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkX) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkY) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(cParkZ) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(dLocateTop) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(dLocateLeft) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(dLocateLen) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(dLocateWid) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lParkClass) & ","
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lParkSizeType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCodeCurr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCodeBef) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '----------------------------------------------------------------------
    ' 函数说明: 清除数据
    '----------------------------------------------------------------------
    Public Sub ClearData()
        ' Clearing also resets the status to New, so a cleared object saves as a new record. The
        ' constructor and a failed load rely on this.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        strParkNo = ""
        strParkNameC = ""
        strParkNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        lParkType = 0
        strParkBarCode = ""
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strWareHouseNo = ""
        strStandarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        ' The string literal is converted to a DateTime by the language when it is assigned. It is
        ' the default date that a cleared or new object later writes to the database.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lParkStatus = 0
        strClassNo = ""
        cParkLength = 0
        cParkWidth = 0
        cParkHeight = 0
        cParkX = 0
        cParkY = 0
        cParkZ = 0
        dLocateTop = 0
        dLocateLeft = 0
        dLocateLen = 0
        dLocateWid = 0
        lParkClass = 0
        lParkSizeType = 0
        strCarCodeCurr = ""
        strCarCodeBef = ""
    End Sub
    '----------------------------------------------------------------------
    '初始化时调用, 将所有新增属性初始化
    '----------------------------------------------------------------------
    Private Sub SetDefaultNew()
        ' ClearData's values are the only defaults a new object gets. A default added here after
        ' the call would affect only construction, not a failed load or a successful delete, which
        ' call ClearData directly.
        ClearData()
    End Sub


    '----------------------------------------------------------------------
    '状态调整
    '----------------------------------------------------------------------
    Private Sub ChangeObjStatus()

        ' Only Loaded becomes Changed. A record in New stays New when edited, so it is still
        ' inserted, not updated. Changed and Deleted are left as they are.
        Select Case lObjStatus
            ' The empty case branches are deliberate no-ops. A new status value added to the
            ' enumeration would also fall through without any change.
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Checks only whether a row with this ParkNo exists, reading just the key column. The
    ''' recordset is closed before returning in both cases.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rData As ADODB.Recordset
        ' The key is formatted the same way as in the insert and delete statements, so the check
        ' and the later insert look for the same value.
        rData = G_objService.DB_ExecSelectSQL("Select ParkNo From MTPark Where ParkNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rData.EOF = True Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rData.Close()
    End Function
End Class
