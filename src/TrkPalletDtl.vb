' Maps one row of the TrkPalletDtl table onto an object that tracks whether it is New, Loaded,
' Changed or Deleted, and uses that state to choose between an insert and an update when saving. A
' caller first hands a connected service to SetService, then loads by key, edits properties and
' saves. Property setters move a Loaded object to Changed through ChangeObjStatus, and SaveToDB
' turns New into an insert and Changed into an update that writes every column. CopyFromDB reads a
' row and detaches it so the next save writes a new row, and Delete removes a row by key and
' resets the fields. Most failures return False and append text to ErrorMessage instead of
' raising.
Option Strict Off
Option Explicit On
Imports AWSysBase
Public Class TrkPalletDtl
    Inherits SysBaseCargo

    '对象状态
    Dim lObjStatus As SysConst.SysObjStatusConstants
    '错误信息  
    Dim strErrorMsg As String

    ''' <summary>
    ''' Holds -1 while the object has no database row, for example after ClearData or a copy, and
    ''' holds the value from DB_GetInsertID after an insert. LoadFromDB, CopyFromDB and Delete fall
    ''' back to it when they are called without a key.
    ''' </summary>
    Dim lTrkPalletDtlID As Integer '货物明细ID
    ''' <summary>
    ''' ClearData sets this ID and the next one to -1 rather than 0, and GetInsertSQL passes on
    ''' whatever they hold, so an object saved without setting them sends -1 for both columns.
    ''' </summary>
    Dim lTrkPalletID As Integer '货盘打包ID
    Dim lTrkCargoItemID As Integer '货物项目ID
    Dim cPalletDtlQty As Decimal '子货物托盘数量
    Dim cPalletDtlPkgQty As Decimal '件数
    Dim lPalletDtlStatus As Integer '托盘状态
    Dim strPalletDtlCode As String '子货物编码（内部码）
    Dim dtMakingDate As Date '制单日期
    Dim strMakingPersonNo As String '制单人编号

    '初始化类
    Public Sub New()
        ' A new object starts in the cleared state, with status New and key -1, so calling
        ' SaveToDB on a fresh object inserts.
        Call SetDefaultNew()
    End Sub

    '设置DB联接
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        ' The service is stored only when it reports a live connection. On False, G_objService
        ' keeps whatever it held before, and the database methods go on using that.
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
            ' Assigning the status here skips ChangeObjStatus, so a caller can force New to get an
            ' insert, or Deleted to make SaveToDB refuse.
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
            ' The methods below only append to this text and never reset it, so unless a caller
            ' clears it here, messages from earlier failures stay in front of new ones.
            strErrorMsg = value
        End Set
    End Property

    '货物明细ID
    Public Property TrkPalletDtlID() As Integer
        Get
            TrkPalletDtlID = lTrkPalletDtlID
        End Get
        Set(ByVal value As Integer)
            ' The key is not tracked by ChangeObjStatus, yet GetUpdateSQL puts it in the Where
            ' clause. Changing it on a Changed object sends the next update to the row with
            ' the new key.
            lTrkPalletDtlID = value
        End Set
    End Property

    '货盘打包ID
    Public Property TrkPalletID() As Integer
        Get
            TrkPalletID = lTrkPalletID
        End Get
        Set(ByVal value As Integer)
            ' Each tracked setter compares before assigning, so writing the current value leaves a
            ' Loaded object Loaded and SaveToDB then skips the database. For example, setting
            ' PalletDtlQty to 5 when it already holds 5 changes nothing.
            If lTrkPalletID <> value Then
                lTrkPalletID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '货物项目ID
    Public Property TrkCargoItemID() As Integer
        Get
            TrkCargoItemID = lTrkCargoItemID
        End Get
        Set(ByVal value As Integer)
            If lTrkCargoItemID <> value Then
                lTrkCargoItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '子货物托盘数量
    Public Property PalletDtlQty() As Decimal
        Get
            PalletDtlQty = cPalletDtlQty
        End Get
        Set(ByVal value As Decimal)
            If cPalletDtlQty <> value Then
                cPalletDtlQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '件数
    Public Property PalletDtlPkgQty() As Decimal
        Get
            PalletDtlPkgQty = cPalletDtlPkgQty
        End Get
        Set(ByVal value As Decimal)
            If cPalletDtlPkgQty <> value Then
                cPalletDtlPkgQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '托盘状态
    Public Property PalletDtlStatus() As Integer
        Get
            PalletDtlStatus = lPalletDtlStatus
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlStatus <> value Then
                lPalletDtlStatus = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '子货物编码（内部码）
    Public Property PalletDtlCode() As String
        Get
            PalletDtlCode = strPalletDtlCode
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning
            ' Nothing to an empty code neither stores Nothing nor marks the object changed.
            If strPalletDtlCode <> value Then
                strPalletDtlCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期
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

    '制单人编号
    Public Property MakingPersonNo() As String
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

    '从数据库中装入数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadFromDB_Err
        ' A negative argument, including the default -1, means the current key is used. If that
        ' key is also negative, the method returns False without touching the fields or the error
        ' text.
        If lKey < 0 Then lKey = lTrkPalletDtlID
        If lKey < 0 Then Return False
        '联接数据库
        LoadFromDB = False
        ' If G_objService was never set, this call raises an error. On Error sends it to the label
        ' like any other failure, so the object is cleared.
        If G_objService.DB_IsConnect() Then
            '装入数据
            If LoadDataFromDB(lKey) = False Then GoTo LoadFromDB_Err
            '设置主键
            lTrkPalletDtlID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Only the success path reaches this line; every failure jumps past it to the label.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
LoadFromDB_Err:
        ' LoadDataFromDB fills the fields one at a time, so a failure partway through would leave
        ' old and new values mixed. Clearing resets all of them, sets the key to -1 and the status
        ' to New.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '拷贝数据从另一个对象
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With no argument the object copies its own row; with another key it replaces its
        ' contents with that row. If the load fails, LoadFromDB has already cleared the object, so
        ' a failed copy leaves an empty New object instead of the previous contents.
        If lKey < 0 Then lKey = lTrkPalletDtlID
        ' An object in Changed state with the same key takes the reload branch below, so its
        ' unsaved edits are replaced by the stored row before it becomes a copy.
        CopyFromDB = False
        ' When there is no usable key, the method returns False without writing ErrorMessage.
        If lKey < 0 Then
            '没有数据
            CopyFromDB = False
        ElseIf lKey = lTrkPalletDtlID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            '主键相同，并处在已存盘状态，则直接作为新对象
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            ' The fields already match the saved row, so nothing is reloaded. The key goes to -1
            ' until SaveToDB stores the new insert ID, and the next save inserts a second row.
            lTrkPalletDtlID = -1
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            '从数据库中读取新的数据
            lTrkPalletDtlID = -1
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
        ' On success, Exit Function below skips the error label; every failure branch reaches that
        ' label through GoTo.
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
                    lTrkPalletDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkPalletDtlID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    '更新
                    strSQL = Me.GetUpdateSQL()
                    ' Only a True result returns the object to Loaded. On False it stays Changed,
                    ' so a later SaveToDB sends the same full update again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If

                ' A loaded object with no edits saves as a no-op and still reports success.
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
        ' Delete accepts any key, yet on success it also clears this object, even when the row it
        ' removed was not the one this object holds.
        If lKey < 0 Then lKey = lTrkPalletDtlID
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
            ' The key is an Integer, so concatenating it places a plain number in the statement.
            strSQL = "Delete From TrkPalletDtl Where TrkPalletDtlID= " & lKey
            ' On False the method jumps to the label without clearing, so the object keeps its
            ' fields and status.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets the status to New again and the key to -1, so calling
                ' SaveToDB on this same object afterwards would insert its default values as a new
                ' row.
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
        ' Select * returns every column, and the assignments below pick columns by name, so a
        ' missing or renamed column raises an error that lands at the label.
        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkPalletDtl Where TrkPalletDtlID = " & lKey, False)
        ' EOF on the fresh recordset means no row has this key. The method returns False without
        ' setting ErrorMessage, so LoadFromDB's message holds only what ErrorToString adds.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim. With Option
        ' Strict Off, the results convert implicitly to the Integer, Decimal or String field.
        lTrkPalletDtlID = G_objService.SB_MyVal(rsData.Fields("TrkPalletDtlID").Value) '货物明细ID
        lTrkPalletID = G_objService.SB_MyVal(rsData.Fields("TrkPalletID").Value) '货盘打包ID
        lTrkCargoItemID = G_objService.SB_MyVal(rsData.Fields("TrkCargoItemID").Value) '货物项目ID
        cPalletDtlQty = G_objService.SB_MyVal(rsData.Fields("PalletDtlQty").Value) '子货物托盘数量
        cPalletDtlPkgQty = G_objService.SB_MyVal(rsData.Fields("PalletDtlPkgQty").Value) '件数
        lPalletDtlStatus = G_objService.SB_MyVal(rsData.Fields("PalletDtlStatus").Value) '托盘状态
        strPalletDtlCode = G_objService.SB_MyTrim(rsData.Fields("PalletDtlCode").Value) '子货物编码（内部码）
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value) '制单日期
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value) '制单人编号
        rsData.Close()
        Exit Function
LoadDataFromDB_Err:
        ' rsData is still Nothing if DB_ExecSelectSQL itself failed, which is why the close is
        ' guarded.
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '生成Update SQL语句
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every non-key column is written, not only the changed ones, so any field value held in
        ' this object overwrites the stored value.
        strSQL = "Update TrkPalletDtl Set "
        strSQL = strSQL & "TrkPalletID=" & G_objService.SB_FormatSQLNumber(lTrkPalletID) & ","
        strSQL = strSQL & "TrkCargoItemID=" & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & "PalletDtlQty=" & G_objService.SB_FormatSQLNumber(cPalletDtlQty) & ","
        strSQL = strSQL & "PalletDtlPkgQty=" & G_objService.SB_FormatSQLNumber(cPalletDtlPkgQty) & ","
        strSQL = strSQL & "PalletDtlStatus=" & G_objService.SB_FormatSQLNumber(lPalletDtlStatus) & ","
        ' Text goes through SB_FormatSQLString inside single quotes, and the date is formatted as
        ' yyyy-MM-dd HH:mm:ss. The default date from ClearData is therefore written as '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "PalletDtlCode='" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & " Where TrkPalletDtlID=" & lTrkPalletDtlID
        GetUpdateSQL = strSQL
    End Function

    '生成insert SQL语句
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is left out, so the database supplies it and DB_GetInsertID returns it.
        ' The eight column names and the eight values below must stay in the same order.
        strSQL = "Insert Into TrkPalletDtl ("
        strSQL = strSQL & "TrkPalletID,"
        strSQL = strSQL & "TrkCargoItemID,"
        strSQL = strSQL & "PalletDtlQty,"
        strSQL = strSQL & "PalletDtlPkgQty,"
        strSQL = strSQL & "PalletDtlStatus,"
        strSQL = strSQL & "PalletDtlCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkPalletID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cPalletDtlQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cPalletDtlPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lPalletDtlStatus) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' bCopy is not read, so every call resets the same way. The status goes to New so the next
        ' SaveToDB inserts.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lTrkPalletDtlID = -1 '货物明细ID
        lTrkPalletID = -1 '货盘打包ID
        lTrkCargoItemID = -1 '货物项目ID
        cPalletDtlQty = 0 '子货物托盘数量
        cPalletDtlPkgQty = 0 '件数
        lPalletDtlStatus = 0 '托盘状态
        strPalletDtlCode = "" '子货物编码（内部码）
        ' Option Strict Off lets this string convert implicitly to a Date.
        dtMakingDate = "1900-01-01" '制单日期
        strMakingPersonNo = "" '制单人编号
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
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged

            ' Nothing here moves an object out of Deleted; only the ObjStatus setter, ClearData,
            ' LoadFromDB, CopyFromDB and Delete change the status from that state.
            Case SysConst.SysObjStatusConstants.SysObjStatusDeleted
                '已经删除
        End Select
    End Sub

End Class
