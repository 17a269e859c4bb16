' Maps one row of the TrkTransBarCode table onto an object, following the same status-driven
' pattern as TrkTrace. A row holds a TrkTransItemID, a cargo and a stock barcode ID, the maker,
' the date and a conversion type. Setters move a Loaded object to Changed, and SaveToDB turns New
' into an INSERT and Changed into an UPDATE through G_objService. LoadFromDB, CopyFromDB and
' Delete all work by the TrkTransBarCodeID key. Database methods expect a connected service, and
' failures return False and append to ErrorMessage.
Imports ADODB
Imports AWSysBase

''' <summary>
''' Seven columns are mirrored, and only the key is left for the database to assign and hand back
''' through DB_GetInsertID.
''' </summary>
Public Class TrkTransBarCode
    Inherits SysBaseCargo

    Private lObjStatus As SysConst.SysObjStatusConstants                '对象数据库交互状态
    Private strErrorMsg As String                                       '最后一个错误信息
    ''' <summary>
    ''' Holds -1 while no row is attached. A load or successful insert sets it, and it is the Where
    ''' key of updates.
    ''' </summary>
    Private lTrkTransBarCodeID As Integer                               '主键索引
    ''' <summary>
    ''' Like the other two reference IDs, this starts at -1 after ClearData and is written as it
    ''' stands. An unsaved object whose ID was never assigned therefore stores -1.
    ''' </summary>
    Private lTrkTransItemID As Integer
    Private lTrkCargoBarCodeID As Integer
    Private lTrkStockBarCodeID As Integer
    Private strMakingPersonNo As String                                 '制作人
    Private dtMakingDate As Date                                        '制作时间(系统字段)
    Private lTransFromType As Integer                                   '转换方式，0: 扫描转换，1：提交转换，2：事件转换

    ''' <summary>
    ''' Starts as New, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns the service only when it is connected. On False the previously held service stays in
    ''' place.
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
    ''' Assigning this skips ChangeObjStatus. Forcing Loaded makes SaveToDB ignore pending edits,
    ''' and forcing New makes it insert again.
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
    ''' Failures append to this text, so clear it before a call whose message should stand alone.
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
    ''' Changing the key leaves the status alone. A following LoadFromDB() with no argument then
    ''' reads the row with that key.
    ''' </summary>
    Property TrkTransBarCodeID() As Integer
        Get
            Return lTrkTransBarCodeID
        End Get
        Set(ByVal Value As Integer)
            lTrkTransBarCodeID = Value
        End Set
    End Property

    Property TrkTransItemID() As Integer
        Get
            Return lTrkTransItemID
        End Get
        Set(ByVal Value As Integer)
            ' Equal values are ignored, so reassigning the same ID keeps a Loaded object Loaded
            ' and SaveToDB writes nothing.
            If lTrkTransItemID <> Value Then
                lTrkTransItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TrkCargoBarCodeID() As Integer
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

    Property TrkStockBarCodeID() As Integer
        Get
            Return lTrkStockBarCodeID
        End Get
        Set(ByVal Value As Integer)
            If lTrkStockBarCodeID <> Value Then
                lTrkStockBarCodeID = Value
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

    Property MakingDate() As Date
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

    Property TransFromType() As Integer
        Get
            Return lTransFromType
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is stored here; the setter does not compare it against the modes listed
            ' in the field comment.
            If lTransFromType <> Value Then
                lTransFromType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row lKey, defaulting to the current key, and marks the object Loaded. If both are
    ''' negative, it returns False with nothing changed. A missing row, a lost connection or a read
    ''' error clears the object to its defaults.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bReturn As Boolean
        If lKey < 0 Then lKey = lTrkTransBarCodeID
        If lKey < 0 Then Exit Function
        bReturn = False
        If G_objService.DB_IsConnect Then
            ' The fields are written directly, so no setter fires and the object is not marked
            ' Changed while loading.
            If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler
            lTrkTransBarCodeID = lKey
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Return bReturn
ErrorHandler:
        ' Clearing on failure leaves the key at -1 and the status New, not a half-read row.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares an unsaved copy of row lKey to be inserted as a new conversion record. If this row
    ''' is already loaded and unchanged, it only switches to New and keeps the current ID, which
    ''' GetInsertSQL ignores and SaveToDB replaces. Otherwise it reloads the row, discarding unsaved
    ''' edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Example: after LoadFromDB(15), CopyFromDB() finds key 15 Loaded, sets the key to -1 and
        ' the status to New with no query. A later SaveToDB then inserts a second row with the
        ' same values.
        If lKey < 0 Then lKey = lTrkTransBarCodeID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTrkTransBarCodeID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkTransBarCodeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) = True Then
            lTrkTransBarCodeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' New inserts and takes the generated key, and Changed rewrites the row. Loaded
    ''' returns True with no database call, and any other state fails. An insert key of zero or less
    ''' counts as failure and leaves the object New.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strSql As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()
                    ' The returned key is stored even when it is zero or less. After a failed
                    ' insert, TrkTransBarCodeID holds that value rather than -1.
                    lTrkTransBarCodeID = G_objService.DB_GetInsertID(strSql, False)
                    If lTrkTransBarCodeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    ' The update targets lTrkTransBarCodeID, so the key must be this row's own.
                    ' Assigning a different key first would rewrite that other row.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes row lKey, defaulting to the current key, and on success clears this object whichever
    ''' row was named. A failure leaves the fields and status as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strSql As String
        If lKey < 0 Then lKey = lTrkTransBarCodeID
        If lKey < 0 Then
            Delete = False
            ' Replaces the error text rather than appending, and touches no data.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            strSql = "Delete From TrkTransBarCode Where TrkTransBarCodeID= " & lKey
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
        ' Reached only after a successful delete, so the object ends with key -1 and status New.
        ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns False with the fields untouched when no row matches. Otherwise it copies every
    ''' column through SB_MyVal, SB_MyTrim or DB_MyDate.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkTransBarCode Where TrkTransBarCodeID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lTrkTransBarCodeID = G_objService.SB_MyVal(rsData.Fields("TrkTransBarCodeID").Value)
        lTrkTransItemID = G_objService.SB_MyVal(rsData.Fields("TrkTransItemID").Value)
        lTrkCargoBarCodeID = G_objService.SB_MyVal(rsData.Fields("TrkCargoBarCodeID").Value)
        lTrkStockBarCodeID = G_objService.SB_MyVal(rsData.Fields("TrkStockBarCodeID").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        lTransFromType = G_objService.SB_MyVal(rsData.Fields("TransFromType").Value)
        rsData.Close()
        Exit Function
ErrorHandler:
        ' The Nothing check covers an error raised by the query itself, before any recordset
        ' exists.
        If Not rsData Is Nothing Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Rewrites all six data columns regardless of which ones changed, and sends MakingDate as text
    ''' in yyyy-MM-dd HH:mm:ss on a 24-hour clock.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update TrkTransBarCode Set "
        strSql = strSql & "TrkTransItemID=" & G_objService.SB_FormatSQLNumber(lTrkTransItemID) & ","
        strSql = strSql & "TrkCargoBarCodeID=" & G_objService.SB_FormatSQLNumber(lTrkCargoBarCodeID) & ","
        strSql = strSql & "TrkStockBarCodeID=" & G_objService.SB_FormatSQLNumber(lTrkStockBarCodeID) & ","
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "TransFromType=" & G_objService.SB_FormatSQLNumber(lTransFromType) & ""
        strSql = strSql & " Where TrkTransBarCodeID=" & lTrkTransBarCodeID
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' The key column is omitted so the database assigns it. Column names and values pair by
    ''' position, so a new field must go into both lists in the same order.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into TrkTransBarCode ("
        strSql = strSql & "TrkTransItemID,"
        strSql = strSql & "TrkCargoBarCodeID,"
        strSql = strSql & "TrkStockBarCodeID,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "TransFromType"
        strSql = strSql & ") Values("
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkTransItemID) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkCargoBarCodeID) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkStockBarCodeID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTransFromType) & ""
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' The status returns to New and every ID to -1, so the negative-key checks in LoadFromDB,
    ''' CopyFromDB and Delete treat the object as having no row.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lTrkTransBarCodeID = -1
        lTrkTransItemID = -1
        lTrkCargoBarCodeID = -1
        lTrkStockBarCodeID = -1
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        lTransFromType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Same dirty tracking as TrkTrace: only Loaded moves to Changed. New stays an
    ''' insert, and Deleted is left for SaveToDB to reject.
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
