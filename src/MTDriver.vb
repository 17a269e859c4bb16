' Maps one row of the MTDriver table onto an object that tracks whether it is new, loaded or
' edited, and reads and writes that row through the service held in G_objService. SetService
' assigns that service, but only when it reports a live connection. LoadFromDB fills the fields
' through LoadDataFromDB and marks the object loaded. Property setters then move a loaded object
' to changed, and SaveToDB chooses an INSERT or UPDATE from that status. CopyFromDB and Delete use
' the same key-defaulting rule, and ClearData puts the object back into a blank new state after
' construction, failed loads and deletes.
Option Strict Off
Option Explicit On

Imports AWSysBase

Public Class MTDriver
    Inherits SysBaseCargo

    ''' <summary>
    ''' Persistence state that decides what SaveToDB does: New inserts, Changed updates and Loaded
    ''' writes nothing. It is changed by the load, copy, save and delete methods, by ClearData, by
    ''' ChangeObjStatus and through the ObjStatus property.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The DB methods overwrite this with a fixed message and then append ErrorToString() in their
    ''' error labels. ClearData never resets it, so text can build up across calls until a caller
    ''' assigns ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' One field per MTDriver column. LoadDataFromDB, GetInsertSQL, GetUpdateSQL and ClearData each
    ''' touch every one of them, so a new column has to be added in all four places.
    ''' </summary>
    Private strDriverNo As String
    Private strDriverNameC As String
    Private strDriverNameE As String
    Private lValidFlag As Integer
    Private strRemberCode As String
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strSectionNo As String
    Private strDepartmentNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String
    Private strEmployeeNo As String
    Private strObjectNo As String
    Private strIDCode As String
    Private strMobile As String
    Private strAddress As String
    Private strEMail As String
    Private strIDAddress As String
    Private dtWorkDate As Date
    Private dtBirthDate As Date
    Private lMarrigeType As Integer
    Private strProfession As String
    Private strTel As String
    Private strDriverPic As String

    ''' <summary>
    ''' Every instance starts blank and in New status, so calling SaveToDB right after construction
    ''' takes the INSERT path.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' If DB_IsConnect is false, G_objService keeps whatever it held before and False is returned,
    ''' so a caller that ignores the result still runs the DB methods against the earlier value.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Lets a caller force a state, for example setting Changed on a loaded record so that SaveToDB
    ''' issues an UPDATE even though no property was edited.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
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
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so renumbering a loaded
    ''' record leaves it Loaded and SaveToDB writes nothing. On a Changed record, GetUpdateSQL's
    ''' WHERE clause then targets the row with the new number.
    ''' </summary>
    Public Property DriverNo() As String
        Get
            DriverNo = strDriverNo
        End Get
        Set(Value As String)
            strDriverNo = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter and those below assign and call ChangeObjStatus only when the value differs, so
    ''' re-assigning the current value never marks the object changed. VB string comparison treats
    ''' Nothing as equal to an empty string, so assigning Nothing over "" counts as no change
    ''' either.
    ''' </summary>
    Public Property DriverNameC() As String
        Get
            DriverNameC = strDriverNameC
        End Get
        Set(Value As String)
            If strDriverNameC <> Value Then
                strDriverNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverNameE() As String
        Get
            DriverNameE = strDriverNameE
        End Get
        Set(Value As String)
            If strDriverNameE <> Value Then
                strDriverNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dates are compared including their time part, so setting the same day with a different time
    ''' still marks the object changed.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(Value As Date)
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
        Set(Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeNo() As String
        Get
            EmployeeNo = strEmployeeNo
        End Get
        Set(Value As String)
            If strEmployeeNo <> Value Then
                strEmployeeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(Value As String)
            If strObjectNo <> Value Then
                strObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IDCode() As String
        Get
            IDCode = strIDCode
        End Get
        Set(Value As String)
            If strIDCode <> Value Then
                strIDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Mobile = strMobile
        End Get
        Set(Value As String)
            If strMobile <> Value Then
                strMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail() As String
        Get
            EMail = strEMail
        End Get
        Set(Value As String)
            If strEMail <> Value Then
                strEMail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IDAddress() As String
        Get
            IDAddress = strIDAddress
        End Get
        Set(Value As String)
            If strIDAddress <> Value Then
                strIDAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkDate() As Date
        Get
            WorkDate = dtWorkDate
        End Get
        Set(Value As Date)
            If dtWorkDate <> Value Then
                dtWorkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BirthDate() As Date
        Get
            BirthDate = dtBirthDate
        End Get
        Set(Value As Date)
            If dtBirthDate <> Value Then
                dtBirthDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MarrigeType() As Integer
        Get
            MarrigeType = lMarrigeType
        End Get
        Set(Value As Integer)
            If lMarrigeType <> Value Then
                lMarrigeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Profession() As String
        Get
            Profession = strProfession
        End Get
        Set(Value As String)
            If strProfession <> Value Then
                strProfession = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(Value As String)
            If strTel <> Value Then
                strTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverPic() As String
        Get
            DriverPic = strDriverPic
        End Get
        Set(Value As String)
            If strDriverPic <> Value Then
                strDriverPic = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads the row for strKey, or for the current DriverNo when no key is given. On success the
    ''' object ends up Loaded and True is returned. Any failure leaves it blank and New.
    ''' </summary>
    Public Function LoadFromDB(Optional strKey As String = "") As Boolean

        On Error GoTo L1

        If strKey = "" Then strKey = strDriverNo
        ' When both the argument and the current DriverNo are empty, the function returns False
        ' without touching the data, the status or ErrorMessage.
        If strKey = "" Then Return False

        Dim bCheck As Boolean = False

        If G_objService.DB_IsConnect Then
            ' A missing row or a read error jumps to L1, which clears the object, so a failed
            ' reload also discards whatever the object held before.
            If LoadDataFromDB(strKey) = False Then GoTo L1

            ' Keeps the key exactly as it was passed, overwriting the value that LoadDataFromDB
            ' read from the DriverNo column.
            strDriverNo = strKey
            bCheck = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set after LoadDataFromDB, whose direct field writes bypass the setters, so
        ' a fresh load starts as Loaded rather than Changed.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded

        Return bCheck

' Shared failure exit: ClearData resets every field and the status to New, and then the runtime
' error text is appended to the message.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Turns a stored record into a template for a new one. The key is blanked and the status set
    ''' to New, so the next SaveToDB inserts. The INSERT writes whatever DriverNo holds at that
    ''' point, so the caller assigns a number before saving.
    ''' </summary>
    Public Function CopyFromDB(Optional strKey As String = "") As Boolean

        If strKey = "" Then strKey = strDriverNo
        If strKey = "" Then Return False

        ' When this key is already loaded, no query is run: the object is only marked new and its
        ' DriverNo is blanked as after a reload. A record in the changed state takes the reload
        ' path instead, which discards its unsaved edits.
        If strKey = strDriverNo And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            strDriverNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' When LoadFromDB fails it has already cleared the object, so a False result here also
        ' leaves the object blank.
        If LoadFromDB(strKey) Then
            strDriverNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Chooses the statement from lObjStatus. Both success paths set the status to Loaded, so
    ''' calling SaveToDB again with no edits returns True without running any SQL.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L2

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing is pending, so this counts as success and no statement runs.
                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    Return True

                ' Reached for Deleted or for any other value set through ObjStatus; the status
                ' message is stored and False is returned.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function

' Unlike LoadFromDB's handler, this one leaves the field values and status untouched, so a failed
' save can be retried after the data is corrected.
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Deletes the row for strKey, or for the current DriverNo when no key is given. On success it
    ''' clears this object even when the deleted key was a different one: an object holding one
    ''' number that deletes another still ends up empty and New.
    ''' </summary>
    Public Function Delete(Optional strKey As String = "") As Boolean

        On Error GoTo L1

        If strKey = "" Then strKey = strDriverNo
        ' An empty key sets a message before returning False, whereas LoadFromDB returns silently
        ' in the same case.
        If strKey = "" Then strErrorMsg = "请输入编号!" : Return False

        Dim bCheck As Boolean = False
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' The key is placed inside single quotes after SB_FormatSQLString, the same pattern
            ' every statement in this class uses.
            strSQL = "Delete From MTDriver Where DriverNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                bCheck = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bCheck = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bCheck

' On failure the object keeps its data and status; only the message changes.
L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Runs a SELECT * for the key and copies the first row into the fields. It writes the fields
    ''' directly so ChangeObjStatus never fires, and it leaves setting the status to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(strKey As String) As Boolean

        On Error GoTo L0

        Dim objRec As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From MTDriver Where DriverNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"

        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' When no row matches, the recordset is closed and False is returned before any field is
        ' touched.
        If objRec.EOF Then objRec.Close() : Return False

        ' The result is set to True before the copy, but L0 returns False explicitly, so True
        ' survives only when Exit Function is reached.
        LoadDataFromDB = True

        ' Text columns go through SB_MyTrim, integer columns through SB_MyVal and dates through
        ' DB_MyDate. If a read fails part-way, the earlier fields already hold new values until
        ' LoadFromDB's handler clears them all.
        strDriverNo = G_objService.SB_MyTrim(objRec.Fields("DriverNo").Value)
        strDriverNameC = G_objService.SB_MyTrim(objRec.Fields("DriverNameC").Value)
        strDriverNameE = G_objService.SB_MyTrim(objRec.Fields("DriverNameE").Value)
        lValidFlag = G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)
        strRemberCode = G_objService.SB_MyTrim(objRec.Fields("RemberCode").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRec.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(objRec.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(objRec.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(objRec.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(objRec.Fields("StandarCode").Value)
        strSectionNo = G_objService.SB_MyTrim(objRec.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRec.Fields("ClassNo").Value)
        strEmployeeNo = G_objService.SB_MyTrim(objRec.Fields("EmployeeNo").Value)
        strObjectNo = G_objService.SB_MyTrim(objRec.Fields("ObjectNo").Value)
        strIDCode = G_objService.SB_MyTrim(objRec.Fields("IDCode").Value)
        strMobile = G_objService.SB_MyTrim(objRec.Fields("Mobile").Value)
        strAddress = G_objService.SB_MyTrim(objRec.Fields("Address").Value)
        strEMail = G_objService.SB_MyTrim(objRec.Fields("EMail").Value)
        strIDAddress = G_objService.SB_MyTrim(objRec.Fields("IDAddress").Value)
        dtWorkDate = G_objService.DB_MyDate(objRec.Fields("WorkDate").Value)
        dtBirthDate = G_objService.DB_MyDate(objRec.Fields("BirthDate").Value)
        lMarrigeType = G_objService.SB_MyVal(objRec.Fields("MarrigeType").Value)
        strProfession = G_objService.SB_MyTrim(objRec.Fields("Profession").Value)
        strTel = G_objService.SB_MyTrim(objRec.Fields("Tel").Value)
        strDriverPic = G_objService.SB_MyTrim(objRec.Fields("DriverPic").Value)

        objRec.Close()
        Exit Function

' objRec is still Nothing when DB_ExecSelectSQL itself raised an error, because the assignment
' never happened; hence the check before Close.
L0:
        If Not objRec Is Nothing Then objRec.Close()

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites every column except DriverNo, which appears only in the
    ''' WHERE clause. Strings are quoted after SB_FormatSQLString, and numbers stay unquoted through
    ''' SB_FormatSQLNumber.
    ''' </summary>
    Friend Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update MTDriver Set "

        strSQL = strSQL & "DriverNameC='" & G_objService.SB_FormatSQLString(strDriverNameC) & "',"
        strSQL = strSQL & "DriverNameE='" & G_objService.SB_FormatSQLString(strDriverNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "DeleteFlag=" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' Dates bypass SB_FormatSQLString and are rendered as 'yyyy-MM-dd HH:mm:ss', so a cleared
        ' record writes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "EmployeeNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "IDCode='" & G_objService.SB_FormatSQLString(strIDCode) & "',"
        strSQL = strSQL & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "IDAddress='" & G_objService.SB_FormatSQLString(strIDAddress) & "',"
        strSQL = strSQL & "WorkDate='" & Format(dtWorkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BirthDate='" & Format(dtBirthDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MarrigeType=" & G_objService.SB_FormatSQLNumber(lMarrigeType) & ","
        strSQL = strSQL & "Profession='" & G_objService.SB_FormatSQLString(strProfession) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        ' The last SET item has no trailing comma, and the WHERE clause is appended after it with
        ' a leading space.
        strSQL = strSQL & "DriverPic='" & G_objService.SB_FormatSQLString(strDriverPic) & "'"

        strSQL = strSQL & " Where DriverNo='" & G_objService.SB_FormatSQLString(strDriverNo) & "'"

        GetUpdateSQL = strSQL

    End Function
    ''' <summary>
    ''' The column list and the value list are built in the same order, 28 entries each, and must
    ''' stay aligned position by position. The values follow GetUpdateSQL's quoting and date rules,
    ''' with DriverNo first.
    ''' </summary>
    Friend Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into MTDriver ("
        strSQL = strSQL & "DriverNo,"
        strSQL = strSQL & "DriverNameC,"
        strSQL = strSQL & "DriverNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "EmployeeNo,"
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "IDCode,"
        strSQL = strSQL & "Mobile,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "EMail,"
        strSQL = strSQL & "IDAddress,"
        strSQL = strSQL & "WorkDate,"
        strSQL = strSQL & "BirthDate,"
        strSQL = strSQL & "MarrigeType,"
        strSQL = strSQL & "Profession,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "DriverPic"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNameE) & "',"
        ' The leading empty string adds nothing; numeric values are written without quotes.
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lDeleteFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lSubLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIDAddress) & "',"
        strSQL = strSQL & "'" & Format(dtWorkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtBirthDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & G_objService.SB_FormatSQLNumber(lMarrigeType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfession) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverPic) & "'"

        ' Closes the value list; like the column list, its last entry has no trailing comma.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function
    ''' <summary>
    ''' Resets every field to its blank value and the status to New, but leaves ErrorMessage as it
    ''' is.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

        strDriverNo = ""
        strDriverNameC = ""
        strDriverNameE = ""
        lValidFlag = 0
        strRemberCode = ""
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        ' 1900-01-01 is the blank date for all three date fields, and it is what gets saved for a
        ' date that was never set.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strClassNo = ""
        strEmployeeNo = ""
        strObjectNo = ""
        strIDCode = ""
        strMobile = ""
        strAddress = ""
        strEMail = ""
        strIDAddress = ""
        dtWorkDate = CDate("1900-01-01")
        dtBirthDate = CDate("1900-01-01")
        lMarrigeType = 0
        strProfession = ""
        strTel = ""
        strDriverPic = ""

    End Sub
    ''' <summary>
    ''' Called only from the constructor; it delegates entirely to ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()

    End Sub
    ''' <summary>
    ''' Only Loaded moves to Changed. New stays New, so edits made before the first save go out in
    ''' the INSERT. Changed is already pending, and Deleted is left as it is, which SaveToDB then
    ''' rejects.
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
