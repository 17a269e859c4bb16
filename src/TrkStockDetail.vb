' Maps one TrkStockDetail table row onto an object and moves it to and from the database through
' G_objService. SetService installs that service only when it reports a live connection, and each
' database method here reads G_objService first, so it has to be set before any of them run.
' LoadFromDB fills the fields through LoadDataFromDB and marks the object Loaded. Property setters
' then move it to Changed through ChangeObjStatus, and SaveToDB picks GetInsertSQL or GetUpdateSQL
' from that status and returns the object to Loaded. CopyFromDB turns a stored row into a New
' object so the next save inserts another row, and Delete removes a row and resets the fields
' through ClearData.
Imports AWSysBase
Imports System.Math
''' <summary>
''' Holds one TrkStockDetail row. The status field drives SaveToDB: New inserts, Changed updates,
''' and Loaded writes nothing. Every property setter except TrkStockDetailID and ObjStatus moves
''' Loaded to Changed.
''' </summary>
Public Class TrkStockDetail
    Inherits SysBaseCargo

    ''' <summary>
    ''' ClearData sets this to New, while LoadFromDB and a successful save set it to Loaded, and
    ''' ChangeObjStatus moves Loaded to Changed; SaveToDB reads nothing else to choose its
    ''' statement.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The failure paths below only append to this and never reset it, so after two failed calls it
    ''' holds both messages; clear ErrorMessage before a call to see only that call's error.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means no row yet. ClearData and CopyFromDB set it to -1, a successful insert
    ''' replaces it with the key from DB_GetInsertID, and LoadFromDB, CopyFromDB and Delete use it
    ''' when no key is passed.
    ''' </summary>
    Private lTrkStockDetailID As Integer

    ''' <summary>
    ''' The four reference keys start at -1 after ClearData and are written to the database as plain
    ''' numbers even while still -1.
    ''' </summary>
    Private lTrkTransItemID As Integer

    Private lTrkCargoItemID As Integer

    Private lTrkStockItemID As Integer

    Private lTrkStockID As Integer

    ''' <summary>
    ''' The three type and flag codes start at 0 after ClearData and are stored and written as
    ''' numbers with no range check here.
    ''' </summary>
    Private lStockDtlInOutType As Integer

    Private lStockDtlType As Integer

    Private lStockCvtFlag As Integer

    ''' <summary>
    ''' Every Decimal amount starts at 0 after ClearData and is written through SB_FormatSQLNumber;
    ''' none is checked for sign or range in this class.
    ''' </summary>
    Private cStockDtlPkgQty As Decimal

    Private cStockDtlQty As Decimal

    Private cStockDtlWT As Decimal

    Private cStockDtlVol As Decimal

    Private cStockDtlPrePkgQty As Decimal

    Private cStockDtlPreQty As Decimal

    Private cStockDtlPreWT As Decimal

    Private cStockDtlPreVol As Decimal

    Private dtMakingDate As DateTime

    Private strMakingPersonNo As String

    ''' <summary>
    ''' ClearData sets this to -1, and it is saved as that number unless a caller sets another row's
    ''' key.
    ''' </summary>
    Private lFromStockDetailID As Integer

    Private cStockDtlBadQty As Decimal

    Private cStockDtlBadWT As Decimal

    Private cStockDtlBadVol As Decimal

    ''' <summary>
    ''' The field, the property and the column text in LoadDataFromDB, GetUpdateSQL and GetInsertSQL
    ''' all use the spelling StickDtlSmallQty, so changing the column text means changing all three
    ''' places together.
    ''' </summary>
    Private cStickDtlSmallQty As Decimal

    Private cStockDtlSmallWT As Decimal

    Private cStockDtlSmallVol As Decimal

    ''' <summary>
    ''' Because ClearData runs here, a fresh object starts New with ID -1, and its first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' On False the previous G_objService stays in place. objSvc is called before any check, so it
    ''' must not be Nothing.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' This assignment bypasses ChangeObjStatus, so callers can force any state, including
            ' Loaded after their own save.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Changing the key does not mark the object Changed. An update is keyed on this value, so
    ''' setting it on a Loaded object and then saving writes nothing.
    ''' </summary>
    Public Property TrkStockDetailID() As Integer
        Get
            Return lTrkStockDetailID
        End Get
        Set(ByVal value As Integer)
            lTrkStockDetailID = value
        End Set
    End Property



    Public Property TrkTransItemID() As Integer
        Get
            Return lTrkTransItemID
        End Get
        Set(ByVal value As Integer)
            ' The status changes only when the value really differs, so assigning the same value
            ' keeps a Loaded object clean. The other setters below follow the same rule.
            If lTrkTransItemID <> value Then
                lTrkTransItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property TrkCargoItemID() As Integer
        Get
            Return lTrkCargoItemID
        End Get
        Set(ByVal value As Integer)
            If lTrkCargoItemID <> value Then
                lTrkCargoItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property TrkStockItemID() As Integer
        Get
            Return lTrkStockItemID
        End Get
        Set(ByVal value As Integer)
            If lTrkStockItemID <> value Then
                lTrkStockItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property TrkStockID() As Integer
        Get
            Return lTrkStockID
        End Get
        Set(ByVal value As Integer)
            If lTrkStockID <> value Then
                lTrkStockID = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlInOutType() As Integer
        Get
            Return lStockDtlInOutType
        End Get
        Set(ByVal value As Integer)
            If lStockDtlInOutType <> value Then
                lStockDtlInOutType = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlType() As Integer
        Get
            Return lStockDtlType
        End Get
        Set(ByVal value As Integer)
            If lStockDtlType <> value Then
                lStockDtlType = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockCvtFlag() As Integer
        Get
            Return lStockCvtFlag
        End Get
        Set(ByVal value As Integer)
            If lStockCvtFlag <> value Then
                lStockCvtFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlPkgQty() As Decimal
        Get
            Return cStockDtlPkgQty
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality compares by value, so assigning 1.00 over a stored 1.0 counts as no
            ' change and a Loaded object stays Loaded.
            If cStockDtlPkgQty <> value Then
                cStockDtlPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlQty() As Decimal
        Get
            Return cStockDtlQty
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlQty <> value Then
                cStockDtlQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlWT() As Decimal
        Get
            Return cStockDtlWT
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlWT <> value Then
                cStockDtlWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlVol() As Decimal
        Get
            Return cStockDtlVol
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlVol <> value Then
                cStockDtlVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlPrePkgQty() As Decimal
        Get
            Return cStockDtlPrePkgQty
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlPrePkgQty <> value Then
                cStockDtlPrePkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlPreQty() As Decimal
        Get
            Return cStockDtlPreQty
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlPreQty <> value Then
                cStockDtlPreQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlPreWT() As Decimal
        Get
            Return cStockDtlPreWT
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlPreWT <> value Then
                cStockDtlPreWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlPreVol() As Decimal
        Get
            Return cStockDtlPreVol
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlPreVol <> value Then
                cStockDtlPreVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As DateTime)
            ' Any difference in the DateTime, down to ticks, marks the object Changed, even where
            ' the saved text would be the same, because GetUpdateSQL drops fractions of a second.
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing over an
            ' empty MakingPersonNo does not mark the object Changed.
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property FromStockDetailID() As Integer
        Get
            Return lFromStockDetailID
        End Get
        Set(ByVal value As Integer)
            If lFromStockDetailID <> value Then
                lFromStockDetailID = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlBadQty() As Decimal
        Get
            Return cStockDtlBadQty
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlBadQty <> value Then
                cStockDtlBadQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlBadWT() As Decimal
        Get
            Return cStockDtlBadWT
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlBadWT <> value Then
                cStockDtlBadWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlBadVol() As Decimal
        Get
            Return cStockDtlBadVol
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlBadVol <> value Then
                cStockDtlBadVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StickDtlSmallQty() As Decimal
        Get
            Return cStickDtlSmallQty
        End Get
        Set(ByVal value As Decimal)
            If cStickDtlSmallQty <> value Then
                cStickDtlSmallQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlSmallWT() As Decimal
        Get
            Return cStockDtlSmallWT
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlSmallWT <> value Then
                cStockDtlSmallWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property StockDtlSmallVol() As Decimal
        Get
            Return cStockDtlSmallVol
        End Get
        Set(ByVal value As Decimal)
            If cStockDtlSmallVol <> value Then
                cStockDtlSmallVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property



    ''' <summary>
    ''' Example: after ClearData the ID is -1, so LoadFromDB() with no key returns False at once and
    ''' leaves ErrorMessage untouched. LoadFromDB(42) reads row 42 and, on success, leaves ID 42 and
    ''' status Loaded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lTrkStockDetailID
        If lKey < 0 Then Return False

        Dim bReturn As Boolean = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row matches, and that case takes the same L1
            ' path as a runtime error.
            If Not LoadDataFromDB(lKey) Then GoTo L1

            lTrkStockDetailID = lKey

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Loaded is set only after a successful load, so a freshly loaded object saves nothing
        ' until a property changes.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded

        Return bReturn

' Every failure, whether no connection, no matching row or a runtime error during the read, ends
' here. ClearData wipes the fields, so a failed load leaves a New object with ID -1 rather than
' the previous data.
L1:
        '   数据清零
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    ''' <summary>
    ''' Loads a row and detaches it from its key, so the object becomes a template for a new row
    ''' with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkStockDetailID
        If lKey < 0 Then Return False

        ' When the requested row is the one already loaded and unedited, the fields already hold
        ' it, so no query runs. A Changed object skips this shortcut and reloads, which discards
        ' its edits.
        If lKey = lTrkStockDetailID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkStockDetailID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' A failed load has already cleared the object through LoadFromDB's L1 path, so a False
        ' here leaves it New with ID -1.
        If Not LoadFromDB(lKey) Then Return False

        ' With ID -1 and status New, the next SaveToDB runs an insert, which gives a second row
        ' with the same values and a new key.
        lTrkStockDetailID = -1
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

        Return True

    End Function

    ''' <summary>
    ''' Returns True without touching the database when the status is Loaded. Any status other than
    ''' New, Changed or Loaded fails with an error message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Each failure sets a message and jumps to L2, which appends the runtime error text and
        ' returns False. The status stays as it was, so the caller can call SaveToDB again.
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()

                    ' The insert and the fetch of its key happen in this one service call, and the
                    ' result becomes this object's ID. A result of 0 or less counts as a failed
                    ' insert.
                    lTrkStockDetailID = G_objService.DB_GetInsertID(strSQL, False)

                    If lTrkStockDetailID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    ' The update rewrites every column, not only the edited ones, keyed on the
                    ' current TrkStockDetailID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    Return True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Example: Delete() on loaded row 42 deletes row 42, and ClearData then leaves this object New
    ''' with ID -1. Delete(7) on the same object removes row 7 and still clears this object's own
    ''' fields.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lTrkStockDetailID

        ' After a successful Delete() the ID is -1, so a second Delete() on the same object stops
        ' here with a message and never reaches the database.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"

            Return False
        End If

        Dim bReturn As Boolean = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From TrkStockDetail Where TrkStockDetailID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets New again along with every field, so this object ends as a
                ' blank new record after a delete.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '   数据清零
        ClearData()

        Return bReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function

    ''' <summary>
    ''' Copies one row into the fields without touching the status; LoadFromDB sets Loaded
    ''' afterwards. The key is an Integer joined into the SELECT, so the query text always holds a
    ''' plain number.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim bReturn As Boolean = False

        Dim objRs As ADODB.Recordset
        objRs = G_objService.DB_ExecSelectSQL("Select * From TrkStockDetail Where TrkStockDetailID = " & lKey, False)

        ' When no row matches, the recordset is closed and Exit Function returns the Boolean
        ' default False, which LoadFromDB treats as a failed load.
        If objRs.EOF Then
            bReturn = False
            objRs.Close()
            Exit Function
        Else
            bReturn = True
        End If

        ' Numeric columns go through SB_MyVal, the date through DB_MyDate and the text through
        ' SB_MyTrim. The read order need not match the SQL builders, but every added column must
        ' appear here, in ClearData and in both builders.
        lTrkStockDetailID = G_objService.SB_MyVal(objRs.Fields("TrkStockDetailID").Value)

        lTrkTransItemID = G_objService.SB_MyVal(objRs.Fields("TrkTransItemID").Value)


        lTrkCargoItemID = G_objService.SB_MyVal(objRs.Fields("TrkCargoItemID").Value)


        lTrkStockItemID = G_objService.SB_MyVal(objRs.Fields("TrkStockItemID").Value)


        lTrkStockID = G_objService.SB_MyVal(objRs.Fields("TrkStockID").Value)


        lStockDtlInOutType = G_objService.SB_MyVal(objRs.Fields("StockDtlInOutType").Value)


        lStockDtlType = G_objService.SB_MyVal(objRs.Fields("StockDtlType").Value)


        lStockCvtFlag = G_objService.SB_MyVal(objRs.Fields("StockCvtFlag").Value)


        cStockDtlPkgQty = G_objService.SB_MyVal(objRs.Fields("StockDtlPkgQty").Value)


        cStockDtlQty = G_objService.SB_MyVal(objRs.Fields("StockDtlQty").Value)


        cStockDtlWT = G_objService.SB_MyVal(objRs.Fields("StockDtlWT").Value)


        cStockDtlVol = G_objService.SB_MyVal(objRs.Fields("StockDtlVol").Value)


        cStockDtlPrePkgQty = G_objService.SB_MyVal(objRs.Fields("StockDtlPrePkgQty").Value)


        cStockDtlPreQty = G_objService.SB_MyVal(objRs.Fields("StockDtlPreQty").Value)


        cStockDtlPreWT = G_objService.SB_MyVal(objRs.Fields("StockDtlPreWT").Value)


        cStockDtlPreVol = G_objService.SB_MyVal(objRs.Fields("StockDtlPreVol").Value)


        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)


        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)


        lFromStockDetailID = G_objService.SB_MyVal(objRs.Fields("FromStockDetailID").Value)


        cStockDtlBadQty = G_objService.SB_MyVal(objRs.Fields("StockDtlBadQty").Value)


        cStockDtlBadWT = G_objService.SB_MyVal(objRs.Fields("StockDtlBadWT").Value)


        cStockDtlBadVol = G_objService.SB_MyVal(objRs.Fields("StockDtlBadVol").Value)


        cStickDtlSmallQty = G_objService.SB_MyVal(objRs.Fields("StickDtlSmallQty").Value)


        cStockDtlSmallWT = G_objService.SB_MyVal(objRs.Fields("StockDtlSmallWT").Value)


        cStockDtlSmallVol = G_objService.SB_MyVal(objRs.Fields("StockDtlSmallVol").Value)


        objRs.Close()
        Return bReturn

' objRs is Nothing when the SELECT itself raised, so it is closed only when it exists. A read that
' fails partway leaves the earlier fields overwritten, and LoadFromDB then clears them all.
L0:
        If Not objRs Is Nothing Then objRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function

    ''' <summary>
    ''' Builds one UPDATE from the fields as they are at call time. It sets every column except the
    ''' key, in the same order as GetInsertSQL, and only the last assignment has no trailing comma.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TrkStockDetail Set "

        strSQL = strSQL & "TrkTransItemID=" & G_objService.SB_FormatSQLNumber(lTrkTransItemID) & ","

        strSQL = strSQL & "TrkCargoItemID=" & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","

        strSQL = strSQL & "TrkStockItemID=" & G_objService.SB_FormatSQLNumber(lTrkStockItemID) & ","

        strSQL = strSQL & "TrkStockID=" & G_objService.SB_FormatSQLNumber(lTrkStockID) & ","

        strSQL = strSQL & "StockDtlInOutType=" & G_objService.SB_FormatSQLNumber(lStockDtlInOutType) & ","

        strSQL = strSQL & "StockDtlType=" & G_objService.SB_FormatSQLNumber(lStockDtlType) & ","

        strSQL = strSQL & "StockCvtFlag=" & G_objService.SB_FormatSQLNumber(lStockCvtFlag) & ","

        strSQL = strSQL & "StockDtlPkgQty=" & G_objService.SB_FormatSQLNumber(cStockDtlPkgQty) & ","

        strSQL = strSQL & "StockDtlQty=" & G_objService.SB_FormatSQLNumber(cStockDtlQty) & ","

        strSQL = strSQL & "StockDtlWT=" & G_objService.SB_FormatSQLNumber(cStockDtlWT) & ","

        strSQL = strSQL & "StockDtlVol=" & G_objService.SB_FormatSQLNumber(cStockDtlVol) & ","

        strSQL = strSQL & "StockDtlPrePkgQty=" & G_objService.SB_FormatSQLNumber(cStockDtlPrePkgQty) & ","

        strSQL = strSQL & "StockDtlPreQty=" & G_objService.SB_FormatSQLNumber(cStockDtlPreQty) & ","

        strSQL = strSQL & "StockDtlPreWT=" & G_objService.SB_FormatSQLNumber(cStockDtlPreWT) & ","

        strSQL = strSQL & "StockDtlPreVol=" & G_objService.SB_FormatSQLNumber(cStockDtlPreVol) & ","

        ' The date is written as quoted text in yyyy-MM-dd HH:mm:ss form, so anything finer than a
        ' second is not saved.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        ' The person number is passed through SB_FormatSQLString and wrapped in single quotes
        ' here; the numeric columns are written without quotes.
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & "FromStockDetailID=" & G_objService.SB_FormatSQLNumber(lFromStockDetailID) & ","

        strSQL = strSQL & "StockDtlBadQty=" & G_objService.SB_FormatSQLNumber(cStockDtlBadQty) & ","

        strSQL = strSQL & "StockDtlBadWT=" & G_objService.SB_FormatSQLNumber(cStockDtlBadWT) & ","

        strSQL = strSQL & "StockDtlBadVol=" & G_objService.SB_FormatSQLNumber(cStockDtlBadVol) & ","

        strSQL = strSQL & "StickDtlSmallQty=" & G_objService.SB_FormatSQLNumber(cStickDtlSmallQty) & ","

        strSQL = strSQL & "StockDtlSmallWT=" & G_objService.SB_FormatSQLNumber(cStockDtlSmallWT) & ","

        strSQL = strSQL & "StockDtlSmallVol=" & G_objService.SB_FormatSQLNumber(cStockDtlSmallVol) & ""

        ' The WHERE clause uses the key held in memory, so the statement targets whatever row
        ' TrkStockDetailID names at call time.
        strSQL = strSQL & " Where TrkStockDetailID=" & lTrkStockDetailID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list are two parallel sequences of 24 entries, and the nth
    ''' value fills the nth column. A column added to one list has to go into the other at the same
    ''' position. TrkStockDetailID is left out, and SaveToDB takes the key from DB_GetInsertID
    ''' instead.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TrkStockDetail ("

        strSQL = strSQL & "TrkTransItemID,"

        strSQL = strSQL & "TrkCargoItemID,"

        strSQL = strSQL & "TrkStockItemID,"

        strSQL = strSQL & "TrkStockID,"

        strSQL = strSQL & "StockDtlInOutType,"

        strSQL = strSQL & "StockDtlType,"

        strSQL = strSQL & "StockCvtFlag,"

        strSQL = strSQL & "StockDtlPkgQty,"

        strSQL = strSQL & "StockDtlQty,"

        strSQL = strSQL & "StockDtlWT,"

        strSQL = strSQL & "StockDtlVol,"

        strSQL = strSQL & "StockDtlPrePkgQty,"

        strSQL = strSQL & "StockDtlPreQty,"

        strSQL = strSQL & "StockDtlPreWT,"

        strSQL = strSQL & "StockDtlPreVol,"

        strSQL = strSQL & "MakingDate,"

        strSQL = strSQL & "MakingPersonNo,"

        strSQL = strSQL & "FromStockDetailID,"

        strSQL = strSQL & "StockDtlBadQty,"

        strSQL = strSQL & "StockDtlBadWT,"

        strSQL = strSQL & "StockDtlBadVol,"

        strSQL = strSQL & "StickDtlSmallQty,"

        strSQL = strSQL & "StockDtlSmallWT,"

        strSQL = strSQL & "StockDtlSmallVol"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkTransItemID) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkStockItemID) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkStockID) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockDtlInOutType) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockDtlType) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockCvtFlag) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlPkgQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlWT) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlVol) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlPrePkgQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlPreQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlPreWT) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlPreVol) & ","

        ' The date and the person number are the only quoted values, in the same positions as
        ' MakingDate and MakingPersonNo in the column list above.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lFromStockDetailID) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlBadQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlBadWT) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlBadVol) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStickDtlSmallQty) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlSmallWT) & ","

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockDtlSmallVol) & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets to a blank New object. The reference keys and FromStockDetailID become -1, the codes
    ''' and amounts 0, and the text empty. The fields are written directly rather than through the
    ''' properties, so ChangeObjStatus never runs, and the status is simply set to New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

        lTrkStockDetailID = -1

        lTrkTransItemID = -1

        lTrkCargoItemID = -1

        lTrkStockItemID = -1

        lTrkStockID = -1

        lStockDtlInOutType = 0

        lStockDtlType = 0

        lStockCvtFlag = 0

        cStockDtlPkgQty = 0

        cStockDtlQty = 0

        cStockDtlWT = 0

        cStockDtlVol = 0

        cStockDtlPrePkgQty = 0

        cStockDtlPreQty = 0

        cStockDtlPreWT = 0

        cStockDtlPreVol = 0

        ' Every object that was never loaded, and every one that a failed load or a delete has
        ' reset, carries this fixed date, and a save writes it as it stands.
        dtMakingDate = "1900-01-01"

        strMakingPersonNo = ""

        lFromStockDetailID = -1

        cStockDtlBadQty = 0

        cStockDtlBadWT = 0

        cStockDtlBadVol = 0

        cStickDtlSmallQty = 0

        cStockDtlSmallWT = 0

        cStockDtlSmallVol = 0

    End Sub

    ''' <summary>
    ''' New calls this, so a new object has the same state as one reset by ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded becomes Changed. A New object stays New so it is still inserted, and an object
    ''' already Changed or marked Delete keeps its status.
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
