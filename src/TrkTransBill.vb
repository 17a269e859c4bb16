' Maps one row of table TrkTransBill onto private fields, exposes them as properties, and moves
' them to and from the database through the service object held in G_objService. Data setters mark
' a loaded bill through ChangeObjStatus, and SaveToDB then picks an insert or an update from that
' status, building the statement from the current field values with GetInsertSQL or GetUpdateSQL.
' LoadFromDB reads a row through LoadDataFromDB, CopyFromDB turns a bill into an unsaved duplicate
' of a row, and Delete removes a row by key. LoadFromDB, SaveToDB and Delete each check
' DB_IsConnect on G_objService before running any statement, so SetService or the base class must
' have supplied a connected service first.
Option Strict Off
Option Explicit On
Imports AWSysBase
Imports AWSysBase.SysConst
''' <summary>
''' One freight transport bill row of table TrkTransBill. ObjStatus drives SaveToDB: New inserts,
''' Changed updates, Loaded writes nothing. A TrkTransBillID of -1 means no row is bound yet.
''' </summary>
Public Class TrkTransBill
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state read by SaveToDB. LoadFromDB, CopyFromDB, SaveToDB, Delete, ClearData and
    ''' the ObjStatus setter assign it directly, and ChangeObjStatus is the only path that moves it
    ''' from Loaded to Changed.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Every failure path appends ErrorToString to whatever text is already here, and ClearData
    ''' leaves it alone, so messages from several failed calls pile up in one string.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' Key of the bound row. GetInsertSQL leaves it out and GetUpdateSQL uses it only in the WHERE
    ''' clause, so the column itself is never written by this class.
    ''' </summary>
    Dim lTrkTransBillID As Integer
    ''' <summary>
    ''' Like lTrkCarBillID, ClearData resets this to -1 rather than 0, so a fresh bill saved without
    ''' setting it writes -1 into the column.
    ''' </summary>
    Dim lOrderBillID As Integer
    Dim lTrkCarBillID As Integer
    Dim strTransBillFlowNo As String
    Dim lTransBillStatus As Integer
    Dim lTransBillType As Integer
    Dim strTransSiteNo As String
    Dim strTransSiteToNo As String
    ''' <summary>
    ''' Quantity, weight and volume fields are Decimal, are zeroed by ClearData, and go into SQL
    ''' unquoted through SB_FormatSQLNumber.
    ''' </summary>
    Dim cTransBillPkgQty As Decimal
    Dim cTransBillQty As Decimal
    Dim cTransBillWT As Decimal
    Dim cTransBillVol As Decimal
    ''' <summary>
    ''' The three DateTime fields default to CDate("1900-01-01") in ClearData and are written as
    ''' yyyy-MM-dd HH:mm:ss text, so an untouched date is stored as '1900-01-01 00:00:00'.
    ''' </summary>
    Dim dtTransDepartDate As DateTime
    Dim dtTransArriveDate As DateTime
    Dim dtMakingDate As DateTime
    Dim strMakingPersonNo As String
    Dim cTransBillArriPkgQty As Decimal
    Dim cTransBillArriQty As Decimal
    Dim cTransBillArriWT As Decimal
    Dim cTransBillArriVol As Decimal
    Dim lTransOrderIdx As Integer
    ''' <summary>
    ''' These three names match the column names used in LoadDataFromDB, GetUpdateSQL and
    ''' GetInsertSQL letter for letter; renaming one means changing it in all three statements.
    ''' </summary>
    Dim cTansBillBadQty As Decimal
    Dim cTansBillBadWT As Decimal
    Dim cTansBillBadVol As Decimal
    Dim cTransBillSmallQty As Decimal
    Dim cTransBillSmallWT As Decimal
    Dim cTransBillSmallVol As Decimal
    Dim cTransBillSignQty As Decimal
    Dim cTransBillSignWT As Decimal
    Dim cTransBillSignVol As Decimal

    Public Sub New()
        ' Each new instance starts unbound through ClearData: status New and ID -1, so calling
        ' SaveToDB without a prior LoadFromDB performs an insert.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Replaces the service only when objSvc answers DB_IsConnect with True; on False the service
    ''' held before stays in place. Passing Nothing throws, because DB_IsConnect is called on it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter stores any state without checking the transition. Setting Loaded after real edits
    ''' makes SaveToDB skip the write.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The comparison only skips storing the same value again; unlike the data setters this
            ' one never calls ChangeObjStatus, so the caller decides the state outright.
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
            ' No method of this class clears strErrorMsg, so this setter is how a caller empties
            ' the accumulated text before the next operation.
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing the ID alone never triggers an
    ''' update. The ID is also the WHERE key of the update, so changing it while in Changed points the
    ''' update at another row.
    ''' </summary>
    Public Property TrkTransBillID() As Integer
        Get
            TrkTransBillID = lTrkTransBillID
        End Get
        Set(ByVal Value As Integer)
            ' A value set here has no effect on an insert: GetInsertSQL omits the key and SaveToDB
            ' overwrites this field with the result of DB_GetInsertID.
            lTrkTransBillID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Example: a Loaded bill holding 12 stays Loaded when 12 is assigned again, while
            ' assigning 13 stores it and moves the bill to Changed.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillFlowNo() As String
        Get
            TransBillFlowNo = strTransBillFlowNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning
            ' Nothing to a field holding "" neither stores Nothing nor changes the status.
            If strTransBillFlowNo <> Value Then
                strTransBillFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillStatus() As Integer
        Get
            TransBillStatus = lTransBillStatus
        End Get
        Set(ByVal Value As Integer)
            If lTransBillStatus <> Value Then
                lTransBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillType() As Integer
        Get
            TransBillType = lTransBillType
        End Get
        Set(ByVal Value As Integer)
            If lTransBillType <> Value Then
                lTransBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransSiteNo() As String
        Get
            TransSiteNo = strTransSiteNo
        End Get
        Set(ByVal Value As String)
            If strTransSiteNo <> Value Then
                strTransSiteNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransSiteToNo() As String
        Get
            TransSiteToNo = strTransSiteToNo
        End Get
        Set(ByVal Value As String)
            If strTransSiteToNo <> Value Then
                strTransSiteToNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every data setter, this one calls ChangeObjStatus only when the value really differs.
    ''' Assigning the current value leaves a loaded bill in Loaded.
    ''' </summary>
    Public Property TransBillPkgQty() As Decimal
        Get
            TransBillPkgQty = cTransBillPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillPkgQty <> Value Then
                cTransBillPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillQty() As Decimal
        Get
            TransBillQty = cTransBillQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillQty <> Value Then
                cTransBillQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillWT() As Decimal
        Get
            TransBillWT = cTransBillWT
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillWT <> Value Then
                cTransBillWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillVol() As Decimal
        Get
            TransBillVol = cTransBillVol
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillVol <> Value Then
                cTransBillVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDepartDate() As DateTime
        Get
            TransDepartDate = dtTransDepartDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime inequality compares full ticks, so a difference below one second still
            ' marks the bill Changed, although the written yyyy-MM-dd HH:mm:ss text would come out
            ' identical.
            If dtTransDepartDate <> Value Then
                dtTransDepartDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransArriveDate() As DateTime
        Get
            TransArriveDate = dtTransArriveDate
        End Get
        Set(ByVal Value As DateTime)
            If dtTransArriveDate <> Value Then
                dtTransArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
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
            ' Like every string field, the value is stored as given; only LoadDataFromDB passes
            ' values through SB_MyTrim, so setter input and loaded values may differ in
            ' surrounding spaces.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillArriPkgQty() As Decimal
        Get
            TransBillArriPkgQty = cTransBillArriPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillArriPkgQty <> Value Then
                cTransBillArriPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillArriQty() As Decimal
        Get
            TransBillArriQty = cTransBillArriQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillArriQty <> Value Then
                cTransBillArriQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillArriWT() As Decimal
        Get
            TransBillArriWT = cTransBillArriWT
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillArriWT <> Value Then
                cTransBillArriWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillArriVol() As Decimal
        Get
            TransBillArriVol = cTransBillArriVol
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillArriVol <> Value Then
                cTransBillArriVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransOrderIdx() As Integer
        Get
            TransOrderIdx = lTransOrderIdx
        End Get
        Set(ByVal Value As Integer)
            ' Integer field compared and written like the quantity fields, but ClearData resets it
            ' to 0 rather than -1.
            If lTransOrderIdx <> Value Then
                lTransOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TansBillBadQty() As Decimal
        Get
            TansBillBadQty = cTansBillBadQty
        End Get
        Set(ByVal Value As Decimal)
            If cTansBillBadQty <> Value Then
                cTansBillBadQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TansBillBadWT() As Decimal
        Get
            TansBillBadWT = cTansBillBadWT
        End Get
        Set(ByVal Value As Decimal)
            If cTansBillBadWT <> Value Then
                cTansBillBadWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TansBillBadVol() As Decimal
        Get
            TansBillBadVol = cTansBillBadVol
        End Get
        Set(ByVal Value As Decimal)
            If cTansBillBadVol <> Value Then
                cTansBillBadVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSmallQty() As Decimal
        Get
            TransBillSmallQty = cTransBillSmallQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSmallQty <> Value Then
                cTransBillSmallQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSmallWT() As Decimal
        Get
            TransBillSmallWT = cTransBillSmallWT
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSmallWT <> Value Then
                cTransBillSmallWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSmallVol() As Decimal
        Get
            TransBillSmallVol = cTransBillSmallVol
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSmallVol <> Value Then
                cTransBillSmallVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSignQty() As Decimal
        Get
            TransBillSignQty = cTransBillSignQty
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSignQty <> Value Then
                cTransBillSignQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSignWT() As Decimal
        Get
            TransBillSignWT = cTransBillSignWT
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSignWT <> Value Then
                cTransBillSignWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillSignVol() As Decimal
        Get
            TransBillSignVol = cTransBillSignVol
        End Get
        Set(ByVal Value As Decimal)
            If cTransBillSignVol <> Value Then
                cTransBillSignVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads one row and leaves the bill in Loaded. A negative key falls back to the current ID,
    ''' and a still-negative one returns False before any message is set. Any failure clears all
    ''' fields, which resets the status to New and the ID to -1. The old field values are not kept.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lTrkTransBillID

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        ' When the service reports no connection the jump to L1 still runs ClearData, so a bill
        ' that held data loses it even though nothing was read.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            Else
                ' LoadDataFromDB has already stored the row's own TrkTransBillID; it equals lKey
                ' because the row was selected by that key.
                lTrkTransBillID = lKey
                LoadFromDB = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the fields directly and bypasses the setters, so the status has to
        ' be set to Loaded here.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:
        ' ClearData runs before the message is extended and leaves strErrorMsg alone, so any text
        ' set above survives into the combined message.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Leaves the bill with ID -1 and status New, so the next SaveToDB inserts a new row carrying
    ''' the same field values as the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkTransBillID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTrkTransBillID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkTransBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            ' Any other key loads that row first. On failure LoadFromDB has already cleared the
            ' fields, so the bill is left blank in New instead of as it was.
            If LoadFromDB(lKey) Then
                lTrkTransBillID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True with no database access when the state is Loaded. Any state other than New,
    ''' Changed or Loaded is refused with an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Errors raised by the service calls or the SQL builders also land at L2, so the method
        ' returns False instead of throwing.
        On Error GoTo L2

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The result is stored before it is checked, so a result of 0 or less stays in
                    ' the field while the status stays New, and the next SaveToDB attempts the
                    ' insert again.
                    lTrkTransBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkTransBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    ' The update rewrites every column from the fields, not only those edited
                    ' since loading, and matches the row by lTrkTransBillID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                    Exit Function
                ' SysObjStatusDeleted, which the ObjStatus setter can store, reaches this branch,
                ' and the method returns False with the status left as it is.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
' The status is not changed on failure, so calling SaveToDB again repeats the same insert or
' update built from the same fields.
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key may differ from the bound row. On success this object is cleared whichever row was
    ''' deleted; for example, Delete(7) on a bill bound to row 5 removes row 7 and unbinds the
    ''' object from row 5.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lTrkTransBillID
        If lKey < 0 Then
            Delete = False
            ' Only this early exit sets a message without appending ErrorToString, and it skips
            ' ClearData, so the object keeps its fields.
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect() Then
            ' The Integer key is concatenated directly, so key 42 gives "Delete From TrkTransBill
            ' Where TrkTransBillID= 42".
            strSQL = "Delete From TrkTransBill Where TrkTransBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Setting New is followed by ClearData below, so a SaveToDB after a successful
                ' delete inserts a row of default values rather than restoring the deleted one.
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
        ClearData(False)
        Exit Function

L1:
        ' A failed delete keeps the fields, ID and status unchanged, unlike LoadFromDB, which
        ' clears them on failure.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Returns False with no error text when no row matches, so the caller's message then holds
    ''' only ErrorToString. Assigns the fields directly so that loading never flips the status to
    ''' Changed.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim strSQL As String
        Dim objRs As ADODB.Recordset

        ' Select * is read below by column name, so the column order in the table does not matter,
        ' but each named column must exist or Fields raises an error that ends at L0.
        strSQL = "Select * From TrkTransBill Where TrkTransBillID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF right after opening means no row has this key; the recordset is closed before
        ' returning.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Option Strict Off lets the results of SB_MyVal, SB_MyTrim and DB_MyDate be assigned to
        ' Integer, Decimal, String and DateTime fields through run-time conversion. A failing
        ' conversion jumps to L0 with earlier fields already overwritten, and LoadFromDB then
        ' wipes them through ClearData.
        lTrkTransBillID = G_objService.SB_MyVal(objRs.Fields("TrkTransBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(objRs.Fields("TrkCarBillID").Value)
        strTransBillFlowNo = G_objService.SB_MyTrim(objRs.Fields("TransBillFlowNo").Value)
        lTransBillStatus = G_objService.SB_MyVal(objRs.Fields("TransBillStatus").Value)
        lTransBillType = G_objService.SB_MyVal(objRs.Fields("TransBillType").Value)
        strTransSiteNo = G_objService.SB_MyTrim(objRs.Fields("TransSiteNo").Value)
        strTransSiteToNo = G_objService.SB_MyTrim(objRs.Fields("TransSiteToNo").Value)
        cTransBillPkgQty = G_objService.SB_MyVal(objRs.Fields("TransBillPkgQty").Value)
        cTransBillQty = G_objService.SB_MyVal(objRs.Fields("TransBillQty").Value)
        cTransBillWT = G_objService.SB_MyVal(objRs.Fields("TransBillWT").Value)
        cTransBillVol = G_objService.SB_MyVal(objRs.Fields("TransBillVol").Value)
        dtTransDepartDate = G_objService.DB_MyDate(objRs.Fields("TransDepartDate").Value)
        dtTransArriveDate = G_objService.DB_MyDate(objRs.Fields("TransArriveDate").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        cTransBillArriPkgQty = G_objService.SB_MyVal(objRs.Fields("TransBillArriPkgQty").Value)
        cTransBillArriQty = G_objService.SB_MyVal(objRs.Fields("TransBillArriQty").Value)
        cTransBillArriWT = G_objService.SB_MyVal(objRs.Fields("TransBillArriWT").Value)
        cTransBillArriVol = G_objService.SB_MyVal(objRs.Fields("TransBillArriVol").Value)
        lTransOrderIdx = G_objService.SB_MyVal(objRs.Fields("TransOrderIdx").Value)
        cTansBillBadQty = G_objService.SB_MyVal(objRs.Fields("TansBillBadQty").Value)
        cTansBillBadWT = G_objService.SB_MyVal(objRs.Fields("TansBillBadWT").Value)
        cTansBillBadVol = G_objService.SB_MyVal(objRs.Fields("TansBillBadVol").Value)
        cTransBillSmallQty = G_objService.SB_MyVal(objRs.Fields("TransBillSmallQty").Value)
        cTransBillSmallWT = G_objService.SB_MyVal(objRs.Fields("TransBillSmallWT").Value)
        cTransBillSmallVol = G_objService.SB_MyVal(objRs.Fields("TransBillSmallVol").Value)
        cTransBillSignQty = G_objService.SB_MyVal(objRs.Fields("TransBillSignQty").Value)
        cTransBillSignWT = G_objService.SB_MyVal(objRs.Fields("TransBillSignWT").Value)
        cTransBillSignVol = G_objService.SB_MyVal(objRs.Fields("TransBillSignVol").Value)

        objRs.Close()
        Exit Function

L0:
        ' objRs is still Nothing when DB_ExecSelectSQL itself raised the error, so Close is called
        ' only on an assigned recordset.
        If Not objRs Is Nothing Then objRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds the statement only; SaveToDB executes it in Changed. Friend lets other code in the
    ''' same assembly call it.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TrkTransBill Set "
        strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        ' String values are passed through SB_FormatSQLString and wrapped in single quotes here,
        ' while numbers go through SB_FormatSQLNumber without quotes.
        strSQL = strSQL & "TransBillFlowNo='" & G_objService.SB_FormatSQLString(strTransBillFlowNo) & "',"
        strSQL = strSQL & "TransBillStatus=" & G_objService.SB_FormatSQLNumber(lTransBillStatus) & ","
        strSQL = strSQL & "TransBillType=" & G_objService.SB_FormatSQLNumber(lTransBillType) & ","
        strSQL = strSQL & "TransSiteNo='" & G_objService.SB_FormatSQLString(strTransSiteNo) & "',"
        strSQL = strSQL & "TransSiteToNo='" & G_objService.SB_FormatSQLString(strTransSiteToNo) & "',"
        strSQL = strSQL & "TransBillPkgQty=" & G_objService.SB_FormatSQLNumber(cTransBillPkgQty) & ","
        strSQL = strSQL & "TransBillQty=" & G_objService.SB_FormatSQLNumber(cTransBillQty) & ","
        strSQL = strSQL & "TransBillWT=" & G_objService.SB_FormatSQLNumber(cTransBillWT) & ","
        strSQL = strSQL & "TransBillVol=" & G_objService.SB_FormatSQLNumber(cTransBillVol) & ","
        ' The date is written as quoted text, for example the ClearData default becomes
        ' TransDepartDate='1900-01-01 00:00:00'; fractions of a second are dropped by the format.
        strSQL = strSQL & "TransDepartDate='" & Format(dtTransDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TransArriveDate='" & Format(dtTransArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "TransBillArriPkgQty=" & G_objService.SB_FormatSQLNumber(cTransBillArriPkgQty) & ","
        strSQL = strSQL & "TransBillArriQty=" & G_objService.SB_FormatSQLNumber(cTransBillArriQty) & ","
        strSQL = strSQL & "TransBillArriWT=" & G_objService.SB_FormatSQLNumber(cTransBillArriWT) & ","
        strSQL = strSQL & "TransBillArriVol=" & G_objService.SB_FormatSQLNumber(cTransBillArriVol) & ","
        strSQL = strSQL & "TransOrderIdx=" & G_objService.SB_FormatSQLNumber(lTransOrderIdx) & ","
        strSQL = strSQL & "TansBillBadQty=" & G_objService.SB_FormatSQLNumber(cTansBillBadQty) & ","
        strSQL = strSQL & "TansBillBadWT=" & G_objService.SB_FormatSQLNumber(cTansBillBadWT) & ","
        strSQL = strSQL & "TansBillBadVol=" & G_objService.SB_FormatSQLNumber(cTansBillBadVol) & ","
        strSQL = strSQL & "TransBillSmallQty=" & G_objService.SB_FormatSQLNumber(cTransBillSmallQty) & ","
        strSQL = strSQL & "TransBillSmallWT=" & G_objService.SB_FormatSQLNumber(cTransBillSmallWT) & ","
        strSQL = strSQL & "TransBillSmallVol=" & G_objService.SB_FormatSQLNumber(cTransBillSmallVol) & ","
        strSQL = strSQL & "TransBillSignQty=" & G_objService.SB_FormatSQLNumber(cTransBillSignQty) & ","
        strSQL = strSQL & "TransBillSignWT=" & G_objService.SB_FormatSQLNumber(cTransBillSignWT) & ","
        ' The last SET item has no trailing comma; a column added after it needs a comma appended
        ' to this item.
        strSQL = strSQL & "TransBillSignVol=" & G_objService.SB_FormatSQLNumber(cTransBillSignVol) & ""
        ' Built for an unbound bill, this would read "Where TrkTransBillID=-1"; SaveToDB calls it
        ' only in Changed, after a load or insert has set the key.
        strSQL = strSQL & " Where TrkTransBillID=" & lTrkTransBillID
        GetUpdateSQL = strSQL
    End Function

    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The 29 column names and the 29 values below must stay in the same order. TrkTransBillID
        ' is left out, and SaveToDB takes the new key from DB_GetInsertID.
        strSQL = "Insert Into TrkTransBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TransBillFlowNo,"
        strSQL = strSQL & "TransBillStatus,"
        strSQL = strSQL & "TransBillType,"
        strSQL = strSQL & "TransSiteNo,"
        strSQL = strSQL & "TransSiteToNo,"
        strSQL = strSQL & "TransBillPkgQty,"
        strSQL = strSQL & "TransBillQty,"
        strSQL = strSQL & "TransBillWT,"
        strSQL = strSQL & "TransBillVol,"
        strSQL = strSQL & "TransDepartDate,"
        strSQL = strSQL & "TransArriveDate,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "TransBillArriPkgQty,"
        strSQL = strSQL & "TransBillArriQty,"
        strSQL = strSQL & "TransBillArriWT,"
        strSQL = strSQL & "TransBillArriVol,"
        strSQL = strSQL & "TransOrderIdx,"
        strSQL = strSQL & "TansBillBadQty,"
        strSQL = strSQL & "TansBillBadWT,"
        strSQL = strSQL & "TansBillBadVol,"
        strSQL = strSQL & "TransBillSmallQty,"
        strSQL = strSQL & "TransBillSmallWT,"
        strSQL = strSQL & "TransBillSmallVol,"
        strSQL = strSQL & "TransBillSignQty,"
        strSQL = strSQL & "TransBillSignWT,"
        strSQL = strSQL & "TransBillSignVol"
        strSQL = strSQL & ") Values("
        ' Values follow the column list one to one, for example the first value is lOrderBillID,
        ' matching OrderBillID.
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransBillFlowNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTransBillStatus) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTransBillType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransSiteNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransSiteToNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillVol) & ","
        strSQL = strSQL & "'" & Format(dtTransDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTransArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillArriPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillArriQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillArriWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillArriVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTransOrderIdx) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTansBillBadQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTansBillBadWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTansBillBadVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSmallWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSmallVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSignQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSignWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransBillSignVol) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an unbound New bill in memory only; no statement runs, and strErrorMsg
    ''' is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Assigned directly rather than through ChangeObjStatus, so clearing a Loaded bill yields
        ' New, not Changed.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lTrkTransBillID = -1
        lOrderBillID = -1
        lTrkCarBillID = -1
        strTransBillFlowNo = ""
        lTransBillStatus = 0
        lTransBillType = 0
        strTransSiteNo = ""
        strTransSiteToNo = ""
        cTransBillPkgQty = 0
        cTransBillQty = 0
        cTransBillWT = 0
        cTransBillVol = 0
        dtTransDepartDate = CDate("1900-01-01")
        dtTransArriveDate = CDate("1900-01-01")
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        cTransBillArriPkgQty = 0
        cTransBillArriQty = 0
        cTransBillArriWT = 0
        cTransBillArriVol = 0
        lTransOrderIdx = 0
        cTansBillBadQty = 0
        cTansBillBadWT = 0
        cTansBillBadVol = 0
        cTransBillSmallQty = 0
        cTransBillSmallWT = 0
        cTransBillSmallVol = 0
        cTransBillSignQty = 0
        cTransBillSignWT = 0
        cTransBillSignVol = 0
    End Sub

    Private Sub SetDefaultNew()
        ' Private and called only by the constructor, so a new instance gets exactly the same
        ' defaults as a cleared one.
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. New stays New, so edits to an unsaved or copied bill still end
    ''' in an insert. Changed and Deleted are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
End Class
