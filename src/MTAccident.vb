' Maps one row of the MTAccident table onto an object and keeps the two in step through
' G_objService. LoadFromDB and CopyFromDB read a row by its numeric AccidentNo through
' LoadDataFromDB. SaveToDB uses lObjStatus to choose between an INSERT built by GetInsertSQL, an
' UPDATE built by GetUpdateSQL, or no write at all. Delete removes a row and then empties the
' object. Property setters feed ChangeObjStatus, which turns a Loaded object into a Changed one,
' and every database method reads the G_objService that SetService stores.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports AWSysBase.SysConst
''' <summary>
''' Holds one MTAccident row and tracks edits through ObjStatus: New is inserted, Changed is updated
''' and Loaded needs no write. Database methods return False on failure and append the reason to
''' ErrorMessage.
''' </summary>
Public Class MTAccident
    Inherits AWSysBase.SysBaseCargo

    ''' <summary>
    ''' Edit state that SaveToDB reads to choose INSERT, UPDATE or nothing. ClearData starts it at
    ''' New, a successful load or save moves it to Loaded, and ChangeObjStatus moves Loaded to
    ''' Changed.
    ''' </summary>
    Private lObjStatus As AWSysBase.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB add text to this on failure. Only the
    ''' ErrorMessage setter empties it, so after several failed calls it can hold text from each of
    ''' them.
    ''' </summary>
    Private strErrorMsg As String
    '--------------------------------------------------------------------------------
    '自动产生
    '对象：MTAccident
    '数据表：MTAccident
    '自动产生程式危险，修改时要自己负责！
    '-------------------------------------------------------------------------------
    Private strAccidentNo As String
    ''' <summary>
    ''' Each field from here down maps to the MTAccident column with the same name minus its type
    ''' prefix. LoadDataFromDB fills them, GetInsertSQL and GetUpdateSQL write them, and ClearData
    ''' resets them.
    ''' </summary>
    Private strAcdNameC As String
    Private strAcdNameE As String
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strClassNo As String
    Private lSubLevel As Integer
    Private strStandarCode As String
    Private strFatherNo As String
    Private strNote As String
    Private strMakingPersonNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01. A cleared object saved without a date therefore writes
    ''' 1900-01-01 00:00:00.
    ''' </summary>
    Private dtMakingdate As Date
    Private strSectionNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' Held as Decimal while the other numeric fields are Integer, yet LoadDataFromDB fills it
    ''' through the same SB_MyVal call.
    ''' </summary>
    Private cAcdSysPoint As Decimal
    Private lAccidentType As Integer

    Public Sub New()
        ' Every instance starts in the cleared New state with key -1. SaveToDB on a fresh object
        ' therefore inserts, and LoadFromDB called without an argument returns False.
        Call SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean

        ' The service is stored only when it reports a live connection. On False the previously
        ' held G_objService stays in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants

        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As AWSysBase.SysConst.SysObjStatusConstants)
            ' Assigning ObjStatus bypasses ChangeObjStatus. Setting Changed forces an UPDATE on the
            ' next SaveToDB, and setting New forces an INSERT.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set

    End Property

    Public Property ErrorMessage() As String

        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set

    End Property

    Public Property AccidentNo() As String
        Get
            AccidentNo = strAccidentNo
        End Get
        Set(ByVal Value As String)
            ' This setter does not call ChangeObjStatus, and GetUpdateSQL never writes AccidentNo.
            ' Changing it on a Loaded object only changes which row later calls address.
            strAccidentNo = Value
        End Set
    End Property

    Public Property AcdNameC() As String
        Get
            AcdNameC = strAcdNameC
        End Get
        Set(ByVal Value As String)
            ' Every data setter marks a change only when the value really differs. Assigning the
            ' same value keeps a Loaded object Loaded, and SaveToDB then sends no UPDATE.
            If strAcdNameC <> Value Then
                strAcdNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdNameE() As String
        Get
            AcdNameE = strAcdNameE
        End Get
        Set(ByVal Value As String)
            If strAcdNameE <> Value Then
                strAcdNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Makingdate() As Date
        Get
            Makingdate = dtMakingdate
        End Get
        Set(ByVal Value As Date)
            ' The comparison is by Date value, so assigning the same date and time keeps a Loaded
            ' object Loaded.
            If dtMakingdate <> Value Then
                dtMakingdate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdSysPoint() As Decimal
        Get
            AcdSysPoint = cAcdSysPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdSysPoint <> Value Then
                cAcdSysPoint = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccidentType() As Integer
        Get
            AccidentType = lAccidentType
        End Get
        Set(ByVal Value As Integer)
            If lAccidentType <> Value Then
                lAccidentType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '**********************************************************************************
    '函数名称：LoadFromDB
    '功能描述：从数据库得到对象正常结果后将对象变成
    '输出参数：成功true，失败false，用ErrorMessage得到错误原因
    '**********************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error jumps to L1, including a stored key that cannot be converted to
        ' Integer.
        On Error GoTo L1

        If lKey < 0 Then
            ' With no argument the current key is used. Under Option Strict Off the String
            ' strAccidentNo converts to Integer, so the "-1" that ClearData stores comes back as
            ' -1.
            lKey = strAccidentNo
        End If
        '入口检查
        If lKey < 0 Then

            ' Without a usable key the function returns False and leaves the data, the status and
            ' strErrorMsg untouched.
            LoadFromDB = False
            Exit Function

        End If
        LoadFromDB = False
        '连线检查
        If G_objService.DB_IsConnect = True Then

            '取数据
            If LoadDataFromDB(lKey) = False Then GoTo L1

            ' The requested key is stored back as a string, so key 12 becomes "12" and replaces
            ' the value LoadDataFromDB read from the AccidentNo column.
            strAccidentNo = lKey
            LoadFromDB = True

        Else

            ' Without a connection this assignment replaces any earlier message rather than
            ' appending to it. The object keeps its data and status, because Exit Function skips
            ' the clearing at L1.
            strErrorMsg = "没有数据库联结!"
            Exit Function

        End If
        ' Reached only after a successful read, since the no-connection branch has already exited.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:

        ' A failed read or any raised error empties every field and resets status to New, so a
        ' failed load never leaves a partly filled object.
        Call ClearData()
        ' A missing row makes LoadDataFromDB return False without setting any message of its own.
        ' The caller can tell that case apart only by the False result.
        strErrorMsg = strErrorMsg & Err.Description
        LoadFromDB = False

    End Function
    '**********************************************************************************
    '函数名称：CopyFromDB
    '功能描述：从数据库得到对象正常结果
    '输出参数：成功true，失败false，用ErrorMessage得到错误原因
    '**********************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Same key rule as LoadFromDB. No argument means the current AccidentNo, and a negative
        ' key fails without a message.
        If lKey < 0 Then
            lKey = strAccidentNo
        End If

        If lKey < 0 Then
            CopyFromDB = False
        '读同一行记录入点
        ElseIf lKey = strAccidentNo _
            And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then

            '已经有数据在对象，不需要读数据
            strAccidentNo = -1
            ' Data already in memory is reused without a query. Clearing the key and marking the
            ' object New makes the next SaveToDB insert a copy under a new key. Example: a Loaded
            ' object holding key "12" keeps all its fields after CopyFromDB(12), its key becomes
            ' -1, and SaveToDB then inserts it.
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            ' Any other key, or an object that is not Loaded, is read first. If that read fails,
            ' LoadFromDB has already cleared the object.
            strAccidentNo = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    '********************************************************************************
    '函数名称：SaveToDB
    '功能描述：将数据存入数据表内，如果错误用ErrorMessage得到错误原因
    '输入参数：无
    '输出参数：成功返回true，失败false，用ErrorMessage得到错误原因
    '********************************************************************************
    Public Function SaveToDB() As Boolean

        Dim strSql As String
        '检查连线
        On Error GoTo L2
        ' Errors raised while building SQL or calling the service are caught by the On Error
        ' above. Each explicit failure also jumps to L2, so every failure path ends in the same
        ' place.
        If G_objService.DB_IsConnect = True Then

            '检查对象状态
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()

                    ' The value returned by DB_GetInsertID becomes the key, held as a string and
                    ' compared numerically on the next line. Any value not above 0 counts as a
                    ' failed insert, and the object stays New while still keeping that returned
                    ' value as its key.
                    strAccidentNo = G_objService.DB_GetInsertID(strSql, False)
                    If strAccidentNo > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        '新增毋入错误的处理
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.SysObjStatusChanged
                    ' The UPDATE targets the row named by the current key. On failure the status
                    ' stays Changed, so a later SaveToDB tries the update again.
                    strSql = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusLoaded
                    ' There is nothing to write, so a Loaded object saves successfully without a
                    ' database call.
                    SaveToDB = True
                Case Else '无效状态
                    ' Reached for Deleted or any other status. ChangeObjStatus never moves an
                    ' object out of Deleted, so only assigning ObjStatus makes such an object
                    ' savable again.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            ' This message, like those in the cases above, replaces strErrorMsg before L2 appends
            ' Err.Description to it.
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:

        strErrorMsg = strErrorMsg & Err.Description
        SaveToDB = False

    End Function
    '********************************************************************************
    '函数名称：Delete
    '功能描述：删除数据库行
    '输出参数：成功返回true，失败false，用ErrorMessage得到错误原因
    '********************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSql As String

        On Error GoTo L1
        ' With no argument the current key is used, converted from the String field as in
        ' LoadFromDB.
        If lKey < 0 Then
            lKey = strAccidentNo
        End If

        If lKey < 0 Then
            Delete = False
            ' Unlike LoadFromDB, a missing key here does set a message.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then

            ' The Integer key is concatenated as a number. For example, lKey 12 produces "Delete
            ' From MTAccident  Where AccidentNo= 12".
            strSql = "Delete From MTAccident " & _
                " Where AccidentNo= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then

                ' The status moves to New, so if the object is saved again it is inserted as a new
                ' row instead of updating the deleted one.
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

        ' Runs after every successful delete, even when lKey named a different row from the one
        ' this object holds. The object's own fields are emptied in either case.
        Call ClearData()
        Exit Function
L1:

        ' A failed delete leaves the object's fields and status as they were; only the message
        ' grows.
        strErrorMsg = strErrorMsg & Err.Description
        Delete = False

    End Function
    '********************************************************************************
    '函数名称：LoadDataFromDB
    '功能描述：从数据库取值
    '********************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As ADODB.Recordset
        Dim strSql As String

        On Error GoTo L0
        ' False is set first, so an early exit or a jump to L0 reports failure.
        LoadDataFromDB = False
        ' The fields below are read by column name, so a renamed or missing column raises an error
        ' that lands in L0.
        strSql = "Select * From MTAccident " & _
        " Where AccidentNo = " & lKey

        rsData = G_objService.DB_ExecSelectSQL(strSql, False)

        ' When no row matches, the function returns False with no message and leaves every field
        ' as it was. LoadFromDB then clears them.
        If rsData.EOF = True Then

            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' Every field is overwritten from the row. String columns go through SB_MyTrim, numeric
        ' columns through SB_MyVal, and the date through DB_MyDate.
        strAccidentNo = G_objService.SB_MyTrim(rsData.Fields("AccidentNo").Value)
        strAcdNameC = G_objService.SB_MyTrim(rsData.Fields("AcdNameC").Value)
        strAcdNameE = G_objService.SB_MyTrim(rsData.Fields("AcdNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        lSubLevel = G_objService.SB_MyVal(rsData.Fields("SubLevel").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingdate = G_objService.DB_MyDate(rsData.Fields("Makingdate").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        cAcdSysPoint = G_objService.SB_MyVal(rsData.Fields("AcdSysPoint").Value)
        lAccidentType = G_objService.SB_MyVal(rsData.Fields("AccidentType").Value)

        rsData.Close()
        Exit Function
L0:
        ' The recordset is closed only if the select returned one. Fields already copied before an
        ' error stay set here until LoadFromDB clears them.
        If Not rsData Is Nothing Then rsData.Close()

        strErrorMsg = strErrorMsg & Err.Description
        LoadDataFromDB = False

    End Function
    '********************************************************************************
    '函数名称：GetUpdateSQL
    '********************************************************************************
    Friend Function GetUpdateSQL() As String

        Dim strSql As String
        ' AccidentNo never appears in the SET list, and the row is chosen only by the WHERE clause
        ' at the end.
        strSql = "Update MTAccident Set "
        strSql = strSql & "AcdNameC='" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSql = strSql & "AcdNameE='" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "ValidFlag=" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSql = strSql & "DeleteFlag=" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "SubLevel=" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is formatted directly with Format rather than through an SB_ helper, and is
        ' written inside quotes. A cleared date gives '1900-01-01 00:00:00'.
        strSql = strSql & "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "AcdSysPoint=" & G_objService.SB_FormatSQLNumber(cAcdSysPoint) & ","
        ' This last column has no trailing comma, so any column added after it needs a comma added
        ' here.
        strSql = strSql & "AccidentType=" & G_objService.SB_FormatSQLNumber(lAccidentType) & ""
        ' Val reads the leading number of the string key. For example, "12" gives 12, so the
        ' UPDATE addresses whatever key the object holds at the moment of the save.
        strSql = strSql & " Where AccidentNo=" & Val(strAccidentNo)

        GetUpdateSQL = strSql

    End Function

    '********************************************************************************
    '函数名称：GetInsertSQL
    '********************************************************************************
    Friend Function GetInsertSQL() As String

        Dim strSql As String

        strSql = "Insert Into MTAccident ("
        ' The column list and the value list must stay in the same order: each of the 16 columns
        ' takes the value at the same position below. AccidentNo is left out, so the database
        ' assigns it.
        strSql = strSql & "AcdNameC,"
        strSql = strSql & "AcdNameE,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "DeleteFlag,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "SubLevel,"
        strSql = strSql & "StandarCode,"
        strSql = strSql & "FatherNo,"
        strSql = strSql & "Note,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "Makingdate,"
        strSql = strSql & "SectionNo,"
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "AcdSysPoint,"
        ' The column list ends here without a comma, matching the value list, whose last entry
        ' also has none.
        strSql = strSql & "AccidentType"
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Same date format as GetUpdateSQL, so inserted and updated rows store Makingdate alike.
        strSql = strSql & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(cAcdSysPoint) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lAccidentType) & ""
        strSql = strSql & ")"

        GetInsertSQL = strSql

    End Function
    '********************************************************************************
    '函数名称：ClearData
    '功能描述：清除原始数据
    '********************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' The status is reset first, so a cleared object is always one that SaveToDB would insert.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        ' -1 is the "no key" that LoadFromDB, CopyFromDB and Delete test with < 0.
        strAccidentNo = -1
        strAcdNameC = ""
        strAcdNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strClassNo = ""
        lSubLevel = 0
        strStandarCode = ""
        strFatherNo = ""
        strNote = ""
        strMakingPersonNo = ""
        ' Under Option Strict Off the string literal is converted to a Date on assignment.
        dtMakingdate = "1900-01-01"
        strSectionNo = ""
        strDepartmentNo = ""
        cAcdSysPoint = 0
        lAccidentType = 0

    End Sub
    '********************************************************************************
    '函数名称：SetDefaultNew
    '功能描述：默一些字段栏位的值
    '********************************************************************************
    Private Sub SetDefaultNew()

        ' A newly built object is simply a cleared one, with no other defaults applied.
        Call ClearData()

    End Sub
    '********************************************************************************
    '函数名称：ChangeObjStatus
    '功能描述：设定对象产生了更改
    '********************************************************************************
    Private Sub ChangeObjStatus()

        ' Only Loaded moves to Changed, so a loaded row is updated on the next save. New stays New,
        ' so it is still inserted, and Deleted stays Deleted, which SaveToDB rejects.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                '新增状态不改
            Case SysObjStatusConstants.SysObjStatusChanged
                '已改状态不用再改
            Case SysObjStatusConstants.SysObjStatusLoaded
                ' The next SaveToDB sends the statement from GetUpdateSQL, and a successful update
                ' returns the object to Loaded.
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
                '已删除状态不改
        End Select

    End Sub


End Class
