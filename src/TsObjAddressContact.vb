' Holds one row of the TsObjAddressContact table in memory and moves it to and from the database
' through the service kept in G_objService. SetService must supply a connected SysServer before
' LoadFromDB, CopyFromDB, SaveToDB or Delete are used, since each of them calls that service. A
' status field decides what SaveToDB does: New rows are inserted, Changed rows are updated, and
' Loaded rows are left alone. Property setters keep this status current by calling ChangeObjStatus
' only when a value really differs. Failures add their text to an error string and return False
' instead of raising.
Imports AWSysBase

Public Class TsObjAddressContact
    Inherits SysBaseCargo

    ''' <summary>
    ''' Decides whether SaveToDB inserts, updates, skips or refuses. Most setters move it from
    ''' Loaded to Changed, and successful loads and saves set it back to Loaded.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Methods append to this text rather than replace it, so messages from several failed calls
    ''' pile up until a caller resets it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. -1 means the object is not tied to any row yet, which is how
    ''' ClearData and CopyFromDB leave it.
    ''' </summary>
    Private lTsObjAddressContactID As Integer
    Private lTsObjAddressID As Integer
    Private strContactNo As String
    Private strContactName As String
    Private strContactTel As String
    Private strContactMail As String
    Private strContactMobile As String
    Private lContactType As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer

    ''' <summary>
    ''' A new object starts as an empty New record, so SaveToDB on it would insert the ClearData
    ''' defaults.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. Otherwise the previously
    ''' stored service, if any, stays in place and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The setter writes the status directly and bypasses ChangeObjStatus, so a caller can force
    ''' any state. Setting Loaded on an edited object, for example, makes the next SaveToDB write
    ''' nothing.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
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
    ''' The setter lets a caller clear the accumulated text before a new operation, since the
    ''' methods only ever append to it.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing only the ID of a
    ''' Loaded object therefore leaves SaveToDB with nothing to write, and the ID is still used as
    ''' the WHERE key of the next update.
    ''' </summary>
    Public Property TsObjAddressContactID() As Integer
        Get
            TsObjAddressContactID = lTsObjAddressContactID
        End Get
        Set(ByVal lID As Integer)
            lTsObjAddressContactID = lID
        End Set
    End Property

    Public Property TsObjAddressID() As Integer
        Get
            TsObjAddressID = lTsObjAddressID
        End Get
        Set(ByVal lID As Integer)
            ' Setters compare before assigning, so only a real change marks the record. Setting
            ' TsObjAddressID to 7 when it already holds 7 keeps a Loaded object Loaded, while
            ' setting it to 8 makes it Changed.
            If lTsObjAddressID <> lID Then
                lTsObjAddressID = lID
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNo() As String
        Get
            ContactNo = strContactNo
        End Get
        Set(ByVal strValue As String)
            If strContactNo <> strValue Then
                strContactNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactName() As String
        Get
            ContactName = strContactName
        End Get
        Set(ByVal strValue As String)
            If strContactName <> strValue Then
                strContactName = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactTel() As String
        Get
            ContactTel = strContactTel
        End Get
        Set(ByVal strValue As String)
            If strContactTel <> strValue Then
                strContactTel = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactMail() As String
        Get
            ContactMail = strContactMail
        End Get
        Set(ByVal strValue As String)
            If strContactMail <> strValue Then
                strContactMail = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactMobile() As String
        Get
            ContactMobile = strContactMobile
        End Get
        Set(ByVal strValue As String)
            If strContactMobile <> strValue Then
                strContactMobile = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactType() As Integer
        Get
            ContactType = lContactType
        End Get
        Set(ByVal lID As Integer)
            If lContactType <> lID Then
                lContactType = lID
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by value, so assigning the same date and time again does not mark
            ' the record Changed.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strValue As String)
            If strMakingPersonNo <> strValue Then
                strMakingPersonNo = strValue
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

    ''' <summary>
    ''' A negative key falls back to the current ID. If that is also negative, as on a fresh object
    ''' with ID -1, the method returns False without touching any field or adding an error message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '描    述:从数据库读取基本情况数据
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lTsObjAddressContactID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' From here on the default result is False, so every jump to L1 returns failure.
        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails. Either
            ' way the object is cleared below.
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            ' Keeps the key the caller asked for as the object's ID, matching the ID just read
            ' from the row.
            lTsObjAddressContactID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes Loaded only after a successful load, so an immediate SaveToDB writes
        ' nothing.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded

        Exit Function
L1:
        ' On any failure the object is reset to an empty New record, so old field values never mix
        ' with a failed load.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads an existing row and then detaches it as a New record, so the next SaveToDB inserts a
    ''' duplicate of its values under a new ID. For example, after CopyFromDB(5) the ID is -1 and
    ''' the status is New, and SaveToDB then stores whatever ID the insert returns.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '描    述:从数据库拷贝基本情况数据
        If lKey < 0 Then
            lKey = lTsObjAddressContactID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' When the object already holds this key unchanged, it only switches to New and skips the
        ' reload. The ID goes to -1 as after a reload.
        If lKey = lTsObjAddressContactID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            '同一个对象不必重新加载
            lTsObjAddressContactID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' When the load fails, LoadFromDB has already reset the object to an empty New record and
        ' filled in the error text.
        If Not LoadFromDB(lKey) Then
            Return False
        End If
        '这是一个新纪录
        lTsObjAddressContactID = -1
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        Return True

    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True for Loaded objects too, so
    ''' callers can call it without checking whether anything changed.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '描    述:保存数据
        Dim strSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned key is stored before it is checked, so a failed insert
                    ' overwrites the ID. The status stays New, and a retry inserts again.
                    lTsObjAddressContactID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsObjAddressContactID > 0 Then
                        ' After an insert, later edits turn the status into Changed and produce an
                        ' UPDATE against the new ID.
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    ' Success leaves the status Loaded, so a second SaveToDB without further edits
                    ' writes nothing.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' A Loaded object is treated as already saved and nothing is written. A setter that
                ' changes a value turns Loaded into Changed, so edits are saved.
                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                ' Any other status, such as Deleted, is refused.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current ID. On success the current
    ''' object is always cleared to an empty New record, even when the key named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lTsObjAddressContactID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so it is appended as a bare number.
            strSQL = "Delete From TsObjAddressContact" & " Where TsObjAddressContactID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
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

        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row with the given key into the fields. No match gives False with the recordset
    ''' closed and the fields untouched. The result is set to True before the columns are read, so
    ''' an error while reading a column still returns False through L0.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From TsObjAddressContact" & " Where TsObjAddressContactID = " & lKey, False)
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column goes through the service helpers: SB_MyVal for integers, SB_MyTrim for text
        ' and DB_MyDate for the date. Null column values are handled by those helpers, not here.
        lTsObjAddressContactID = G_objService.SB_MyVal(rsTemp.Fields("TsObjAddressContactID").Value)
        lTsObjAddressID = G_objService.SB_MyVal(rsTemp.Fields("TsObjAddressID").Value)
        strContactNo = G_objService.SB_MyTrim(rsTemp.Fields("ContactNo").Value)
        strContactName = G_objService.SB_MyTrim(rsTemp.Fields("ContactName").Value)
        strContactTel = G_objService.SB_MyTrim(rsTemp.Fields("ContactTel").Value)
        strContactMail = G_objService.SB_MyTrim(rsTemp.Fields("ContactMail").Value)
        strContactMobile = G_objService.SB_MyTrim(rsTemp.Fields("ContactMobile").Value)
        lContactType = G_objService.SB_MyVal(rsTemp.Fields("ContactType").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        rsTemp.Close()
        Exit Function
L0:
        ' The recordset may be Nothing if the select itself failed, so it is closed only when it
        ' exists.
        If Not rsTemp Is Nothing Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every column from the fields, numbers included, each inside
    ''' single quotes, and targets the row by the current ID. With ID 12 the statement ends in Where
    ''' TsObjAddressContactID=12.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update " & "TsObjAddressContact" & " Set "
        strSQL = strSQL & "TsObjAddressContactID='" & G_objService.SB_FormatSQLString(lTsObjAddressContactID) & "',"
        strSQL = strSQL & "TsObjAddressID='" & G_objService.SB_FormatSQLNumber(lTsObjAddressID) & "',"
        strSQL = strSQL & "ContactNo='" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSQL = strSQL & "ContactName='" & G_objService.SB_FormatSQLString(strContactName) & "',"
        strSQL = strSQL & "ContactTel='" & G_objService.SB_FormatSQLString(strContactTel) & "',"
        strSQL = strSQL & "ContactMail='" & G_objService.SB_FormatSQLString(strContactMail) & "',"
        strSQL = strSQL & "ContactMobile='" & G_objService.SB_FormatSQLString(strContactMobile) & "',"
        strSQL = strSQL & "ContactType='" & G_objService.SB_FormatSQLNumber(lContactType) & "',"
        ' The date is written as text in the form 2020-05-01 14:30:00 rather than through a format
        ' helper, so the database must accept that form.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ValidFlag='" & G_objService.SB_FormatSQLNumber(lValidFlag) & "',"
        strSQL = strSQL & "DeleteFlag='" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & "'"
        strSQL = strSQL & " Where " & "TsObjAddressContactID=" & lTsObjAddressContactID

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT that leaves out TsObjAddressContactID so the database assigns the key,
    ''' which SaveToDB then gets back from DB_GetInsertID. The column list and the value list are
    ''' built in the same order, so adding a column means adding it to both at the same position.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        Dim strSQLFields As String = ""
        Dim strSQLValues As String = ""

        strSQL = "Insert Into " & "TsObjAddressContact" & " ("
        strSQLFields = strSQLFields & "TsObjAddressID,"
        strSQLFields = strSQLFields & "ContactNo,"
        strSQLFields = strSQLFields & "ContactName,"
        strSQLFields = strSQLFields & "ContactTel,"
        strSQLFields = strSQLFields & "ContactMail,"
        strSQLFields = strSQLFields & "ContactMobile,"
        strSQLFields = strSQLFields & "ContactType,"
        strSQLFields = strSQLFields & "MakingDate,"
        strSQLFields = strSQLFields & "MakingPersonNo,"
        strSQLFields = strSQLFields & "ValidFlag,"
        strSQLFields = strSQLFields & "DeleteFlag"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLNumber(lTsObjAddressID) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strContactName) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strContactTel) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strContactMail) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strContactMobile) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLNumber(lContactType) & "',"
        strSQLValues = strSQLValues & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLNumber(lValidFlag) & "',"
        strSQLValues = strSQLValues & "'" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & "'"
        strSQL = strSQL & strSQLFields & ") Values(" & strSQLValues & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' These defaults define an empty New record. An ID of -1 is what LoadFromDB, CopyFromDB and
    ''' Delete treat as having no key.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lTsObjAddressContactID = -1
        lTsObjAddressID = -1
        strContactNo = ""
        strContactName = ""
        strContactTel = ""
        strContactMail = ""
        strContactMobile = ""
        lContactType = -1
        strMakingPersonNo = ""
        ' The text is converted to a Date on assignment. A New record keeps this date in the
        ' insert unless MakingDate is set first.
        dtMakingDate = "1900-01-01"
        ' A New record is inserted with ValidFlag 1 and DeleteFlag -1 unless these properties are
        ' changed before SaveToDB.
        lValidFlag = 1
        lDeleteFlag = -1
    End Sub

    ''' <summary>
    ''' Gives the constructor the same empty state that ClearData restores after a failed load or a
    ''' delete.
    ''' </summary>
    Private Sub SetDefaultNew()
        '描    述:拷贝缺省设置
        '说    明:对象的方法
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. A New record stays New so it is still inserted, and a Deleted
    ''' record keeps its status.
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
