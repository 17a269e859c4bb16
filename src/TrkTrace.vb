' Maps one row of the TrkTrace table onto an object and moves it to and from the database through
' G_objService. The property setters track edits by moving a Loaded object to Changed. SaveToDB
' reads that status to choose between the INSERT that GetInsertSQL builds and the UPDATE that
' GetUpdateSQL builds. LoadFromDB fills the fields from a SELECT by key, CopyFromDB detaches a
' stored row into an unsaved duplicate, and Delete removes a row and then resets the object. Every
' database method reads G_objService, which SetService assigns only when it is connected, and
' failures return False and append text to ErrorMessage.
Imports ADODB
Imports AWSysBase

''' <summary>
''' Each instance holds one trace record, and the private fields mirror the table's columns one to
''' one. Only TrkTraceID is left out of the insert and read back from DB_GetInsertID.
''' </summary>
Public Class TrkTrace
    Inherits SysBaseCargo

    ''' <summary>
    ''' Starts as New, becomes Loaded after a successful load or save, and otherwise moves to
    ''' Changed only through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants                '对象数据库交互状态
    ''' <summary>
    ''' Most failure paths append to this text instead of replacing it, so it grows across failed
    ''' calls until a caller assigns ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String                                       '最后一个错误信息
    ''' <summary>
    ''' Holds -1 while no row is attached. LoadFromDB and a successful insert set it, and
    ''' GetUpdateSQL uses it as the Where key.
    ''' </summary>
    Private lTrkTraceID As Integer                                      '主键索引
    Private lOrderBillID As Integer                                     '对应外部单号
    Private lTrkCarBillID As Integer                                    '对应外部单号
    Private strMakingWX As String                                       '动作人员微信号
    Private lCurrOBLStatus As Integer                                   '当时单号状态
    Private lCurrCBLStatus As Integer                                   '当时单号状态
    Private lTraceFromType As Integer                                   '状态改变来源
    Private strTraceAddress As String                                   '记录时地址
    Private strTraceNote As String                                      '备注
    Private cTrcLongitude As Decimal                                    '记录时定位经度
    Private cTrcLatitude As Decimal                                     '记录时定位纬度
    Private dtShowDate As Date                                          '系统显示时间
    Private dtMakingDate As Date                                        '制作时间(系统字段)
    Private strMakingPersonNo As String                                 '制作人
    Private lTraceVisType As Integer                                    '当时可见性
    Private lGPSFromType As Integer                                     '定位来源

    ''' <summary>
    ''' A new object starts as New with default values, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the given service is not connected, it returns False and keeps whatever service was
    ''' held before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting the status directly bypasses dirty tracking. For example, setting Loaded makes
    ''' SaveToDB skip pending edits.
    ''' </summary>
    Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read this after a False return. Assigning an empty string clears the text that later
    ''' failures will append to.
    ''' </summary>
    Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing the key is not counted as an edit, so it never triggers a write by itself. For
    ''' example, setting TrkTraceID = 42 and then calling LoadFromDB() with no argument selects the
    ''' row with TrkTraceID 42.
    ''' </summary>
    Property TrkTraceID() As Integer
        Get
            Return lTrkTraceID
        End Get
        Set(ByVal Value As Integer)
            lTrkTraceID = Value
        End Set
    End Property

    Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter follows this pattern: an equal value is ignored, so reassigning the
            ' same OrderBillID keeps a Loaded object Loaded and SaveToDB writes nothing.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrkCarBillID() As Integer
        Get
            Return lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingWX() As String
        Get
            Return strMakingWX
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning
            ' Nothing to an empty field is not counted as an edit.
            If strMakingWX <> Value Then
                strMakingWX = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CurrOBLStatus() As Integer
        Get
            Return lCurrOBLStatus
        End Get
        Set(ByVal Value As Integer)
            If lCurrOBLStatus <> Value Then
                lCurrOBLStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CurrCBLStatus() As Integer
        Get
            Return lCurrCBLStatus
        End Get
        Set(ByVal Value As Integer)
            If lCurrCBLStatus <> Value Then
                lCurrCBLStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TraceFromType() As Integer
        Get
            Return lTraceFromType
        End Get
        Set(ByVal Value As Integer)
            If lTraceFromType <> Value Then
                lTraceFromType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TraceAddress() As String
        Get
            Return strTraceAddress
        End Get
        Set(ByVal Value As String)
            If strTraceAddress <> Value Then
                strTraceAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TraceNote() As String
        Get
            Return strTraceNote
        End Get
        Set(ByVal Value As String)
            If strTraceNote <> Value Then
                strTraceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcLongitude() As Decimal
        Get
            Return cTrcLongitude
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is exact, so any change in the stored digits, however small,
            ' marks a Loaded object Changed.
            If cTrcLongitude <> Value Then
                cTrcLongitude = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrcLatitude() As Decimal
        Get
            Return cTrcLatitude
        End Get
        Set(ByVal Value As Decimal)
            If cTrcLatitude <> Value Then
                cTrcLatitude = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property ShowDate() As Date
        Get
            Return dtShowDate
        End Get
        Set(ByVal Value As Date)
            If dtShowDate <> Value Then
                dtShowDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' MakingDate is an ordinary editable column here. Nothing in this class stamps it on
            ' save, so the caller supplies the value that is written.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingPersonNo() As String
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

    Property TraceVisType() As Integer
        Get
            Return lTraceVisType
        End Get
        Set(ByVal Value As Integer)
            If lTraceVisType <> Value Then
                lTraceVisType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property GPSFromType() As Integer
        Get
            Return lGPSFromType
        End Get
        Set(ByVal Value As Integer)
            If lGPSFromType <> Value Then
                lGPSFromType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads row lKey and marks the object Loaded (unchanged). A negative key falls back to the
    ''' current TrkTraceID. If that is also negative, it returns False and leaves the data and
    ''' message untouched. Any other failure, including a missing row, clears all fields back to
    ''' new-object defaults.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bReturn As Boolean
        ' Example: LoadFromDB() on an object holding key 42 rereads row 42. On a fresh object the
        ' key stays -1, and the next line exits with the default False.
        If lKey < 0 Then lKey = lTrkTraceID
        If lKey < 0 Then Exit Function
        bReturn = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the private fields directly, so no setter runs and the object
            ' is not marked Changed during the load.
            If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler
            lTrkTraceID = lKey
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Setting Loaded only after the fields are filled lets SaveToDB treat the values just read
        ' as already stored.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Return bReturn
ErrorHandler:
        ' Clearing on failure avoids leaving a half-filled object. Afterwards TrkTraceID is -1 and
        ' the status is New.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. On success TrkTraceID is -1 and the status is
    ''' New, so the next SaveToDB inserts a new row with the same column values and a new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkTraceID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTrkTraceID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkTraceID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) = True Then
            lTrkTraceID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes according to ObjStatus. New inserts and Changed updates by TrkTraceID.
    ''' Loaded has nothing to write and returns True without touching the database. Any other
    ''' state fails. On success the object is Loaded again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strSql As String
        ' Without a connection, no SQL is built and the status stays as it was.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()
                    ' The insert reports the generated key. A value of zero or less counts as
                    ' failure, and the status stays New, so a retry inserts again.
                    lTrkTraceID = G_objService.DB_GetInsertID(strSql, False)
                    If lTrkTraceID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    ' The update rewrites every column from the fields and targets the row by
                    ' lTrkTraceID. That key must still be the one that was loaded or inserted, or
                    ' a different row is overwritten.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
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
        ' This is reached only through GoTo or a runtime error, because each successful branch
        ' returns first. The status is left unchanged, so the save can be retried.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes row lKey, defaulting to this object's key. On success it clears this object even
    ''' when lKey names another row. Example: an object holding row 3 that calls Delete(7) removes
    ''' row 7 and ends with TrkTraceID -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strSql As String
        If lKey < 0 Then lKey = lTrkTraceID
        If lKey < 0 Then
            Delete = False
            ' This path replaces ErrorMessage rather than appending to it, and it touches neither
            ' the data nor the status.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            strSql = "Delete From TrkTrace Where TrkTraceID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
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
        ' Runs only after a successful delete. The failure paths jump past it, so a failed delete
        ' keeps the fields and status.
        ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Selects the row by key and copies each column into its field, using SB_MyVal for numbers,
    ''' SB_MyTrim for text and DB_MyDate for dates. When no row matches, it returns False and leaves
    ''' the fields untouched.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkTrace Where TrkTraceID = " & lKey, False)
        ' EOF right after the query means no row has this key. The recordset is closed before
        ' returning.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lTrkTraceID = G_objService.SB_MyVal(rsData.Fields("TrkTraceID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").Value)
        strMakingWX = G_objService.SB_MyTrim(rsData.Fields("MakingWX").Value)
        lCurrOBLStatus = G_objService.SB_MyVal(rsData.Fields("CurrOBLStatus").Value)
        lCurrCBLStatus = G_objService.SB_MyVal(rsData.Fields("CurrCBLStatus").Value)
        lTraceFromType = G_objService.SB_MyVal(rsData.Fields("TraceFromType").Value)
        strTraceAddress = G_objService.SB_MyTrim(rsData.Fields("TraceAddress").Value)
        strTraceNote = G_objService.SB_MyTrim(rsData.Fields("TraceNote").Value)
        cTrcLongitude = G_objService.SB_MyVal(rsData.Fields("TrcLongitude").Value)
        cTrcLatitude = G_objService.SB_MyVal(rsData.Fields("TrcLatitude").Value)
        dtShowDate = G_objService.DB_MyDate(rsData.Fields("ShowDate").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        lTraceVisType = G_objService.SB_MyVal(rsData.Fields("TraceVisType").Value)
        lGPSFromType = G_objService.SB_MyVal(rsData.Fields("GPSFromType").Value)
        rsData.Close()
        Exit Function
ErrorHandler:
        ' The recordset is still Nothing if the query itself raised an error, hence the check
        ' before Close.
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds the full UPDATE from the current fields, not just the ones that changed. Numbers go
    ''' through SB_FormatSQLNumber, text goes through SB_FormatSQLString inside single quotes, and
    ''' dates are literal text in yyyy-MM-dd HH:mm:ss on a 24-hour clock.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update TrkTrace Set "
        strSql = strSql & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSql = strSql & "MakingWX='" & G_objService.SB_FormatSQLString(strMakingWX) & "',"
        strSql = strSql & "CurrOBLStatus=" & G_objService.SB_FormatSQLNumber(lCurrOBLStatus) & ","
        strSql = strSql & "CurrCBLStatus=" & G_objService.SB_FormatSQLNumber(lCurrCBLStatus) & ","
        strSql = strSql & "TraceFromType=" & G_objService.SB_FormatSQLNumber(lTraceFromType) & ","
        strSql = strSql & "TraceAddress='" & G_objService.SB_FormatSQLString(strTraceAddress) & "',"
        strSql = strSql & "TraceNote='" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
        strSql = strSql & "TrcLongitude=" & G_objService.SB_FormatSQLNumber(cTrcLongitude) & ","
        strSql = strSql & "TrcLatitude=" & G_objService.SB_FormatSQLNumber(cTrcLatitude) & ","
        strSql = strSql & "ShowDate='" & Format(dtShowDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "TraceVisType=" & G_objService.SB_FormatSQLNumber(lTraceVisType) & ","
        strSql = strSql & "GPSFromType=" & G_objService.SB_FormatSQLNumber(lGPSFromType) & ""
        ' The key is appended last and without formatting. With TrkTraceID at -1 the statement
        ' matches no row.
        strSql = strSql & " Where TrkTraceID=" & lTrkTraceID
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' TrkTraceID is left out of the column list, and SaveToDB reads the assigned key back through
    ''' DB_GetInsertID. Column names and values pair by position, so a new column must be added to
    ''' both lists at the same place.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into TrkTrace ("
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "TrkCarBillID,"
        strSql = strSql & "MakingWX,"
        strSql = strSql & "CurrOBLStatus,"
        strSql = strSql & "CurrCBLStatus,"
        strSql = strSql & "TraceFromType,"
        strSql = strSql & "TraceAddress,"
        strSql = strSql & "TraceNote,"
        strSql = strSql & "TrcLongitude,"
        strSql = strSql & "TrcLatitude,"
        strSql = strSql & "ShowDate,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "TraceVisType,"
        strSql = strSql & "GPSFromType"
        strSql = strSql & ") Values("
        strSql = strSql & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingWX) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lCurrOBLStatus) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lCurrCBLStatus) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTraceFromType) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTraceAddress) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(cTrcLongitude) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(cTrcLatitude) & ","
        strSql = strSql & "'" & Format(dtShowDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTraceVisType) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lGPSFromType) & ""
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Resets to the state of a fresh object: New, keys -1, numbers 0, strings empty and dates
    ''' 1900-01-01. The -1 keys are what the "&lt; 0" checks in LoadFromDB, CopyFromDB and Delete
    ''' read as no row.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status returns to New first, so values set afterwards through the properties are
        ' saved as an insert.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lTrkTraceID = -1
        lOrderBillID = -1
        lTrkCarBillID = -1
        strMakingWX = ""
        lCurrOBLStatus = 0
        lCurrCBLStatus = 0
        lTraceFromType = 0
        strTraceAddress = ""
        strTraceNote = ""
        cTrcLongitude = 0
        cTrcLatitude = 0
        dtShowDate = "1900-01-01"
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lTraceVisType = 0
        lGPSFromType = 0
    End Sub

    ''' <summary>
    ''' The constructor's only step, which makes a new object identical to a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Dirty tracking: only a loaded, unchanged row (Loaded) becomes Changed. New stays
    ''' new, so edits made before the first save still go out as an insert. Changed is already
    ''' dirty. Deleted is left alone, and SaveToDB rejects that state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

End Class
