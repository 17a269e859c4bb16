''' <summary>
''' One row of the TrkPallet table. The status tracks whether the row must be inserted (New),
''' updated (Changed) or left alone (Loaded) on the next save.
''' </summary>
Public Class TrkPallet
    Inherits AWSysBase.SysBaseCargo
    ''' <summary>
    ''' Status that SaveToDB uses to choose between insert, update and no write. It is changed by
    ''' ChangeObjStatus, LoadFromDB, CopyFromDB, SaveToDB, Delete and ClearData, and the ObjStatus
    ''' setter can overwrite it directly.
    ''' </summary>
    Private lObjStatus As AWSysBase.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append Err.Description to whatever this already holds. None of the methods
    ''' shown reset it, so text from an earlier failed call stays unless a caller clears it through
    ''' ErrorMessage first.
    ''' </summary>
    Private strErrorMsg As String '错误信息
    ''' <summary>
    ''' Primary key of the row; -1 means no row yet. It is the default key for LoadFromDB,
    ''' CopyFromDB and Delete, and the WHERE key in GetUpdateSQL. It is never sent in GetInsertSQL,
    ''' because SaveToDB takes the value returned by DB_GetInsertID.
    ''' </summary>
    Private lTrkPalletID As Integer
    Private lOrderBillID As Integer
    Private strPalletFlowCode As String
    Private strPalletCode As String
    Private strPalletBarCode As String
    Private strLocationNo As String
    ''' <summary>
    ''' The three quantities are Decimal, so change detection in their setters compares exact
    ''' values: 1.0 and 1.00 are equal and do not mark the record changed.
    ''' </summary>
    Private cPalletPcsQty As Decimal
    Private cPalletWTQty As Decimal
    Private cPalletVolQty As Decimal
    Private strPalletCargoNos As String
    Private strPalletCargoNames As String
    Private lOverFlag As Integer
    ''' <summary>
    ''' Each date defaults to 1900-01-01 through ClearData. That value is still written to the
    ''' database as a real date by GetInsertSQL and GetUpdateSQL.
    ''' </summary>
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lCheckFlag As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    ''' <summary>
    ''' A new object starts as New with ID -1, so saving it inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' G_objService is the connection that every database method here uses. It is replaced only
    ''' when the offered service reports DB_IsConnect; on False, any service already assigned is
    ''' kept.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the status directly and bypasses ChangeObjStatus. A caller can force
    ''' Changed to get an UPDATE on the next SaveToDB, or Loaded to skip the write entirely.
    ''' </summary>
    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As AWSysBase.SysConst.SysObjStatusConstants)
            ' Assigning unconditionally would leave the same result; the comparison only skips a
            ' redundant write.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the data setters, this one never calls ChangeObjStatus. Setting a new ID on a Changed
    ''' record makes the next update target that other row.
    ''' </summary>
    Public Property TrkPalletID() As Integer
        Get
            TrkPalletID = lTrkPalletID
        End Get
        Set(ByVal Value As Integer)
            lTrkPalletID = Value
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' A setter marks the record changed only when the value really differs, so assigning
            ' the same value again keeps it Loaded.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletFlowCode() As String
        Get
            PalletFlowCode = strPalletFlowCode
        End Get
        Set(ByVal Value As String)
            ' With the VB string operator, Nothing and "" compare equal. Assigning Nothing to a
            ' field that holds "" therefore neither stores Nothing nor marks the record changed.
            If strPalletFlowCode <> Value Then
                strPalletFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletCode() As String
        Get
            PalletCode = strPalletCode
        End Get
        Set(ByVal Value As String)
            If strPalletCode <> Value Then
                strPalletCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletBarCode() As String
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set(ByVal Value As String)
            If strPalletBarCode <> Value Then
                strPalletBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletPcsQty() As Decimal
        Get
            PalletPcsQty = cPalletPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletPcsQty <> Value Then
                cPalletPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletWTQty() As Decimal
        Get
            PalletWTQty = cPalletWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletWTQty <> Value Then
                cPalletWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletVolQty() As Decimal
        Get
            PalletVolQty = cPalletVolQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletVolQty <> Value Then
                cPalletVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletCargoNos() As String
        Get
            PalletCargoNos = strPalletCargoNos
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNos <> Value Then
                strPalletCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletCargoNames() As String
        Get
            PalletCargoNames = strPalletCargoNames
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNames <> Value Then
                strPalletCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates compare by exact value including time. Assigning 2024-01-01 00:00:01 over 2024-01-01
    ''' 00:00:00 counts as a change.
    ''' </summary>
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads the row for lKey, or for the current ID when lKey is omitted. Any failure clears every
    ''' field and resets the status to New, so no half-loaded record is kept.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' An omitted key (-1) means reload the current row. On a New record the ID is also -1, so
        ' the second test returns False without touching the fields or the error message.
        If lKey < 0 Then lKey = lTrkPalletID
        If lKey < 0 Then Return False
        LoadFromDB = False
        ' Under On Error GoTo L1, any runtime error in this block, including one raised by the
        ' service, also ends at L1 and clears the object.
        If G_objService.DB_IsConnect Then
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            ' Sets the ID to the requested key whatever LoadDataFromDB read back from the
            ' TrkPalletID column.
            lTrkPalletID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Status becomes Loaded only after the read succeeds. LoadDataFromDB writes the fields
        ' directly, so loading never marks the record as changed.
        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:
        ' Clearing happens on every failure, even when the object was Loaded before. A failed
        ' reload therefore discards current values and unsaved edits, and leaves ID -1 with status
        ' New.
        Call ClearData()
        ' When L1 is reached by GoTo rather than by a runtime error, Err.Description is empty, so
        ' only the message set just before is kept. When LoadDataFromDB finds no row, even that is
        ' empty.
        strErrorMsg = strErrorMsg & Err.Description
        Return False
    End Function
    ''' <summary>
    ''' Turns this object into an unsaved duplicate of row lKey: the fields hold that row's data,
    ''' the ID is -1 and the status is New, so the next SaveToDB inserts a new row. For example,
    ''' after LoadFromDB(12), CopyFromDB() keeps the fields, sets ID -1 and New, and SaveToDB then
    ''' stores the copy under whatever ID DB_GetInsertID returns.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkPalletID
        ' A negative key after defaulting returns False without setting an error message.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTrkPalletID And lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkPalletID = -1
            lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            lTrkPalletID = -1
            lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' What is written depends on the status: New inserts, Changed updates, and Loaded writes nothing.
    ''' Any other status, DELETE included, is an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Dim strSql As String
            Select Case lObjStatus
                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()
                    ' The returned value is stored as the ID before it is checked, so on failure
                    ' lTrkPalletID holds that value while the status stays New.
                    lTrkPalletID = G_objService.DB_GetInsertID(strSql, False)
                    ' Only a positive ID counts as a successful insert; zero or a negative value
                    ' is reported as an insert error.
                    If lTrkPalletID > 0 Then
                        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                        GoTo L0
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSql = GetUpdateSQL()
                    ' DB_ExecUpdateSQL's Boolean result is the only success test; on True the
                    ' record returns to Loaded so an immediate second save writes nothing.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                        GoTo L0
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    'save nothing
                    SaveToDB = True
                    GoTo L0
                ' Reached for Deleted and any other status value; the error message is set and
                ' SaveToDB returns False.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
' Success paths jump here having already set SaveToDB to True, so the shared exit leaves that
' result.
L0:
        Exit Function
L2:
        ' Error text accumulates: the status-specific message followed by any runtime error
        ' description.
        strErrorMsg = strErrorMsg & Err.Description
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除数据库中的某一对象
        '不管对象处于什么状态

        On Error GoTo L1

        ' As in LoadFromDB, -1 means use the current ID. A New record with no explicit key sets an
        ' error message and returns before any database call.
        If lKey < 0 Then lKey = lTrkPalletID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The key is an Integer, so its decimal text is appended directly with no quoting or
            ' formatting call.
            strSQL = "Delete From TrkPallet Where TrkPalletID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' This status is replaced by New in ClearData below.
                lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusDeleted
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
        ' ClearData sets status back to New and the ID to -1, so after a successful delete the
        ' object is a blank new record, not Deleted.
        Call ClearData()
        Exit Function
L1:
        ' On failure the object keeps its fields and status; only the error message grows.
        strErrorMsg = strErrorMsg & Err.Description
        Return False
    End Function
    ''' <summary>
    ''' Fills every field from row lKey. It returns False with fields untouched when no row matches,
    ''' and True after all 19 columns are read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsObj As ADODB.Recordset
        ' Selects all columns, then reads them by name below, so column order in the table does
        ' not matter but every named column must exist.
        rsObj = G_objService.DB_ExecSelectSQL("Select * From TrkPallet Where TrkPalletID = " & lKey, False)
        ' An empty result closes the recordset and returns False without an error message;
        ' LoadFromDB then clears the object.
        If rsObj.EOF Then
            LoadDataFromDB = False
            rsObj.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Fields are assigned directly, not through the properties, so ChangeObjStatus is never
        ' called during a load. Numeric columns pass through SB_MyVal and text columns through
        ' SB_MyTrim.
        lTrkPalletID = G_objService.SB_MyVal(rsObj.Fields("TrkPalletID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsObj.Fields("OrderBillID").Value)
        strPalletFlowCode = G_objService.SB_MyTrim(rsObj.Fields("PalletFlowCode").Value)
        strPalletCode = G_objService.SB_MyTrim(rsObj.Fields("PalletCode").Value)
        strPalletBarCode = G_objService.SB_MyTrim(rsObj.Fields("PalletBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(rsObj.Fields("LocationNo").Value)
        cPalletPcsQty = G_objService.SB_MyVal(rsObj.Fields("PalletPcsQty").Value)
        cPalletWTQty = G_objService.SB_MyVal(rsObj.Fields("PalletWTQty").Value)
        cPalletVolQty = G_objService.SB_MyVal(rsObj.Fields("PalletVolQty").Value)
        strPalletCargoNos = G_objService.SB_MyTrim(rsObj.Fields("PalletCargoNos").Value)
        strPalletCargoNames = G_objService.SB_MyTrim(rsObj.Fields("PalletCargoNames").Value)
        lOverFlag = G_objService.SB_MyVal(rsObj.Fields("OverFlag").Value)
        ' Date columns pass through DB_MyDate before assignment.
        dtOverDate = G_objService.DB_MyDate(rsObj.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsObj.Fields("OverPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsObj.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsObj.Fields("MakingPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rsObj.Fields("CheckFlag").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsObj.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(rsObj.Fields("CheckDate").Value)
        rsObj.Close()
        Exit Function
L0:
        ' rsObj stays Nothing if the error came from DB_ExecSelectSQL itself, hence the check
        ' before closing.
        If Not rsObj Is Nothing Then rsObj.Close()
        strErrorMsg = strErrorMsg & Err.Description
        Return False
    End Function
    ''' <summary>
    ''' Writes all 18 data columns on every update, not just the ones whose setters fired, keyed on
    ''' the current lTrkPalletID. Numbers go unquoted through SB_FormatSQLNumber; text goes inside
    ''' single quotes through SB_FormatSQLString.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update TrkPallet Set "
        strSql = strSql & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & "PalletFlowCode='" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSql = strSql & "PalletCode='" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSql = strSql & "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSql = strSql & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSql = strSql & "PalletPcsQty=" & G_objService.SB_FormatSQLNumber(cPalletPcsQty) & ","
        strSql = strSql & "PalletWTQty=" & G_objService.SB_FormatSQLNumber(cPalletWTQty) & ","
        strSql = strSql & "PalletVolQty=" & G_objService.SB_FormatSQLNumber(cPalletVolQty) & ","
        strSql = strSql & "PalletCargoNos='" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSql = strSql & "PalletCargoNames='" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSql = strSql & "OverFlag=" & G_objService.SB_FormatSQLNumber(lOverFlag) & ","
        ' Dates are formatted as quoted text. The cleared default 1900-01-01 becomes '1900-01-01
        ' 00:00:00', so a blank date is stored as that value rather than NULL.
        strSql = strSql & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "CheckFlag=" & G_objService.SB_FormatSQLNumber(lCheckFlag) & ","
        strSql = strSql & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        ' The last assignment has no trailing comma, so the WHERE clause that follows starts
        ' cleanly.
        strSql = strSql & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSql = strSql & " Where TrkPalletID=" & lTrkPalletID
        GetUpdateSQL = strSql
    End Function
    ''' <summary>
    ''' Column names and values are listed in the same order, 18 each, with TrkPalletID left out.
    ''' Adding a column means changing both lists here, GetUpdateSQL, LoadDataFromDB, ClearData and
    ''' a field with its property.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into TrkPallet ("
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "PalletFlowCode,"
        strSql = strSql & "PalletCode,"
        strSql = strSql & "PalletBarCode,"
        strSql = strSql & "LocationNo,"
        strSql = strSql & "PalletPcsQty,"
        strSql = strSql & "PalletWTQty,"
        strSql = strSql & "PalletVolQty,"
        strSql = strSql & "PalletCargoNos,"
        strSql = strSql & "PalletCargoNames,"
        strSql = strSql & "OverFlag,"
        strSql = strSql & "OverDate,"
        strSql = strSql & "OverPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "CheckFlag,"
        strSql = strSql & "CheckPersonNo,"
        strSql = strSql & "CheckDate"
        ' The values below must stay position-aligned with the column list above; a mismatch would
        ' put data in the wrong columns or fail the insert.
        strSql = strSql & ") Values("
        strSql = strSql & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(cPalletPcsQty) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(cPalletWTQty) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(cPalletVolQty) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lOverFlag) & ","
        strSql = strSql & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lCheckFlag) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        ' Final value, with no trailing comma before the closing parenthesis.
        strSql = strSql & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function
    ''' <summary>
    ''' Resets the object to a blank New record: IDs -1, quantities and flags 0, text empty, dates
    ''' 1900-01-01.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status goes to New first, so a cleared object is always inserted, never updated, on the
        ' next SaveToDB.
        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
        lTrkPalletID = -1
        ' The order-bill reference is reset to -1 like the ID, while the flags and quantities are
        ' reset to 0.
        lOrderBillID = -1
        strPalletFlowCode = ""
        strPalletCode = ""
        strPalletBarCode = ""
        strLocationNo = ""
        cPalletPcsQty = 0
        cPalletWTQty = 0
        cPalletVolQty = 0
        strPalletCargoNos = ""
        strPalletCargoNames = ""
        lOverFlag = 0
        ' CDate parses the yyyy-MM-dd literal to midnight of 1 January 1900; the two other dates
        ' get the same value.
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")
    End Sub
    ''' <summary>
    ''' The constructor's default state is exactly the cleared state, so a fresh object and a
    ''' cleared one are indistinguishable.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Loaded moves to Changed. A New record stays New so SaveToDB still inserts it, and Changed
    ''' or DELETE are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                ' Only this branch changes anything; the other branches exist so that every status
                ' is handled explicitly and leave the status as it is.
                lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
End Class
