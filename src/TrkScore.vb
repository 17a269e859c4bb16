' Maps one row of the TrkScore table, a rating with five decimal scores, a note and links to an
' order, a transport bill and a trace record, onto an object that tracks its own New, Loaded,
' Changed or Deleted state. SetService must supply a connected service before any database call.
' The property setters mark a Loaded object Changed through ChangeObjStatus, and SaveToDB reads
' that state to send an insert for New, a full-row update for Changed, and nothing for Loaded.
' CopyFromDB reloads a row and detaches it so the next save adds another rating, and Delete
' removes a row and clears the object. Most failures come back as False, with text appended to
' ErrorMessage.
Option Strict Off
Option Explicit On
Imports AWSysBase
Public Class TrkScore
    Inherits SysBaseCargo

    '对象状态
    Dim lObjStatus As SysConst.SysObjStatusConstants
    '错误信息  
    Dim strErrorMsg As String

    ''' <summary>
    ''' Holds -1 when the object has no stored row, and holds the value from DB_GetInsertID after a
    ''' successful insert. LoadFromDB, CopyFromDB and Delete use it when they are called without an
    ''' argument.
    ''' </summary>
    Dim lTrkScoreID As Integer '托运评分ID
    ''' <summary>
    ''' ClearData sets this ID and the next two to -1, and GetInsertSQL writes whatever they hold,
    ''' so a rating saved without links sends -1 for all three columns.
    ''' </summary>
    Dim lOrderBillID As Integer '来源订单ID
    Dim lTrkCarBillID As Integer '运输单ID
    Dim lTrkTraceID As Integer '运输跟踪ID
    ''' <summary>
    ''' The five score fields are Decimal and start at 0. The setters enforce no range, so any value
    ''' a caller assigns, negative or large, goes into the SQL as it stands.
    ''' </summary>
    Dim cScoreNum1 As Decimal '运费评分
    Dim cScoreNum2 As Decimal '服务水平评分
    Dim cScoreNum3 As Decimal '及时性评分
    Dim cScoreNum4 As Decimal '安全性评分
    Dim cScoreNum5 As Decimal '货损率评分
    Dim strMakingPresonNo As String '制单人编号
    Dim dtMakingDate As Date '制单日期时间
    Dim strScoreNote As String '评语

    '初始化类
    Public Sub New()
        ' A fresh object gets the cleared state: status New, key -1, scores 0 and empty strings.
        Call SetDefaultNew()
    End Sub

    '设置DB联接
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        ' Nothing is stored unless the service reports a connection. A False result leaves
        ' G_objService as it was, so the database methods keep using the earlier service or none.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' This setter writes the status directly and bypasses ChangeObjStatus. Setting Deleted
            ' makes the next SaveToDB fail with a state error, and setting New forces an insert.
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
        Set(ByVal value As String)
            ' The database methods append to this text and never clear it, so a caller who wants
            ' only the latest failure should reset it before each call.
            strErrorMsg = value
        End Set
    End Property

    '托运评分ID
    Public Property TrkScoreID() As Integer
        Get
            TrkScoreID = lTrkScoreID
        End Get
        Set(ByVal value As Integer)
            ' The key is not tracked by ChangeObjStatus, yet GetUpdateSQL puts it in the Where
            ' clause. Changing it on a Changed object sends the next update to the row with
            ' the new key.
            lTrkScoreID = value
        End Set
    End Property

    '来源订单ID
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '运输单ID
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal value As Integer)
            If lTrkCarBillID <> value Then
                lTrkCarBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '运输跟踪ID
    Public Property TrkTraceID() As Integer
        Get
            TrkTraceID = lTrkTraceID
        End Get
        Set(ByVal value As Integer)
            If lTrkTraceID <> value Then
                lTrkTraceID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '运费评分
    Public Property ScoreNum1() As Decimal
        Get
            ScoreNum1 = cScoreNum1
        End Get
        Set(ByVal value As Decimal)
            ' The compare prevents a no-op change from dirtying a Loaded object. For example, if
            ' ScoreNum1 already holds 4.5, assigning 4.5 keeps the status Loaded and SaveToDB
            ' sends nothing.
            If cScoreNum1 <> value Then
                cScoreNum1 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '服务水平评分
    Public Property ScoreNum2() As Decimal
        Get
            ScoreNum2 = cScoreNum2
        End Get
        Set(ByVal value As Decimal)
            If cScoreNum2 <> value Then
                cScoreNum2 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '及时性评分
    Public Property ScoreNum3() As Decimal
        Get
            ScoreNum3 = cScoreNum3
        End Get
        Set(ByVal value As Decimal)
            If cScoreNum3 <> value Then
                cScoreNum3 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '安全性评分
    Public Property ScoreNum4() As Decimal
        Get
            ScoreNum4 = cScoreNum4
        End Get
        Set(ByVal value As Decimal)
            If cScoreNum4 <> value Then
                cScoreNum4 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '货损率评分
    Public Property ScoreNum5() As Decimal
        Get
            ScoreNum5 = cScoreNum5
        End Get
        Set(ByVal value As Decimal)
            If cScoreNum5 <> value Then
                cScoreNum5 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '制单人编号
    Public Property MakingPresonNo() As String
        Get
            MakingPresonNo = strMakingPresonNo
        End Get
        Set(ByVal value As String)
            If strMakingPresonNo <> value Then
                strMakingPresonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期时间
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '评语
    Public Property ScoreNote() As String
        Get
            ScoreNote = strScoreNote
        End Get
        Set(ByVal value As String)
            ' Nothing and an empty string compare equal in VB, so clearing an already empty note
            ' with Nothing does not mark the object changed.
            If strScoreNote <> value Then
                strScoreNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中装入数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadFromDB_Err
        ' Any negative argument, including the default, falls back to the current key. If that key
        ' is also negative, the method returns False without clearing the object or writing
        ' ErrorMessage.
        If lKey < 0 Then lKey = lTrkScoreID
        If lKey < 0 Then Return False
        '联接数据库
        LoadFromDB = False
        ' An unset G_objService makes this call raise an error. On Error routes it to the label,
        ' which clears the object as it would for any other failure.
        If G_objService.DB_IsConnect() Then
            '装入数据
            If LoadDataFromDB(lKey) = False Then GoTo LoadFromDB_Err
            '设置主键
            lTrkScoreID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Only a successful load reaches this line, which is why the status is set here and not
        ' before the If.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
LoadFromDB_Err:
        ' A failure can come after LoadDataFromDB has already copied some columns, so clearing
        ' everything prevents a mix of two rows. The object ends New with key -1.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '拷贝数据从另一个对象
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Passing another key discards this object's contents in favour of that row. If the load
        ' fails, the object is left cleared rather than as it was.
        If lKey < 0 Then lKey = lTrkScoreID
        ' An object in Changed state with the same key takes the reload branch below, so its
        ' unsaved edits are replaced by the stored row before it becomes a copy.
        CopyFromDB = False
        ' No key at all gives False, with no message added.
        If lKey < 0 Then
            '没有数据
            CopyFromDB = False
        ElseIf lKey = lTrkScoreID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            '主键相同，并处在已存盘状态，则直接作为新对象
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            ' The fields already match the saved row, so nothing is reloaded. The key goes to -1
            ' until SaveToDB stores the new insert ID, and the next save inserts a second rating
            ' row.
            lTrkScoreID = -1
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            '从数据库中读取新的数据
            lTrkScoreID = -1
            ' LoadFromDB left the status Loaded and the source key in place. Clearing both
            ' makes the next SaveToDB insert a new row instead of updating the source row.
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            '数据库中也不存在
            CopyFromDB = False
        End If
    End Function

    '存入数据库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo SaveToDB_Err

        '联接数据库
        SaveToDB = False
        ' Success leaves through Exit Function below; every failure reaches the label by GoTo or
        ' by a raised error.
        If G_objService.DB_IsConnect() Then
            ' The status alone picks the statement. New inserts, Changed updates, and
            ' Loaded succeeds without touching the database.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    '新增
                    strSQL = Me.GetInsertSQL()
                    ' The insert leaves out the key column and takes the new key from
                    ' DB_GetInsertID. A result of zero or less counts as failure; that value stays
                    ' in the key and the status stays New.
                    lTrkScoreID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkScoreID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    '更新
                    strSQL = Me.GetUpdateSQL()
                    ' The object returns to Loaded only when DB_ExecUpdateSQL reports True.
                    ' Otherwise it stays Changed, and the next SaveToDB sends the same update
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If

                ' An unedited loaded rating saves without any database call and reports success.
                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True

                ' Deleted lands here, and property changes never move an object out of that
                ' state.
                Case Else '不可能
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function
SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除数据库中的数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Delete_Err
        ' The key may name any rating, not only this object's own row, yet a successful delete
        ' clears this object's fields either way.
        If lKey < 0 Then lKey = lTrkScoreID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        '联接数据库
        Delete = False
        If G_objService.DB_IsConnect() Then
            '删除数据库
            Dim strSQL As String
            ' The Integer key is concatenated directly, producing a plain number in the Where
            ' clause.
            strSQL = "Delete From TrkScore Where TrkScoreID= " & lKey
            ' If this returns False, the jump to the label skips ClearData, so the object keeps
            ' its scores and its status.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below also sets New and key -1, so a SaveToDB on this object
                ' afterwards would insert a rating made of default values.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        '清除所有数据
        Call Me.ClearData()
        Exit Function
Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库中读取数据
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        On Error GoTo LoadDataFromDB_Err
        '执行读取
        Dim rsData As ADODB.Recordset
        ' Select * returns the whole row, and the assignments below fetch columns by name, so a
        ' column missing from the table raises an error that lands at the label.
        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkScore Where TrkScoreID = " & lKey, False)
        ' EOF here means no rating has this key. The method returns False without a message, so
        ' LoadFromDB's error text carries only what ErrorToString adds.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' SB_MyVal converts the numeric and score columns and SB_MyTrim the text columns, and
        ' Option Strict Off lets each result convert implicitly into the typed field. Order does
        ' not matter here, because a failure partway through is cleared by LoadFromDB.
        lTrkScoreID = G_objService.SB_MyVal(rsData.Fields("TrkScoreID").Value) '托运评分ID
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value) '来源订单ID
        lTrkCarBillID = G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").Value) '运输单ID
        lTrkTraceID = G_objService.SB_MyVal(rsData.Fields("TrkTraceID").Value) '运输跟踪ID
        cScoreNum1 = G_objService.SB_MyVal(rsData.Fields("ScoreNum1").Value) '运费评分
        cScoreNum2 = G_objService.SB_MyVal(rsData.Fields("ScoreNum2").Value) '服务水平评分
        cScoreNum3 = G_objService.SB_MyVal(rsData.Fields("ScoreNum3").Value) '及时性评分
        cScoreNum4 = G_objService.SB_MyVal(rsData.Fields("ScoreNum4").Value) '安全性评分
        cScoreNum5 = G_objService.SB_MyVal(rsData.Fields("ScoreNum5").Value) '货损率评分
        strMakingPresonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPresonNo").Value) '制单人编号
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value) '制单日期时间
        strScoreNote = G_objService.SB_MyTrim(rsData.Fields("ScoreNote").Value) '评语
        rsData.Close()
        Exit Function
LoadDataFromDB_Err:
        ' If DB_ExecSelectSQL raised the error, rsData was never assigned and is still Nothing, so
        ' the close is guarded.
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '生成Update SQL语句
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        ' All eleven non-key columns are rewritten on every update, so the whole object, not just
        ' the edited score, replaces the stored row.
        strSQL = "Update TrkScore Set "
        strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSQL = strSQL & "TrkTraceID=" & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","
        strSQL = strSQL & "ScoreNum1=" & G_objService.SB_FormatSQLNumber(cScoreNum1) & ","
        strSQL = strSQL & "ScoreNum2=" & G_objService.SB_FormatSQLNumber(cScoreNum2) & ","
        strSQL = strSQL & "ScoreNum3=" & G_objService.SB_FormatSQLNumber(cScoreNum3) & ","
        strSQL = strSQL & "ScoreNum4=" & G_objService.SB_FormatSQLNumber(cScoreNum4) & ","
        strSQL = strSQL & "ScoreNum5=" & G_objService.SB_FormatSQLNumber(cScoreNum5) & ","
        strSQL = strSQL & "MakingPresonNo='" & G_objService.SB_FormatSQLString(strMakingPresonNo) & "',"
        ' The date is written in quotes as yyyy-MM-dd HH:mm:ss, so the ClearData default becomes
        ' '1900-01-01 00:00:00'. Text values go through SB_FormatSQLString inside single quotes.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ScoreNote='" & G_objService.SB_FormatSQLString(strScoreNote) & "'"
        ' The current key field forms the Where condition, so the update targets whatever key the
        ' object holds when it is built.
        strSQL = strSQL & " Where TrkScoreID=" & lTrkScoreID
        GetUpdateSQL = strSQL
    End Function

    '生成insert SQL语句
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is omitted, so the database generates it and DB_GetInsertID returns it.
        ' The eleven column names and the eleven values below must stay in the same order.
        strSQL = "Insert Into TrkScore ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TrkTraceID,"
        strSQL = strSQL & "ScoreNum1,"
        strSQL = strSQL & "ScoreNum2,"
        strSQL = strSQL & "ScoreNum3,"
        strSQL = strSQL & "ScoreNum4,"
        strSQL = strSQL & "ScoreNum5,"
        strSQL = strSQL & "MakingPresonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ScoreNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cScoreNum1) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cScoreNum2) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cScoreNum3) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cScoreNum4) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cScoreNum5) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPresonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScoreNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' bCopy is ignored, so every call resets all fields the same way. Status New means the
        ' next SaveToDB inserts.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lTrkScoreID = -1 '托运评分ID
        lOrderBillID = -1 '来源订单ID
        lTrkCarBillID = -1 '运输单ID
        lTrkTraceID = -1 '运输跟踪ID
        cScoreNum1 = 0 '运费评分
        cScoreNum2 = 0 '服务水平评分
        cScoreNum3 = 0 '及时性评分
        cScoreNum4 = 0 '安全性评分
        cScoreNum5 = 0 '货损率评分
        strMakingPresonNo = "" '制单人编号
        ' This string becomes a Date through implicit conversion, which Option Strict Off allows.
        dtMakingDate = "1900-01-01" '制单日期时间
        strScoreNote = "" '评语
    End Sub

    '根据缺省条件设置新数据
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    '根据条件改变对象状态
    Private Sub ChangeObjStatus()
        ' Only Loaded moves to Changed. A new object stays New so SaveToDB still
        ' inserts.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
                '新建未存盘

            Case SysConst.SysObjStatusConstants.SysObjStatusChanged

            Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                ' Only Loaded changes here. New stays New so the save still inserts, and Changed
                ' needs no further step.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged

            ' This branch leaves Deleted as it is; only the ObjStatus setter, ClearData,
            ' LoadFromDB, CopyFromDB and Delete move the status away from that state.
            Case SysConst.SysObjStatusConstants.SysObjStatusDeleted
                '已经删除
        End Select
    End Sub

End Class
