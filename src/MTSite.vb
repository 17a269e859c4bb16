' Keeps one MTSite table row in private fields and moves it to and from the database through the
' service object held in G_objService, which SetService installs only when that service reports a
' live connection. LoadFromDB reads a row through LoadDataFromDB and marks the object Loaded. Each
' data setter except SiteNo calls ChangeObjStatus, which turns Loaded into Changed. SaveToDB then
' sends the text from GetInsertSQL or GetUpdateSQL. Delete and CopyFromDB both begin with
' LoadFromDB, so either one replaces whatever the object held before. Failures are reported as a
' False return plus text appended to the error message.
Imports AWSysBase.SysConst

''' <summary>
''' 站点档案类，建立于2005/06/24 10:18:55
''' </summary>
Public Class MTSite
    Inherits AWSysBase.SysBaseCargo

    ''' <summary>
    ''' Holds one MTSite row. lObjStatus decides what SaveToDB does: New inserts, Changed
    ''' updates, Loaded writes nothing.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Failures append text here rather than replacing it. LoadDataFromDB, LoadFromDB, SaveToDB and
    ''' Delete all add ErrorToString() to the existing text, so messages from several failed calls
    ''' pile up until the caller resets them through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    ''' <summary>
    ''' The key column. It goes into the WHERE clause of every select, update and delete, and it is
    ''' the first value of the insert.
    ''' </summary>
    Private strSiteNo As String
    Private strSiteNameC As String '名称
    Private strRemberCode As String '助忆码
    Private strSiteNameE As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strWareHouseNo As String '仓库
    Private strDepartmentNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' Both dates start as 1900-01-01 after ClearData. They go into SQL as quoted text in
    ''' yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strClassNo As String '编号规则
    Private lSiteType As Integer '站点类型
    Private strSiteProvinceNo As String '站点所在省份
    Private strSiteCityNo As String '站点所在城市
    Private strSiteAreaNo As String '站点所在地址
    Private strSiteAddr As String '站点详细地址

    '建立默认对象
    Public Sub New()
        ' A fresh object therefore starts with empty strings, zero integers, 1900-01-01 dates and
        ' status New, so its first SaveToDB is an INSERT.
        Call SetDefaultNew()
    End Sub

    '设置服务
    Public Function SetService(ByRef objSvc As AWSysBase.SysServer) As Boolean
        ' A service that is not connected is rejected and G_objService keeps its previous value.
        ' Every database method here reads G_objService and checks DB_IsConnect again before it
        ' writes.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态，以便本模块自己使用
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The status setter takes any value with no check. Setting Loaded on unsaved data
            ' makes SaveToDB skip the write.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '记录错误信息
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other data properties, this setter neither skips equal values nor calls
    ''' ChangeObjStatus. Changing only SiteNo on a Loaded object leaves it Loaded, so SaveToDB
    ''' writes nothing. On a Changed object, the update then targets the row that has the new key.
    ''' </summary>
    Public Property SiteNo() As String
        Get
            SiteNo = strSiteNo
        End Get
        Set(ByVal Value As String)
            strSiteNo = Value
        End Set
    End Property
 
    '名称
    Public Property SiteNameC() As String
        Get
            SiteNameC = strSiteNameC
        End Get
        Set(ByVal Value As String)
            ' Assigning the value already held exits before ChangeObjStatus. A Loaded object given
            ' identical data therefore stays Loaded and SaveToDB skips the write. The setters
            ' below follow the same pattern.
            If strSiteNameC = Value Then Exit Property
            strSiteNameC = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '助忆码
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SiteNameE() As String
        Get
            SiteNameE = strSiteNameE
        End Get
        Set(ByVal Value As String)
            If strSiteNameE = Value Then Exit Property
            strSiteNameE = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Stored and written as plain integers. Nothing in this class reads ValidFlag or DeleteFlag,
    ''' and Delete removes the row rather than setting DeleteFlag.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property
            strNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Exit Property
            strStandarCode = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '仓库
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo = Value Then Exit Property
            strWareHouseNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Exit Property
            strSectionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date equality compares the full value, time included, so a different time of day on
            ' the same date still counts as a change.
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate = Value Then Exit Property
            dtLatestDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo = Value Then Exit Property
            strLatestPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '编号规则
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '站点类型
    Public Property SiteType() As Integer
        Get
            SiteType = lSiteType
        End Get
        Set(ByVal Value As Integer)
            If lSiteType = Value Then Exit Property
            lSiteType = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '站点所在省份
    Public Property SiteProvinceNo() As String
        Get
            SiteProvinceNo = strSiteProvinceNo
        End Get
        Set(ByVal Value As String)
            If strSiteProvinceNo = Value Then Exit Property
            strSiteProvinceNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '站点所在城市
    Public Property SiteCityNo() As String
        Get
            SiteCityNo = strSiteCityNo
        End Get
        Set(ByVal Value As String)
            If strSiteCityNo = Value Then Exit Property
            strSiteCityNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '站点所在地址
    Public Property SiteAreaNo() As String
        Get
            SiteAreaNo = strSiteAreaNo
        End Get
        Set(ByVal Value As String)
            If strSiteAreaNo = Value Then Exit Property
            strSiteAreaNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
 
    '站点详细地址
    Public Property SiteAddr() As String
        Get
            SiteAddr = strSiteAddr
        End Get
        Set(ByVal Value As String)
            If strSiteAddr = Value Then Exit Property
            strSiteAddr = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '从数据库装入，成功为True，失败为False
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        ' Loading writes the fields directly, bypassing the setters, so it does not mark the
        ' object changed, and it ends in Loaded.
        On Error GoTo L1
        ' An empty key falls back to the current SiteNo. If that is empty too, the next line
        ' returns False without clearing fields or adding an error message.
        If strKey = "" Then strKey = strSiteNo

        If strKey = "" Then LoadFromDB = False : Exit Function

        LoadFromDB = False
        '检测数据库是否联结正常
        If G_objService.DB_IsConnect = True Then
            '装入本对象
            If LoadDataFromDB(strKey) = False Then GoTo L1

            ' Replaces the trimmed SiteNo read from the row with the key exactly as the caller
            ' passed it.
            strSiteNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '更改对象状态为对象存在
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded

        Exit Function

L1:
        ' A failed load discards whatever the object held and leaves status New. A SaveToDB
        ' straight after a failed load would therefore try to insert an empty record, which the
        ' empty-key check in SaveToDB refuses.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '拷贝数据,将系统内容拷贝到此对象上
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' The same fallback to the current SiteNo as in LoadFromDB. An empty result gives False
        ' without touching the object.
        If strKey = "" Then strKey = strSiteNo
        If strKey = "" Then
            CopyFromDB = False

        ElseIf strKey = strSiteNo And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            ' Same key and already saved means the fields in memory already match the row, so
            ' there is no reload. Turning the status to New makes the next SaveToDB an INSERT,
            ' which CheckKeyExist refuses unless SiteNo is given a new value first.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True

        ElseIf LoadFromDB(strKey) = True Then
            ' As in the branch above, the next SaveToDB is an INSERT of a key that already exists.
            ' It is refused until SiteNo is changed.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    '将对象存入数据库记录
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Errors raised by the service calls, including those from CheckKeyExist, which has no
        ' handler of its own, land at L2.
        On Error GoTo L2

        '检测数据库是否联结正常
        If G_objService.DB_IsConnect = True Then

            '根据不同情况处理
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    ' The existence query runs before the empty-key test. An empty SiteNo is first
                    ' looked up as SiteNo='', and if such a row exists the "already exists"
                    ' message wins. A SiteNo set to Nothing makes the Length call throw, which
                    ' also goes to L2.
                    If CheckKeyExist(strSiteNo) = True Then SaveToDB = False : strErrorMsg = "保存失败: 当前编号的记录已经存在!" : Exit Function
                    If strSiteNo.Length = 0 Then strErrorMsg = "编号不能为空!!" : Return False
                    ' An empty ClassNo is filled from service parameter 106 before the SQL is
                    ' built. The filled value stays in the field after the save.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)

                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        '更改对象状态为对象存在
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.SysObjStatusChanged
                    ' The UPDATE rewrites every column from memory, not only the ones whose
                    ' setters ran, and matches the row by the current strSiteNo.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        '更改对象状态为对象存在
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.SysObjStatusLoaded
                    ' Returns True without touching the database. The connection check above still
                    ' runs first, so a Loaded object with no connection still returns False.
                    SaveToDB = True

                Case Else
                    ' Deleted ends here, because ChangeObjStatus never moves an object out of it.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
            Exit Function
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

L2:
        ' The status is left as it was on every failure, so calling SaveToDB again repeats the
        ' same INSERT or UPDATE.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除一个对象，成功为True,失败为False
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""

        On Error GoTo L1

        ' A key passed explicitly as Nothing throws on Length and ends at L1.
        If strKey.Length = 0 Then
            strKey = strSiteNo
        End If

        If strKey.Length = 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function

        Delete = False

        ' The row must exist before it can be deleted. If it does not, LoadFromDB has already
        ' cleared the object and appended its message. On success, any unsaved edits are replaced
        ' by the stored row, and a key other than the current SiteNo switches the object to that
        ' row.
        If LoadFromDB(strKey) = False Then Exit Function

        ' The sites named by system values 26000 and 26001 are refused. The object then still
        ' holds the loaded record, in Loaded.
        If strSiteNo = G_objService.DB_GetSystemValue(26000) Or strSiteNo = G_objService.DB_GetSystemValue(26001) Then
            strErrorMsg = "系统内置站点，不可删除!"
            Return False
        End If

        '检测数据库是否联结正常
        If G_objService.DB_IsConnect = True Then
            ' strSQL starts empty, so this produces just the DELETE statement. It matches on the
            ' key as passed, not on the value LoadFromDB stored.
            strSQL = strSQL & "Delete From MTSite Where SiteNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '更改对象状态为对象不存在
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is reset to empty fields and status New, so a later
        ' SaveToDB would try to insert an empty record rather than restore the deleted row.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '仅由此个对象使用，将数据库读到内存
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim rsTmp As ADODB.Recordset

        On Error GoTo L0

        ' Selects every column of the one row whose SiteNo matches the key, escaped through
        ' SB_FormatSQLString.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MTSite Where SiteNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' When no row matches, the fields are left untouched and no error text is added. Only the
        ' False return reports the miss.
        If rsTmp.EOF = True Then LoadDataFromDB = False : rsTmp.Close() : Exit Function

        LoadDataFromDB = True

        strSiteNo = strKey

        ' Each column goes through a service helper chosen by its type: SB_MyTrim for strings,
        ' SB_MyVal for integers and DB_MyDate for dates. Column names must match the table
        ' exactly, because Fields() with an unknown name raises an error that goes to L0.
        strSiteNo = G_objService.SB_MyTrim(rsTmp.Fields("SiteNo").Value)
        strSiteNameC = G_objService.SB_MyTrim(rsTmp.Fields("SiteNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTmp.Fields("RemberCode").Value)
        strSiteNameE = G_objService.SB_MyTrim(rsTmp.Fields("SiteNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTmp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTmp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTmp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTmp.Fields("StandarCode").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsTmp.Fields("WareHouseNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTmp.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTmp.Fields("ClassNo").Value)
        lSiteType = G_objService.SB_MyVal(rsTmp.Fields("SiteType").Value)
        strSiteProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("SiteProvinceNo").Value)
        strSiteCityNo = G_objService.SB_MyTrim(rsTmp.Fields("SiteCityNo").Value)
        strSiteAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("SiteAreaNo").Value)
        strSiteAddr = G_objService.SB_MyTrim(rsTmp.Fields("SiteAddr").Value)

        rsTmp.Close()
        Exit Function

L0:
        ' rsTmp is still Nothing if DB_ExecSelectSQL itself failed, so the recordset is closed
        ' only when one was returned.
        If Not rsTmp Is Nothing Then rsTmp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    '产生UpdateSQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' SiteNo appears only in the WHERE clause, so an update never changes the key. Strings are
        ' quoted and escaped, integers go through SB_FormatSQLNumber unquoted, and dates are
        ' formatted directly. For example, the default MakingDate becomes '1900-01-01 00:00:00'.
        strSQL = "Update MTSite Set "

        strSQL = strSQL & "SiteNameC=" & "'" & G_objService.SB_FormatSQLString(strSiteNameC) & "',"
        strSQL = strSQL & "RemberCode=" & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "SiteNameE=" & "'" & G_objService.SB_FormatSQLString(strSiteNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & "DeleteFlag=" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "Note=" & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "FatherNo=" & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode=" & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "WareHouseNo=" & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "DepartmentNo=" & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo=" & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingDate=" & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo=" & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate=" & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo=" & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "ClassNo=" & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "SiteType=" & G_objService.SB_FormatSQLNumber(lSiteType) & ","
        strSQL = strSQL & "SiteProvinceNo=" & "'" & G_objService.SB_FormatSQLString(strSiteProvinceNo) & "',"
        strSQL = strSQL & "SiteCityNo=" & "'" & G_objService.SB_FormatSQLString(strSiteCityNo) & "',"
        strSQL = strSQL & "SiteAreaNo=" & "'" & G_objService.SB_FormatSQLString(strSiteAreaNo) & "',"
        ' The last assignment has no trailing comma, because the WHERE clause follows directly.
        strSQL = strSQL & "SiteAddr=" & "'" & G_objService.SB_FormatSQLString(strSiteAddr) & "'"

        strSQL = strSQL & " Where SiteNo=" & "'" & G_objService.SB_FormatSQLString(strSiteNo) & "'"

        GetUpdateSQL = strSQL
    End Function

    '产生InsertSQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the Values list must stay in the same order, one to one. Each holds
        ' 23 entries, so adding a field means adding it in both places at the same position.
        strSQL = "Insert Into MTSite ("

        strSQL = strSQL & "SiteNo,"
        strSQL = strSQL & "SiteNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "SiteNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "SiteType,"
        strSQL = strSQL & "SiteProvinceNo,"
        strSQL = strSQL & "SiteCityNo,"
        strSQL = strSQL & "SiteAreaNo,"
        strSQL = strSQL & "SiteAddr"

        strSQL = strSQL & ") Values("

        ' Values are written in the same order as the columns above, with the same quoting and
        ' formatting rules as in GetUpdateSQL.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteNameE) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lSiteType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSiteAddr) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '清除所有对象数据，对象置为缺省状态
    Public Sub ClearData()
        ' Resets every field and sets the status to New. strErrorMsg is left as it is.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        ' ClearData resets every field, including the key. LoadFromDB and Delete both depend on it
        ' to leave an empty New object.
        strSiteNo = ""
        strSiteNameC = ""
        strRemberCode = ""
        strSiteNameE = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strWareHouseNo = ""
        strDepartmentNo = ""
        strSectionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strClassNo = ""
        lSiteType = 0
        strSiteProvinceNo = ""
        strSiteCityNo = ""
        strSiteAreaNo = ""
        strSiteAddr = ""
    End Sub

    '将此对象设置成缺省值
    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub

    '设当前为修改态，如果已经不是新增态或空态，则设成“修改态” Changed
    Private Sub ChangeObjStatus()
        ' Only Loaded moves, to Changed. A New object stays New while it is edited, so it is still
        ' inserted. For example, load a row, set SiteNameC, and the status becomes Changed.
        ' SaveToDB then updates the row and returns the status to Loaded.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew '新增态
                '不变

            Case SysObjStatusConstants.SysObjStatusChanged '已经修改过的状态
                '不变

            Case SysObjStatusConstants.SysObjStatusLoaded '对象已经保存态
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged '改变为修改态

            Case SysObjStatusConstants.SysObjStatusDeleted '空态

        End Select
    End Sub

    '返回主键是否存在记录
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTmp As ADODB.Recordset

        ' A separate key-only query used by SaveToDB before an insert. The key is escaped the same
        ' way as in the other statements.
        rsTmp = G_objService.DB_ExecSelectSQL("Select SiteNo From MTSite Where SiteNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        ' EOF right after the query means no row has this key. Any other result counts as
        ' existing.
        If rsTmp.EOF = True Then CheckKeyExist = False Else CheckKeyExist = True
        rsTmp.Close()
    End Function
End Class
