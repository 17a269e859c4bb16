' Keeps one row of the TrkAccident table in private fields and moves it between memory and the
' database through G_objService. Property setters call ChangeObjStatus to track edits, and
' lObjStatus then decides what SaveToDB sends: an INSERT from GetInsertSQL for a new object, an
' UPDATE from GetUpdateSQL for a changed one, and nothing for a loaded one. LoadFromDB fills the
' fields through LoadDataFromDB and marks them Loaded. CopyFromDB turns a stored row back into an
' unsaved object, and Delete removes a row and resets the fields with ClearData. SetService must
' succeed with a connected service before any of these reach the database.
Option Strict Off
Option Explicit On

Imports AWSysBase

''' <summary>
''' LoadFromDB, SaveToDB and Delete trap runtime errors with On Error GoTo and turn them into a
''' False result plus text in ErrorMessage. CopyFromDB passes on LoadFromDB's result. After a failed
''' LoadFromDB or a successful Delete, callers see a freshly cleared object with key -1.
''' </summary>
Public Class TrkAccident
    Inherits AWSysBase.SysBaseCargo


    ''' <summary>
    ''' Drives SaveToDB. New inserts, Changed updates, and
    ''' Loaded saves nothing but still reports success. Any other value makes
    ''' SaveToDB fail.
    ''' </summary>
    Private lObjStatus As AWSysBase.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Last failure text, read and written through ErrorMessage. Each explicit failure path assigns
    ''' its own message. When a runtime error jumps straight to a handler, or LoadDataFromDB finds
    ''' no row, the handler appends ErrorToString to whatever text was already here, possibly from
    ''' an earlier call. Nothing in this class clears it after a success.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Primary key of the row, with -1 meaning no row. ClearData sets it to -1, and LoadFromDB,
    ''' CopyFromDB and Delete treat any negative key as missing. It is written by LoadFromDB, by a
    ''' successful insert in SaveToDB and by the TrkAccidentID setter. It never appears in the SET
    ''' list or the column list of the generated SQL.
    ''' </summary>
    Private lTrkAccidentID As Integer

    ''' <summary>
    ''' ClearData resets this field, lTrkCarBillID and lTrkTraceID to -1 rather than 0. An insert
    ''' made straight after clearing therefore writes -1 into these columns unless the caller sets
    ''' them.
    ''' </summary>
    Private lOrderBillID As Integer

    Private lTrkCarBillID As Integer

    Private lTrkTraceID As Integer

    Private strMakingPersonNo As String

    ''' <summary>
    ''' ClearData resets each Date field to one fixed placeholder. The SQL builders send every date
    ''' as quoted text in yyyy-MM-dd HH:mm:ss form, so even an unset date is written as a full
    ''' timestamp.
    ''' </summary>
    Private dtMakingDate As Date

    Private lAcdFromType As Integer

    Private lAcdStatusType As Integer

    Private strAcdIssuePsnNo As String

    Private dtAcdIssueDate As Date

    Private lAcdInnerType As Integer

    Private lAcdLevel As Integer

    Private strAcdMakAddress As String

    Private lAcdGenerateType As Integer

    Private lOBLStatusType As Integer

    Private lCarStatusType As Integer

    Private dtAcdHappenDate As Date

    ''' <summary>
    ''' Held as an Integer, but unlike the other numeric columns both SQL builders wrap its
    ''' formatted value in quotes. LoadDataFromDB reads it back as trimmed text passed to CInt.
    ''' </summary>
    Private lAcdEventNo As Integer

    Private strAcdDescription As String

    Private strAcdAnalysis As String

    Private strAcdToPerson1 As String

    Private strAcdToCompany1 As String

    Private strAcdToPerson2 As String

    Private strAcdToCompany2 As String

    Private lAcdOverFlag As Integer

    Private dtAcdOverDate As Date

    Private strAcdOverPersonNo As String

    Private strAcdNote As String

    Private strAcdAdvise As String

    Private strAcdSpecialNote As String

    Private strAcdResult As String

    Private strVehicleNo As String

    Private strAcdFlowCode As String

    Private strAcdMstCode As String

    Private strAcdSubCode As String

    Private strAcdComplaint As String

    Private strAcdCmpSource As String

    ''' <summary>
    ''' AcdPointStd, AcdPointFact and Deduction are Decimal. They reset to 0 and go into SQL
    ''' unquoted through SB_FormatSQLNumber, like the integer columns.
    ''' </summary>
    Private cAcdPointStd As Decimal

    Private cAcdPointFact As Decimal

    Private cDeduction As Decimal

    ''' <summary>
    ''' Dispatch, purchase, project manager, QC and general manager each have a date field and a
    ''' person-number field. Each pair is loaded, cleared and saved with the rest of the row.
    ''' </summary>
    Private dtAcdDispatchDate As Date

    Private strAcdDispatchPersonNo As String

    Private dtAcdPurchaseDate As Date

    Private strAcdPurchasePersonNo As String

    Private dtAcdProjectManagerDate As Date

    Private strAcdProjectManagerPresonNo As String

    Private dtAcdQCDate As Date

    Private strAcdQCPresonNo As String

    Private dtAcdGeneralManagerDate As Date

    ''' <summary>
    ''' All column properties except TrkAccidentID use this setter pattern. The field changes, and
    ''' ChangeObjStatus is called, only when the new value differs, so assigning the value already
    ''' held never turns a Loaded object into a Changed one. Dates compare by full value, including
    ''' the time part.
    ''' </summary>
    Public Property AcdGeneralManagerDate() As Date
        Get
            AcdGeneralManagerDate = dtAcdGeneralManagerDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdGeneralManagerDate <> Value Then
                dtAcdGeneralManagerDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strAcdGeneralManagerPresonNo As String

    Public Property AcdGeneralManagerPresonNo() As String
        Get
            AcdGeneralManagerPresonNo = strAcdGeneralManagerPresonNo
        End Get
        Set(ByVal Value As String)
            If strAcdGeneralManagerPresonNo <> Value Then
                strAcdGeneralManagerPresonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last column in both SQL builders, which is why its value is written there without a trailing
    ''' comma.
    ''' </summary>
    Private strWMSOrderBillCode As String

    ''' <summary>
    ''' A new object starts cleared, with key -1 and status New, so its first SaveToDB is an insert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a connection; otherwise G_objService keeps its
    ''' previous value and False is returned. Loading, saving and deleting all start by calling
    ''' G_objService.DB_IsConnect, so this must have succeeded beforehand. There is no error trap
    ''' here, so passing Nothing raises an exception to the caller.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function


    ''' <summary>
    ''' Gives direct access to the state that picks SaveToDB's action. The setter bypasses
    ''' ChangeObjStatus, so a caller can force any state. For example, setting Loaded after filling
    ''' properties makes the next SaveToDB write nothing and still return True.
    ''' </summary>
    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As AWSysBase.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain accessor. Assigning it is the only way in this class to clear the text that the error
    ''' handlers append to.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the column properties, this setter never calls ChangeObjStatus, so changing the key
    ''' alone does not make SaveToDB issue an UPDATE. Setting the key and then calling LoadFromDB()
    ''' with no argument loads that row. On a New object, SaveToDB still inserts and replaces the
    ''' key with the one the database returns.
    ''' </summary>
    Public Property TrkAccidentID() As Integer
        Get
            TrkAccidentID = lTrkAccidentID
        End Get
        Set(ByVal Value As Integer)
            lTrkAccidentID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkTraceID() As Integer
        Get
            TrkTraceID = lTrkTraceID
        End Get
        Set(ByVal Value As Integer)
            If lTrkTraceID <> Value Then
                lTrkTraceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' String properties compare with the VB &lt;&gt; operator, which treats Nothing and an empty
    ''' string as equal. Assigning one over the other therefore does not mark the object changed.
    ''' </summary>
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

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdFromType() As Integer
        Get
            AcdFromType = lAcdFromType
        End Get
        Set(ByVal Value As Integer)
            If lAcdFromType <> Value Then
                lAcdFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdStatusType() As Integer
        Get
            AcdStatusType = lAcdStatusType
        End Get
        Set(ByVal Value As Integer)
            If lAcdStatusType <> Value Then
                lAcdStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdIssuePsnNo() As String
        Get
            AcdIssuePsnNo = strAcdIssuePsnNo
        End Get
        Set(ByVal Value As String)
            If strAcdIssuePsnNo <> Value Then
                strAcdIssuePsnNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdIssueDate() As Date
        Get
            AcdIssueDate = dtAcdIssueDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdIssueDate <> Value Then
                dtAcdIssueDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdInnerType() As Integer
        Get
            AcdInnerType = lAcdInnerType
        End Get
        Set(ByVal Value As Integer)
            If lAcdInnerType <> Value Then
                lAcdInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdLevel() As Integer
        Get
            AcdLevel = lAcdLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdLevel <> Value Then
                lAcdLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdMakAddress() As String
        Get
            AcdMakAddress = strAcdMakAddress
        End Get
        Set(ByVal Value As String)
            If strAcdMakAddress <> Value Then
                strAcdMakAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdGenerateType() As Integer
        Get
            AcdGenerateType = lAcdGenerateType
        End Get
        Set(ByVal Value As Integer)
            If lAcdGenerateType <> Value Then
                lAcdGenerateType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OBLStatusType() As Integer
        Get
            OBLStatusType = lOBLStatusType
        End Get
        Set(ByVal Value As Integer)
            If lOBLStatusType <> Value Then
                lOBLStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarStatusType() As Integer
        Get
            CarStatusType = lCarStatusType
        End Get
        Set(ByVal Value As Integer)
            If lCarStatusType <> Value Then
                lCarStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdHappenDate() As Date
        Get
            AcdHappenDate = dtAcdHappenDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdHappenDate <> Value Then
                dtAcdHappenDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdEventNo() As Integer
        Get
            AcdEventNo = lAcdEventNo
        End Get
        Set(ByVal Value As Integer)
            If lAcdEventNo <> Value Then
                lAcdEventNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdDescription() As String
        Get
            AcdDescription = strAcdDescription
        End Get
        Set(ByVal Value As String)
            If strAcdDescription <> Value Then
                strAcdDescription = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdAnalysis() As String
        Get
            AcdAnalysis = strAcdAnalysis
        End Get
        Set(ByVal Value As String)
            If strAcdAnalysis <> Value Then
                strAcdAnalysis = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdToPerson1() As String
        Get
            AcdToPerson1 = strAcdToPerson1
        End Get
        Set(ByVal Value As String)
            If strAcdToPerson1 <> Value Then
                strAcdToPerson1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdToCompany1() As String
        Get
            AcdToCompany1 = strAcdToCompany1
        End Get
        Set(ByVal Value As String)
            If strAcdToCompany1 <> Value Then
                strAcdToCompany1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdToPerson2() As String
        Get
            AcdToPerson2 = strAcdToPerson2
        End Get
        Set(ByVal Value As String)
            If strAcdToPerson2 <> Value Then
                strAcdToPerson2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdToCompany2() As String
        Get
            AcdToCompany2 = strAcdToCompany2
        End Get
        Set(ByVal Value As String)
            If strAcdToCompany2 <> Value Then
                strAcdToCompany2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdOverFlag() As Integer
        Get
            AcdOverFlag = lAcdOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lAcdOverFlag <> Value Then
                lAcdOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdOverDate() As Date
        Get
            AcdOverDate = dtAcdOverDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdOverDate <> Value Then
                dtAcdOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdOverPersonNo() As String
        Get
            AcdOverPersonNo = strAcdOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strAcdOverPersonNo <> Value Then
                strAcdOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdNote() As String
        Get
            AcdNote = strAcdNote
        End Get
        Set(ByVal Value As String)
            If strAcdNote <> Value Then
                strAcdNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdAdvise() As String
        Get
            AcdAdvise = strAcdAdvise
        End Get
        Set(ByVal Value As String)
            If strAcdAdvise <> Value Then
                strAcdAdvise = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdSpecialNote() As String
        Get
            AcdSpecialNote = strAcdSpecialNote
        End Get
        Set(ByVal Value As String)
            If strAcdSpecialNote <> Value Then
                strAcdSpecialNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdResult() As String
        Get
            AcdResult = strAcdResult
        End Get
        Set(ByVal Value As String)
            If strAcdResult <> Value Then
                strAcdResult = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdFlowCode() As String
        Get
            AcdFlowCode = strAcdFlowCode
        End Get
        Set(ByVal Value As String)
            If strAcdFlowCode <> Value Then
                strAcdFlowCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdMstCode() As String
        Get
            AcdMstCode = strAcdMstCode
        End Get
        Set(ByVal Value As String)
            If strAcdMstCode <> Value Then
                strAcdMstCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdSubCode() As String
        Get
            AcdSubCode = strAcdSubCode
        End Get
        Set(ByVal Value As String)
            If strAcdSubCode <> Value Then
                strAcdSubCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdComplaint() As String
        Get
            AcdComplaint = strAcdComplaint
        End Get
        Set(ByVal Value As String)
            If strAcdComplaint <> Value Then
                strAcdComplaint = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCmpSource() As String
        Get
            AcdCmpSource = strAcdCmpSource
        End Get
        Set(ByVal Value As String)
            If strAcdCmpSource <> Value Then
                strAcdCmpSource = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VehicleNo() As String
        Get
            VehicleNo = strVehicleNo
        End Get
        Set(ByVal Value As String)
            If strVehicleNo <> Value Then
                strVehicleNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison ignores trailing zeros. Assigning 1.50 when 1.5 is held leaves both the
    ''' field and the status unchanged.
    ''' </summary>
    Public Property AcdPointStd() As Decimal
        Get
            AcdPointStd = cAcdPointStd
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPointStd <> Value Then
                cAcdPointStd = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdPointFact() As Decimal
        Get
            AcdPointFact = cAcdPointFact
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPointFact <> Value Then
                cAcdPointFact = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Deduction() As Decimal
        Get
            Deduction = cDeduction
        End Get
        Set(ByVal Value As Decimal)
            If cDeduction <> Value Then
                cDeduction = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdDispatchDate() As Date
        Get
            AcdDispatchDate = dtAcdDispatchDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdDispatchDate <> Value Then
                dtAcdDispatchDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdDispatchPersonNo() As String
        Get
            AcdDispatchPersonNo = strAcdDispatchPersonNo
        End Get
        Set(ByVal Value As String)
            If strAcdDispatchPersonNo <> Value Then
                strAcdDispatchPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdPurchaseDate() As Date
        Get
            AcdPurchaseDate = dtAcdPurchaseDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdPurchaseDate <> Value Then
                dtAcdPurchaseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdPurchasePersonNo() As String
        Get
            AcdPurchasePersonNo = strAcdPurchasePersonNo
        End Get
        Set(ByVal Value As String)
            If strAcdPurchasePersonNo <> Value Then
                strAcdPurchasePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdProjectManagerDate() As Date
        Get
            AcdProjectManagerDate = dtAcdProjectManagerDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdProjectManagerDate <> Value Then
                dtAcdProjectManagerDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdProjectManagerPresonNo() As String
        Get
            AcdProjectManagerPresonNo = strAcdProjectManagerPresonNo
        End Get
        Set(ByVal Value As String)
            If strAcdProjectManagerPresonNo <> Value Then
                strAcdProjectManagerPresonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdQCDate() As Date
        Get
            AcdQCDate = dtAcdQCDate
        End Get
        Set(ByVal Value As Date)
            If dtAcdQCDate <> Value Then
                dtAcdQCDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdQCPresonNo() As String
        Get
            AcdQCPresonNo = strAcdQCPresonNo
        End Get
        Set(ByVal Value As String)
            If strAcdQCPresonNo <> Value Then
                strAcdQCPresonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOrderBillCode() As String
        Get
            WMSOrderBillCode = strWMSOrderBillCode
        End Get
        Set(ByVal Value As String)
            If strWMSOrderBillCode <> Value Then
                strWMSOrderBillCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '绝对 Load
    ' 找不到数据时 返回 False，并清理数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Reads the row for lKey, or for the current key when no argument is given, replacing
        ' every field and any pending edits, and then marks the object Loaded. A missing row and a
        ' runtime error both end in the handler, so the return value alone does not tell them
        ' apart. ErrorMessage carries whatever text the failure left.
        On Error GoTo error_handle

        ' Example: with lTrkAccidentID = 42, LoadFromDB() reloads row 42, while LoadFromDB(7)
        ' loads row 7 and the key becomes 7.
        If lKey < 0 Then lKey = lTrkAccidentID
        ' A key that is still negative means a cleared object was asked to reload itself. The
        ' function then returns its default False without touching the fields or ErrorMessage.
        If lKey < 0 Then Exit Function

        LoadFromDB = False


        If G_objService.DB_IsConnect = True Then


            ' LoadDataFromDB assigns the private fields directly, not through the properties, so
            ' no setter calls ChangeObjStatus while the row is read.
            If LoadDataFromDB(lKey) = False Then GoTo error_handle
            lTrkAccidentID = lKey

            LoadFromDB = True

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo error_handle

        End If

        ' Reached only on success. Setting Loaded last means later property changes move the
        ' object to Changed, so SaveToDB will issue an UPDATE for this key.
        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function

error_handle:
        ' Clearing also removes any fields that LoadDataFromDB filled before failing part way
        ' through, and it resets the key to -1 and the status to New. A failed load therefore
        ' never leaves a mix of old and new values.
        Call ClearData(False)
        ' On the no-connection path the message was just assigned. On a missing row or a runtime
        ' error, ErrorToString is appended to whatever text was already held.
        strErrorMsg = strErrorMsg & ErrorToString()

        LoadFromDB = False

    End Function

    ' 增量 Load  Copy
    ' 主动删除没有保存的修改
    ' 如果已 Load 相同数据时 忽略 否则 Clear
    ' 解决 LoadFromDB 合并刷新操作 对 InsertMode 的干扰
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Produces an unsaved copy of a stored row. On success the fields hold the row's values,
        ' the key is -1 and the status is New, so the next SaveToDB inserts. Example:
        ' CopyFromDB(15) followed by SaveToDB leaves row 15 untouched and adds a row with the same
        ' column values under a key chosen by the database.
        If lKey < 0 Then lKey = lTrkAccidentID


        ' No key was given and none is held, so this returns False without setting a message.
        If lKey < 0 Then

            CopyFromDB = False

        ElseIf lKey = lTrkAccidentID And lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded Then

            ' The same row is already loaded with no pending edits, so the fields already match
            ' the database and are not read again. The key is cleared as after a reload.
            lTrkAccidentID = -1
            lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else

            ' Reached for a different key, or for the same key when the status is not Loaded. When
            ' LoadFromDB fails, its handler has already cleared the object, so this returns False
            ' on a blank New object.
            If LoadFromDB(lKey) = True Then
                ' Dropping the key after the load is what sends the next SaveToDB down the insert
                ' branch instead of updating the source row.
                lTrkAccidentID = -1
                lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If

        End If

    End Function


    ''' <summary>
    ''' Writes the object according to lObjStatus. Returns True when the database accepted the write
    ''' or when there was nothing to write. On success the status becomes Loaded, so a second call
    ''' without edits sends no SQL. A failure leaves the status as it was, so the same save can be
    ''' retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo error_handle


        Dim tmpSQL As String


        ' The connection is checked before the status, so even a Loaded object reports failure
        ' when there is no connection.
        If G_objService.DB_IsConnect = True Then

            Select Case lObjStatus

                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew

                    tmpSQL = GetInsertSQL()

                    ' DB_GetInsertID runs the insert and returns the new key, which is stored
                    ' straight into lTrkAccidentID before it is checked.
                    lTrkAccidentID = G_objService.DB_GetInsertID(tmpSQL, False)


                    ' Only a positive key counts as success. Otherwise the key field keeps the
                    ' returned value and the status stays New, so a retry inserts again.
                    If lTrkAccidentID > 0 Then
                        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo error_handle
                    End If


                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged

                    ' The UPDATE targets the row whose key equals lTrkAccidentID and rewrites
                    ' every column, not only the ones that changed.
                    tmpSQL = GetUpdateSQL()

                    ' Success depends only on DB_ExecUpdateSQL returning True. On False the status
                    ' stays Changed.
                    If G_objService.DB_ExecUpdateSQL(tmpSQL, False) = True Then
                        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo error_handle
                    End If

                Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                ' Reached for Deleted or any other state forced through
                ' ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo error_handle

            End Select

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo error_handle

        End If

        Exit Function

error_handle:

        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current key when no argument is given, and then clears
    ''' this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo error_handle

        If lKey < 0 Then lKey = lTrkAccidentID

        ' This path returns before the handler, so its message replaces any earlier text and
        ' ErrorToString is not appended.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then

            Dim tmpSQL As String

            ' The key is a non-negative Integer converted with CStr, so only digits go into the
            ' WHERE clause.
            tmpSQL = "Delete From TrkAccident" & " Where TrkAccidentID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(tmpSQL, False) = True Then
                lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo error_handle
            End If


            Delete = True

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo error_handle

        End If

        ' The object is cleared whichever key was deleted. Example: an object holding row 12 that
        ' calls Delete(7) removes row 7 and is itself reset to a blank New object with key -1.
        Call ClearData(False)

        Exit Function

error_handle:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ' Load  业务逻辑判断
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Runs a SELECT for one key and copies the first returned row into the private fields,
        ' returning True when a row was found. It neither sets the status nor clears the fields on
        ' failure. Its only caller, LoadFromDB, does both.
        On Error GoTo error_handle


        Dim rsData As ADODB.Recordset


        ' The key is an Integer turned into text with CStr and appended to the WHERE clause.
        rsData = G_objService.DB_ExecSelectSQL("Select * From TrkAccident" & " Where TrkAccidentID = " & CStr(lKey), False)

        ' When no row is found, the recordset is closed here because this path does not reach the
        ' handler. The fields keep their earlier values until LoadFromDB clears them.
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If


        ' Numbers go through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. The
        ' results are assigned to Integer and Decimal fields by implicit conversion, which Option
        ' Strict Off permits.
        lTrkAccidentID = G_objService.SB_MyVal(rsData.Fields("TrkAccidentID").value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").value)
        lTrkCarBillID = G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").value)
        lTrkTraceID = G_objService.SB_MyVal(rsData.Fields("TrkTraceID").value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").value)
        lAcdFromType = G_objService.SB_MyVal(rsData.Fields("AcdFromType").value)
        lAcdStatusType = G_objService.SB_MyVal(rsData.Fields("AcdStatusType").value)
        strAcdIssuePsnNo = G_objService.SB_MyTrim(rsData.Fields("AcdIssuePsnNo").value)
        dtAcdIssueDate = G_objService.DB_MyDate(rsData.Fields("AcdIssueDate").value)
        lAcdInnerType = G_objService.SB_MyVal(rsData.Fields("AcdInnerType").value)
        lAcdLevel = G_objService.SB_MyVal(rsData.Fields("AcdLevel").value)
        strAcdMakAddress = G_objService.SB_MyTrim(rsData.Fields("AcdMakAddress").value)
        lAcdGenerateType = G_objService.SB_MyVal(rsData.Fields("AcdGenerateType").value)
        lOBLStatusType = G_objService.SB_MyVal(rsData.Fields("OBLStatusType").value)
        lCarStatusType = G_objService.SB_MyVal(rsData.Fields("CarStatusType").value)
        dtAcdHappenDate = G_objService.DB_MyDate(rsData.Fields("AcdHappenDate").value)
        ' AcdEventNo is read as trimmed text and converted with CInt. Text that CInt cannot
        ' convert, or a number outside Integer range, raises an error and sends control to the
        ' handler.
        lAcdEventNo = CInt(G_objService.SB_MyTrim(rsData.Fields("AcdEventNo").value))
        strAcdDescription = G_objService.SB_MyTrim(rsData.Fields("AcdDescription").value)
        strAcdAnalysis = G_objService.SB_MyTrim(rsData.Fields("AcdAnalysis").value)
        strAcdToPerson1 = G_objService.SB_MyTrim(rsData.Fields("AcdToPerson1").value)
        strAcdToCompany1 = G_objService.SB_MyTrim(rsData.Fields("AcdToCompany1").value)
        strAcdToPerson2 = G_objService.SB_MyTrim(rsData.Fields("AcdToPerson2").value)
        strAcdToCompany2 = G_objService.SB_MyTrim(rsData.Fields("AcdToCompany2").value)
        lAcdOverFlag = G_objService.SB_MyVal(rsData.Fields("AcdOverFlag").value)
        dtAcdOverDate = G_objService.DB_MyDate(rsData.Fields("AcdOverDate").value)
        strAcdOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("AcdOverPersonNo").value)
        strAcdNote = G_objService.SB_MyTrim(rsData.Fields("AcdNote").value)
        strAcdAdvise = G_objService.SB_MyTrim(rsData.Fields("AcdAdvise").value)
        strAcdSpecialNote = G_objService.SB_MyTrim(rsData.Fields("AcdSpecialNote").value)
        strAcdResult = G_objService.SB_MyTrim(rsData.Fields("AcdResult").value)
        strAcdFlowCode = G_objService.SB_MyTrim(rsData.Fields("AcdFlowCode").value)
        strAcdMstCode = G_objService.SB_MyTrim(rsData.Fields("AcdMstCode").value)
        strAcdSubCode = G_objService.SB_MyTrim(rsData.Fields("AcdSubCode").value)
        strAcdComplaint = G_objService.SB_MyTrim(rsData.Fields("AcdComplaint").value)
        strAcdCmpSource = G_objService.SB_MyTrim(rsData.Fields("AcdCmpSource").value)
        strVehicleNo = G_objService.SB_MyTrim(rsData.Fields("VehicleNo").value)
        cAcdPointStd = G_objService.SB_MyVal(rsData.Fields("AcdPointStd").value)
        cAcdPointFact = G_objService.SB_MyVal(rsData.Fields("AcdPointFact").value)
        cDeduction = G_objService.SB_MyVal(rsData.Fields("Deduction").value)
        dtAcdDispatchDate = G_objService.DB_MyDate(rsData.Fields("AcdDispatchDate").value)
        strAcdDispatchPersonNo = G_objService.SB_MyTrim(rsData.Fields("AcdDispatchPersonNo").value)
        dtAcdPurchaseDate = G_objService.DB_MyDate(rsData.Fields("AcdPurchaseDate").value)
        strAcdPurchasePersonNo = G_objService.SB_MyTrim(rsData.Fields("AcdPurchasePersonNo").value)
        dtAcdProjectManagerDate = G_objService.DB_MyDate(rsData.Fields("AcdProjectManagerDate").value)
        strAcdProjectManagerPresonNo = G_objService.SB_MyTrim(rsData.Fields("AcdProjectManagerPresonNo").value)
        dtAcdQCDate = G_objService.DB_MyDate(rsData.Fields("AcdQCDate").value)
        strAcdQCPresonNo = G_objService.SB_MyTrim(rsData.Fields("AcdQCPresonNo").value)
        dtAcdGeneralManagerDate = G_objService.DB_MyDate(rsData.Fields("AcdGeneralManagerDate").value)
        strAcdGeneralManagerPresonNo = G_objService.SB_MyTrim(rsData.Fields("AcdGeneralManagerPresonNo").value)
        strWMSOrderBillCode = G_objService.SB_MyTrim(rsData.Fields("WMSOrderBillCode").value)
        rsData.Close()
        Exit Function

error_handle:
        ' rsData is still Nothing if the SELECT call itself threw, which is why it is checked
        ' before closing.
        If Not rsData Is Nothing Then rsData.Close()


        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column except the key from the current fields. Each
    ''' column name and its value sit on the same line, so the order of lines does not matter here.
    ''' A new column still needs a line here as well as entries in GetInsertSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim UpdateSQL As String


        UpdateSQL = "Update TrkAccident" & " Set "
        ' Numbers go in unquoted through SB_FormatSQLNumber. Strings pass through
        ' SB_FormatSQLString and are wrapped in single quotes, and dates are formatted and quoted.
        UpdateSQL = UpdateSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        UpdateSQL = UpdateSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        UpdateSQL = UpdateSQL & "TrkTraceID=" & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","
        UpdateSQL = UpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' HH gives a 24-hour clock, so a time of 2:07:09 in the afternoon is written as 14:07:09,
        ' after the date part.
        UpdateSQL = UpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdFromType=" & G_objService.SB_FormatSQLNumber(lAcdFromType) & ","
        UpdateSQL = UpdateSQL & "AcdStatusType=" & G_objService.SB_FormatSQLNumber(lAcdStatusType) & ","
        UpdateSQL = UpdateSQL & "AcdIssuePsnNo='" & G_objService.SB_FormatSQLString(strAcdIssuePsnNo) & "',"
        UpdateSQL = UpdateSQL & "AcdIssueDate='" & Format(dtAcdIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdInnerType=" & G_objService.SB_FormatSQLNumber(lAcdInnerType) & ","
        UpdateSQL = UpdateSQL & "AcdLevel=" & G_objService.SB_FormatSQLNumber(lAcdLevel) & ","
        UpdateSQL = UpdateSQL & "AcdMakAddress='" & G_objService.SB_FormatSQLString(strAcdMakAddress) & "',"
        UpdateSQL = UpdateSQL & "AcdGenerateType=" & G_objService.SB_FormatSQLNumber(lAcdGenerateType) & ","
        UpdateSQL = UpdateSQL & "OBLStatusType=" & G_objService.SB_FormatSQLNumber(lOBLStatusType) & ","
        UpdateSQL = UpdateSQL & "CarStatusType=" & G_objService.SB_FormatSQLNumber(lCarStatusType) & ","
        UpdateSQL = UpdateSQL & "AcdHappenDate='" & Format(dtAcdHappenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdEventNo='" & G_objService.SB_FormatSQLNumber(lAcdEventNo) & "',"
        UpdateSQL = UpdateSQL & "AcdDescription='" & G_objService.SB_FormatSQLString(strAcdDescription) & "',"
        UpdateSQL = UpdateSQL & "AcdAnalysis='" & G_objService.SB_FormatSQLString(strAcdAnalysis) & "',"
        UpdateSQL = UpdateSQL & "AcdToPerson1='" & G_objService.SB_FormatSQLString(strAcdToPerson1) & "',"
        UpdateSQL = UpdateSQL & "AcdToCompany1='" & G_objService.SB_FormatSQLString(strAcdToCompany1) & "',"
        UpdateSQL = UpdateSQL & "AcdToPerson2='" & G_objService.SB_FormatSQLString(strAcdToPerson2) & "',"
        UpdateSQL = UpdateSQL & "AcdToCompany2='" & G_objService.SB_FormatSQLString(strAcdToCompany2) & "',"
        UpdateSQL = UpdateSQL & "AcdOverFlag=" & G_objService.SB_FormatSQLNumber(lAcdOverFlag) & ","
        UpdateSQL = UpdateSQL & "AcdOverDate='" & Format(dtAcdOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdOverPersonNo='" & G_objService.SB_FormatSQLString(strAcdOverPersonNo) & "',"
        UpdateSQL = UpdateSQL & "AcdNote='" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        UpdateSQL = UpdateSQL & "AcdResult='" & G_objService.SB_FormatSQLString(strAcdResult) & "',"
        UpdateSQL = UpdateSQL & "AcdAdvise='" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        UpdateSQL = UpdateSQL & "AcdSpecialNote='" & G_objService.SB_FormatSQLString(strAcdSpecialNote) & "',"
        UpdateSQL = UpdateSQL & "AcdFlowCode='" & G_objService.SB_FormatSQLString(strAcdFlowCode) & "',"
        UpdateSQL = UpdateSQL & "AcdMstCode='" & G_objService.SB_FormatSQLString(strAcdMstCode) & "',"
        UpdateSQL = UpdateSQL & "AcdSubCode='" & G_objService.SB_FormatSQLString(strAcdSubCode) & "',"
        UpdateSQL = UpdateSQL & "AcdComplaint='" & G_objService.SB_FormatSQLString(strAcdComplaint) & "',"
        UpdateSQL = UpdateSQL & "AcdCmpSource='" & G_objService.SB_FormatSQLString(strAcdCmpSource) & "',"
        UpdateSQL = UpdateSQL & "VehicleNo='" & G_objService.SB_FormatSQLString(strVehicleNo) & "',"
        UpdateSQL = UpdateSQL & "AcdPointStd=" & G_objService.SB_FormatSQLNumber(cAcdPointStd) & ","
        UpdateSQL = UpdateSQL & "AcdPointFact=" & G_objService.SB_FormatSQLNumber(cAcdPointFact) & ","
        UpdateSQL = UpdateSQL & "Deduction=" & G_objService.SB_FormatSQLNumber(cDeduction) & ","
        UpdateSQL = UpdateSQL & "AcdDispatchDate='" & Format(dtAcdDispatchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdDispatchPersonNo='" & G_objService.SB_FormatSQLString(strAcdDispatchPersonNo) & "',"
        UpdateSQL = UpdateSQL & "AcdPurchaseDate='" & Format(dtAcdPurchaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdPurchasePersonNo='" & G_objService.SB_FormatSQLString(strAcdPurchasePersonNo) & "',"
        UpdateSQL = UpdateSQL & "AcdProjectManagerDate='" & Format(dtAcdProjectManagerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdProjectManagerPresonNo='" & G_objService.SB_FormatSQLString(strAcdProjectManagerPresonNo) & "',"
        UpdateSQL = UpdateSQL & "AcdQCDate='" & Format(dtAcdQCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdQCPresonNo='" & G_objService.SB_FormatSQLString(strAcdQCPresonNo) & "',"
        UpdateSQL = UpdateSQL & "AcdGeneralManagerDate='" & Format(dtAcdGeneralManagerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        UpdateSQL = UpdateSQL & "AcdGeneralManagerPresonNo='" & G_objService.SB_FormatSQLString(strAcdGeneralManagerPresonNo) & "',"
        ' The last assignment has no trailing comma, so a column added after it must add a comma
        ' here.
        UpdateSQL = UpdateSQL & "WMSOrderBillCode='" & G_objService.SB_FormatSQLString(strWMSOrderBillCode) & "'"
        ' A Changed status only arises from Loaded, which LoadFromDB and SaveToDB set after a key
        ' is known, unless ObjStatus was forced. With a key of -1, this WHERE clause matches no
        ' row.
        UpdateSQL = UpdateSQL & " Where TrkAccidentID=" & CStr(lTrkAccidentID)

        GetUpdateSQL = UpdateSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT of every column except the key, which the database supplies and SaveToDB
    ''' reads back through DB_GetInsertID. Names and values are built as two separate lists, so the
    ''' n-th name must stay paired with the n-th value. This order differs from both the field
    ''' declarations and GetUpdateSQL.
    ''' </summary>
    Friend Function GetInsertSQL() As String

        Dim InsertSQL As String

        InsertSQL = "Insert Into TrkAccident ("
        InsertSQL = InsertSQL & "OrderBillID,"
        InsertSQL = InsertSQL & "TrkCarBillID,"
        InsertSQL = InsertSQL & "TrkTraceID,"
        InsertSQL = InsertSQL & "MakingPersonNo,"
        InsertSQL = InsertSQL & "MakingDate,"
        InsertSQL = InsertSQL & "AcdFromType,"
        InsertSQL = InsertSQL & "AcdStatusType,"
        InsertSQL = InsertSQL & "AcdIssuePsnNo,"
        InsertSQL = InsertSQL & "AcdIssueDate,"
        InsertSQL = InsertSQL & "AcdInnerType,"
        InsertSQL = InsertSQL & "AcdLevel,"
        InsertSQL = InsertSQL & "AcdMakAddress,"
        InsertSQL = InsertSQL & "AcdGenerateType,"
        InsertSQL = InsertSQL & "OBLStatusType,"
        InsertSQL = InsertSQL & "CarStatusType,"
        InsertSQL = InsertSQL & "AcdHappenDate,"
        InsertSQL = InsertSQL & "AcdEventNo,"
        InsertSQL = InsertSQL & "AcdDescription,"
        InsertSQL = InsertSQL & "AcdAnalysis,"
        InsertSQL = InsertSQL & "AcdToPerson1,"
        InsertSQL = InsertSQL & "AcdToCompany1,"
        InsertSQL = InsertSQL & "AcdToPerson2,"
        InsertSQL = InsertSQL & "AcdToCompany2,"
        InsertSQL = InsertSQL & "AcdOverFlag,"
        InsertSQL = InsertSQL & "AcdOverDate,"
        InsertSQL = InsertSQL & "AcdOverPersonNo,"
        InsertSQL = InsertSQL & "AcdNote,"
        ' In both lists, AcdMstCode through AcdCmpSource come before AcdAdvise, and AcdFlowCode
        ' sits between AcdPointFact and Deduction. Moving a line in one list requires the same
        ' move in the other.
        InsertSQL = InsertSQL & "AcdMstCode,"
        InsertSQL = InsertSQL & "AcdSubCode,"
        InsertSQL = InsertSQL & "AcdComplaint,"
        InsertSQL = InsertSQL & "AcdCmpSource,"
        InsertSQL = InsertSQL & "AcdAdvise,"
        InsertSQL = InsertSQL & "AcdSpecialNote,"
        InsertSQL = InsertSQL & "AcdResult,"
        InsertSQL = InsertSQL & "VehicleNo,"
        InsertSQL = InsertSQL & "AcdPointStd,"
        InsertSQL = InsertSQL & "AcdPointFact,"
        InsertSQL = InsertSQL & "AcdFlowCode,"
        InsertSQL = InsertSQL & "Deduction,"
        InsertSQL = InsertSQL & "AcdDispatchDate,"
        InsertSQL = InsertSQL & "AcdDispatchPersonNo,"
        InsertSQL = InsertSQL & "AcdPurchaseDate,"
        InsertSQL = InsertSQL & "AcdPurchasePersonNo,"
        InsertSQL = InsertSQL & "AcdProjectManagerDate,"
        InsertSQL = InsertSQL & "AcdProjectManagerPresonNo,"
        InsertSQL = InsertSQL & "AcdQCDate,"
        InsertSQL = InsertSQL & "AcdQCPresonNo,"
        InsertSQL = InsertSQL & "AcdGeneralManagerDate,"
        InsertSQL = InsertSQL & "AcdGeneralManagerPresonNo,"
        ' The last column name has no trailing comma, and neither does the last value below.
        InsertSQL = InsertSQL & "WMSOrderBillCode"

        InsertSQL = InsertSQL & ") Values("

        ' After ClearData, these first three values are -1 and the integer type columns are 0,
        ' unless the caller has set them.
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdFromType) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdStatusType) & ","
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdIssuePsnNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtAcdIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdInnerType) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdLevel) & ","
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdMakAddress) & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdGenerateType) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lOBLStatusType) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lCarStatusType) & ","
        InsertSQL = InsertSQL & "'" & Format(dtAcdHappenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLNumber(lAcdEventNo) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdDescription) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdAnalysis) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdToPerson1) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdToCompany1) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdToPerson2) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdToCompany2) & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(lAcdOverFlag) & ","
        InsertSQL = InsertSQL & "'" & Format(dtAcdOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdOverPersonNo) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdMstCode) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdSubCode) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdComplaint) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdCmpSource) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdSpecialNote) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdResult) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strVehicleNo) & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(cAcdPointStd) & ","
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(cAcdPointFact) & ","
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdFlowCode) & "',"
        InsertSQL = InsertSQL & G_objService.SB_FormatSQLNumber(cDeduction) & ","
        InsertSQL = InsertSQL & "'" & Format(dtAcdDispatchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdDispatchPersonNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtAcdPurchaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdPurchasePersonNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtAcdProjectManagerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdProjectManagerPresonNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtAcdQCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdQCPresonNo) & "',"
        InsertSQL = InsertSQL & "'" & Format(dtAcdGeneralManagerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdGeneralManagerPresonNo) & "',"
        InsertSQL = InsertSQL & "'" & G_objService.SB_FormatSQLString(strWMSOrderBillCode) & "'"

        InsertSQL = InsertSQL & ")"

        GetInsertSQL = InsertSQL

    End Function

    ''' <summary>
    ''' Resets every field to its blank value and the status to New, discarding the key. It is
    ''' called by LoadFromDB on failure, by Delete after a successful delete, and by the constructor
    ''' through SetDefaultNew. It does not touch ErrorMessage.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' The status is set first because the five Acd code fields below are assigned through
        ' their properties. ChangeObjStatus leaves a New status as it is, so those assignments
        ' cannot move the object to Changed.
        lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
        ' -1 is the no-row key that LoadFromDB, CopyFromDB and Delete test for.
        lTrkAccidentID = -1
        lOrderBillID = -1
        lTrkCarBillID = -1
        lTrkTraceID = -1
        strMakingPersonNo = ""

        ' Every date is reset to the same placeholder parsed by CDate, which the SQL builders then
        ' write like any other date.
        dtMakingDate = CDate("1900-01-01")
        lAcdFromType = 0
        lAcdStatusType = 0
        strAcdIssuePsnNo = ""

        dtAcdIssueDate = CDate("1900-01-01")
        lAcdInnerType = 0
        lAcdLevel = 0
        strAcdMakAddress = ""
        lAcdGenerateType = 0
        lOBLStatusType = 0
        lCarStatusType = 0
        dtAcdHappenDate = CDate("1900-01-01")
        lAcdEventNo = 0
        strAcdDescription = ""
        strAcdAnalysis = ""
        strAcdToPerson1 = ""
        strAcdToCompany1 = ""
        strAcdToPerson2 = ""
        strAcdToCompany2 = ""
        lAcdOverFlag = 0
        dtAcdOverDate = CDate("1900-01-01")
        strAcdOverPersonNo = ""
        strAcdNote = ""

        strAcdAdvise = ""
        strAcdSpecialNote = ""
        strAcdResult = ""

        AcdFlowCode = ""
        AcdMstCode = ""
        AcdSubCode = ""
        AcdComplaint = ""
        AcdCmpSource = ""

        strVehicleNo = ""

        cAcdPointStd = 0
        cAcdPointFact = 0
        cDeduction = 0


        dtAcdDispatchDate = CDate("1900-01-01")

        strAcdDispatchPersonNo = ""


        dtAcdPurchaseDate = CDate("1900-01-01")

        strAcdPurchasePersonNo = ""


        dtAcdProjectManagerDate = CDate("1900-01-01")

        strAcdProjectManagerPresonNo = ""


        dtAcdQCDate = CDate("1900-01-01")

        strAcdQCPresonNo = ""

        dtAcdGeneralManagerDate = CDate("1900-01-01")

        strAcdGeneralManagerPresonNo = ""

        strWMSOrderBillCode = ""

    End Sub


    ''' <summary>
    ''' Called only from the constructor; it delegates to ClearData with the default argument.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Moves Loaded to Changed and leaves every other state alone. A New object stays New after
    ''' edits, so SaveToDB still inserts it. A Deleted one stays Deleted, which makes SaveToDB fail.
    ''' Example: after LoadFromDB(42), giving AcdLevel a different value flips the status to
    ''' Changed, and the next SaveToDB updates row 42.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus

            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew

            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged

            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusDeleted

        End Select

    End Sub

End Class
