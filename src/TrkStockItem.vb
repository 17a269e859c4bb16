' Keeps one row of the TrkStockItem table in memory and moves it to and from the database through
' the service in G_objService, which SetService fills and every database method reads. Each data
' property setter marks a loaded object as changed, and lObjStatus then decides what SaveToDB
' does: insert a new row, update the existing one, or write nothing. LoadFromDB and CopyFromDB
' read a row through LoadDataFromDB, and CopyFromDB then detaches the copy so that it saves as a
' new row. Delete removes a row by key and resets the fields through ClearData. The database
' methods report failure by returning False, and most of them also append text to ErrorMessage.
Option Explicit

Imports AWSysBase.SysConst

Public Class TrkStockItem
    Inherits AWSysBase.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB dispatches on. New means there is no row yet, so SaveToDB
    ''' inserts; Loaded means the fields match the row; Changed means a setter altered a loaded
    ''' object, so SaveToDB updates. LoadFromDB and SaveToDB set Loaded, ClearData, CopyFromDB and
    ''' Delete set New, and ChangeObjStatus moves only Loaded to Changed.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text shared by all methods. Failures append to it, and only the ErrorMessage setter
    ''' replaces it, so after several failed calls it holds all their messages one after another.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Starts each instance in the New state with IDs of -1 and zeroed amounts, so an object saved
    ''' at once becomes an insert.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports an open database connection. On False the previous
    ''' G_objService stays in place, so callers need to check the result before relying on
    ''' LoadFromDB, SaveToDB or Delete.
    ''' </summary>
    Public Function SetService(objSvc As AWSysBase.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
            Exit Function
        End If

    End Function

    Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As AWSysBase.SysConst.SysObjStatusConstants)
            ' Assigning the status here bypasses ChangeObjStatus, so setting Loaded makes the next
            ' SaveToDB write nothing and setting New makes it insert.
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal strErrorMsgIn As String)
            ' Replaces the accumulated text outright; this is the only way to reset it between
            ' calls.
            strErrorMsg = strErrorMsgIn
        End Set
    End Property
    
    Private lTrkStockItemID As Integer ''仓库货物表识单号
    
    Public Property TrkStockItemID() As Integer
        Get
            TrkStockItemID = lTrkStockItemID
        End Get
        Set(ByVal Data As Integer)
            lTrkStockItemID = Data
        End Set
    End Property

    Private lTrkStockID As Integer ''TrkStock.TrkStockID
    
    Public Property TrkStockID() As Integer
        Get
            TrkStockID = lTrkStockID
        End Get
        Set(ByVal Data As Integer)
            ' Every data setter below follows this pattern: it assigns only when the value
            ' differs, and only then calls ChangeObjStatus. Reassigning the same value therefore
            ' keeps a Loaded object out of the Changed state and avoids an UPDATE.
            If lTrkStockID <> Data Then ''TrkStock.TrkStockID
                lTrkStockID = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private lTrkCargoItemID As Integer ''TrkCargoItem.TrkCargoItemID
    
    Public Property TrkCargoItemID() As Integer
        Get
            TrkCargoItemID = lTrkCargoItemID
        End Get
        Set(ByVal Data As Integer)
            If lTrkCargoItemID <> Data Then ''TrkCargoItem.TrkCargoItemID
                lTrkCargoItemID = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private lStockItemStkType As Integer ''货物状态（0-在库，其它-临时库存状态）
    
    Public Property StockItemStkType() As Integer
        Get
            StockItemStkType = lStockItemStkType
        End Get
        Set(ByVal Data As Integer)
            ' Stored as given; nothing in this class checks the value against the listed meanings,
            ' and ClearData resets it to 0.
            If lStockItemStkType <> Data Then ''货物状态（0-在库，其它-临时库存状态）
                lStockItemStkType = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The In, Out, PreIn and PreOut groups each carry a package count, quantity, weight and volume
    ''' as Decimal. ClearData zeroes all sixteen, and LoadDataFromDB fills them through SB_MyVal.
    ''' </summary>
    Private cStockItemInPkgQty As Decimal ''入包装件数
    
    Public Property StockItemInPkgQty() As Decimal
        Get
            StockItemInPkgQty = cStockItemInPkgQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemInPkgQty <> Data Then ''入包装件数
                cStockItemInPkgQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemInQty As Decimal ''入数量
    
    Public Property StockItemInQty() As Decimal
        Get
            StockItemInQty = cStockItemInQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemInQty <> Data Then ''入数量
                cStockItemInQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemInWT As Decimal ''入重量
    
    Public Property StockItemInWT() As Decimal
        Get
            StockItemInWT = cStockItemInWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemInWT <> Data Then ''入重量
                cStockItemInWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemInVol As Decimal ''入体积
    
    Public Property StockItemInVol() As Decimal
        Get
            StockItemInVol = cStockItemInVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemInVol <> Data Then ''入体积
                cStockItemInVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemOutPkgQty As Decimal ''出包装件数
    
    Public Property StockItemOutPkgQty() As Decimal
        Get
            StockItemOutPkgQty = cStockItemOutPkgQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemOutPkgQty <> Data Then ''出包装件数
                cStockItemOutPkgQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemOutQty As Decimal ''出数量
    
    Public Property StockItemOutQty() As Decimal
        Get
            StockItemOutQty = cStockItemOutQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemOutQty <> Data Then ''出数量
                cStockItemOutQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemOutWT As Decimal ''出重量
    
    Public Property StockItemOutWT() As Decimal
        Get
            StockItemOutWT = cStockItemOutWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemOutWT <> Data Then ''出重量
                cStockItemOutWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemOutVol As Decimal ''出体积
    
    Public Property StockItemOutVol() As Decimal
        Get
            StockItemOutVol = cStockItemOutVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemOutVol <> Data Then ''出体积
                cStockItemOutVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreInPkgQty As Decimal ''预入包装件数
    
    Public Property StockItemPreInPkgQty() As Decimal
        Get
            StockItemPreInPkgQty = cStockItemPreInPkgQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreInPkgQty <> Data Then ''预入包装件数
                cStockItemPreInPkgQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreInQty As Decimal ''预入数量
    
    Public Property StockItemPreInQty() As Decimal
        Get
            StockItemPreInQty = cStockItemPreInQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreInQty <> Data Then ''预入数量
                cStockItemPreInQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreInWT As Decimal ''预入重量
    
    Public Property StockItemPreInWT() As Decimal
        Get
            StockItemPreInWT = cStockItemPreInWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreInWT <> Data Then ''预入重量
                cStockItemPreInWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreInVol As Decimal ''预入体积
    
    Public Property StockItemPreInVol() As Decimal
        Get
            StockItemPreInVol = cStockItemPreInVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreInVol <> Data Then ''预入体积
                cStockItemPreInVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreOutPkgQty As Decimal ''预出包装件数
    
    Public Property StockItemPreOutPkgQty() As Decimal
        Get
            StockItemPreOutPkgQty = cStockItemPreOutPkgQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreOutPkgQty <> Data Then ''预出包装件数
                cStockItemPreOutPkgQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreOutQty As Decimal ''预出数量
    
    Public Property StockItemPreOutQty() As Decimal
        Get
            StockItemPreOutQty = cStockItemPreOutQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreOutQty <> Data Then ''预出数量
                cStockItemPreOutQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreOutWT As Decimal ''预出重量
    
    Public Property StockItemPreOutWT() As Decimal
        Get
            StockItemPreOutWT = cStockItemPreOutWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreOutWT <> Data Then ''预出重量
                cStockItemPreOutWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemPreOutVol As Decimal ''预出体积
    
    Public Property StockItemPreOutVol() As Decimal
        Get
            StockItemPreOutVol = cStockItemPreOutVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemPreOutVol <> Data Then ''预出体积
                cStockItemPreOutVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtMakingDate As Date ''作业时间
    
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Data As Date)
            ' The comparison uses the full Date value, so a time that differs only in seconds
            ' still counts as a change and marks a loaded object Changed.
            If dtMakingDate <> Data Then ''作业时间
                dtMakingDate = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strMakingPersonNo As String ''作业人员
    
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Data As String)
            ' Written to SQL inside single quotes after SB_FormatSQLString, unlike the numeric
            ' fields, which go through SB_FormatSQLNumber unquoted.
            If strMakingPersonNo <> Data Then ''作业人员
                strMakingPersonNo = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Bad group has only quantity, weight and volume. The weight member is named
    ''' StockItemBadInQWT in the field, the property, LoadDataFromDB and both SQL builders, so a
    ''' rename must touch all of them together.
    ''' </summary>
    Private cStockItemBadInQty As Decimal ''入残次品数量
    
    Public Property StockItemBadInQty() As Decimal
        Get
            StockItemBadInQty = cStockItemBadInQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemBadInQty <> Data Then ''入残次品数量
                cStockItemBadInQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemBadInQWT As Decimal ''入残次品重量
    
    Public Property StockItemBadInQWT() As Decimal
        Get
            StockItemBadInQWT = cStockItemBadInQWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemBadInQWT <> Data Then ''入残次品重量
                cStockItemBadInQWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemBadInVol As Decimal ''入残次品体积
    
    Public Property StockItemBadInVol() As Decimal
        Get
            StockItemBadInVol = cStockItemBadInVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemBadInVol <> Data Then ''入残次品体积
                cStockItemBadInVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every other Decimal here, the three Small values are read through SB_MyVal on load,
    ''' written through SB_FormatSQLNumber on save, and zeroed by ClearData.
    ''' </summary>
    Private cStockItemSmallQty As Decimal ''捆扎小数点后的有限转入数量
    
    Public Property StockItemSmallQty() As Decimal
        Get
            StockItemSmallQty = cStockItemSmallQty
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemSmallQty <> Data Then ''捆扎小数点后的有限转入数量
                cStockItemSmallQty = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemSmallWT As Decimal ''捆扎小数点后的有限转入重量
    
    Public Property StockItemSmallWT() As Decimal
        Get
            StockItemSmallWT = cStockItemSmallWT
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemSmallWT <> Data Then ''捆扎小数点后的有限转入重量
                cStockItemSmallWT = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStockItemSmallVol As Decimal ''捆扎小数点后有限转入体积
    
    Public Property StockItemSmallVol() As Decimal
        Get
            StockItemSmallVol = cStockItemSmallVol
        End Get
        Set(ByVal Data As Decimal)
            If cStockItemSmallVol <> Data Then ''捆扎小数点后有限转入体积
                cStockItemSmallVol = Data
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads by lKey, or by the current TrkStockItemID when lKey is omitted or negative. A key that
    ''' is still negative, as after ClearData where the ID is -1, returns False with no error text
    ''' and leaves the fields untouched. On success the ID takes the key and the status becomes
    ''' Loaded. Any other failure, including a missing row, clears all fields through ClearData, so
    ''' the object is not left half-filled.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lTrkStockItemID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            lTrkStockItemID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success; the error path jumps past this line, and ClearData there sets
        ' New instead.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:
        ' ClearData resets the status to New and the ID to -1, so a failed reload of a Changed
        ' object discards its in-memory edits as well.
        Call ClearData(False)
        ' ErrorToString with no argument gives the text of the current error, which is appended
        ' after any message set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Produces an unsaved copy of a row: the fields stay, but the ID becomes -1 and the status
    ''' New, so the next SaveToDB inserts a new row instead of updating the source. Example: an
    ''' object loaded from row 42 calls CopyFromDB(); the key 42 matches and the status is Loaded,
    ''' so the database read is skipped, and SaveToDB then issues an INSERT and takes the new ID
    ''' from DB_GetInsertID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lTrkStockItemID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf (lKey = lTrkStockItemID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded) Then
            lTrkStockItemID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            lTrkStockItemID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Dispatches on lObjStatus. New builds GetInsertSQL and stores the key returned by
    ''' DB_GetInsertID, Changed runs GetUpdateSQL, Loaded writes nothing and still returns True, and
    ''' any other state fails. Both successful writes leave the object Loaded, so two calls in a row
    ''' send only one statement.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect = True Then
            Select Case (lObjStatus)
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    lTrkStockItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An ID of 0 or less counts as a failed insert. lTrkStockItemID keeps that
                    ' value while the status stays New, so a retry inserts again.
                    If lTrkStockItemID > 0 Then
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                Case SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True

                Case SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                    Exit Function
                ' Deleted, and any other status value assigned through ObjStatus, ends here as a
                ' failure.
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
        SaveToDB = False
    End Function
    
    ''' <summary>
    ''' Deletes the row with lKey, or with the current ID when lKey is omitted or negative, and
    ''' returns False with a prompt when neither key is usable. On success this object is cleared
    ''' through ClearData even when lKey named a different row, so its own fields are lost either
    ''' way.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lTrkStockItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' The key is an Integer turned into text with CStr, so only digits reach the
            ' statement; negative keys were rejected above.
            strSQL = "Delete From TrkStockItem Where TrkStockItemID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' With New set, a cleared object that is filled and saved again inserts a fresh
                ' row rather than updating the deleted one.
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
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key into every field, converting the numbers through SB_MyVal, the date
    ''' through DB_MyDate and the person number through SB_MyTrim. It returns False without error
    ''' text when the query yields no row, and it never touches lObjStatus, which LoadFromDB sets.
    ''' An error partway through leaves the earlier fields assigned and the later ones unchanged
    ''' until the caller clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rds As ADODB.Recordset
        Dim strSQL As String
        
        On Error GoTo L0
        strSQL = "Select * From TrkStockItem Where TrkStockItemID = " & CStr(lKey)
        rds = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF straight after the query means no row has this key; the recordset is closed before
        ' returning.
        If rds.EOF Then
            LoadDataFromDB = False
            rds.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        lTrkStockItemID = G_objService.SB_MyVal(rds.Fields("TrkStockItemID").Value)
        lTrkStockID = G_objService.SB_MyVal(rds.Fields("TrkStockID").Value)
        lTrkCargoItemID = G_objService.SB_MyVal(rds.Fields("TrkCargoItemID").Value)
        lStockItemStkType = G_objService.SB_MyVal(rds.Fields("StockItemStkType").Value)
        cStockItemInPkgQty = G_objService.SB_MyVal(rds.Fields("StockItemInPkgQty").Value)
        cStockItemInQty = G_objService.SB_MyVal(rds.Fields("StockItemInQty").Value)
        cStockItemInWT = G_objService.SB_MyVal(rds.Fields("StockItemInWT").Value)
        cStockItemInVol = G_objService.SB_MyVal(rds.Fields("StockItemInVol").Value)
        cStockItemOutPkgQty = G_objService.SB_MyVal(rds.Fields("StockItemOutPkgQty").Value)
        cStockItemOutQty = G_objService.SB_MyVal(rds.Fields("StockItemOutQty").Value)
        cStockItemOutWT = G_objService.SB_MyVal(rds.Fields("StockItemOutWT").Value)
        cStockItemOutVol = G_objService.SB_MyVal(rds.Fields("StockItemOutVol").Value)
        cStockItemPreInPkgQty = G_objService.SB_MyVal(rds.Fields("StockItemPreInPkgQty").Value)
        cStockItemPreInQty = G_objService.SB_MyVal(rds.Fields("StockItemPreInQty").Value)
        cStockItemPreInWT = G_objService.SB_MyVal(rds.Fields("StockItemPreInWT").Value)
        cStockItemPreInVol = G_objService.SB_MyVal(rds.Fields("StockItemPreInVol").Value)
        cStockItemPreOutPkgQty = G_objService.SB_MyVal(rds.Fields("StockItemPreOutPkgQty").Value)
        cStockItemPreOutQty = G_objService.SB_MyVal(rds.Fields("StockItemPreOutQty").Value)
        cStockItemPreOutWT = G_objService.SB_MyVal(rds.Fields("StockItemPreOutWT").Value)
        cStockItemPreOutVol = G_objService.SB_MyVal(rds.Fields("StockItemPreOutVol").Value)
        dtMakingDate = G_objService.DB_MyDate(rds.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rds.Fields("MakingPersonNo").Value)
        cStockItemBadInQty = G_objService.SB_MyVal(rds.Fields("StockItemBadInQty").Value)
        cStockItemBadInQWT = G_objService.SB_MyVal(rds.Fields("StockItemBadInQWT").Value)
        cStockItemBadInVol = G_objService.SB_MyVal(rds.Fields("StockItemBadInVol").Value)
        cStockItemSmallQty = G_objService.SB_MyVal(rds.Fields("StockItemSmallQty").Value)
        cStockItemSmallWT = G_objService.SB_MyVal(rds.Fields("StockItemSmallWT").Value)
        cStockItemSmallVol = G_objService.SB_MyVal(rds.Fields("StockItemSmallVol").Value)

        rds.Close()
        Exit Function
L0:
        ' rds stays Nothing when the error came before DB_ExecSelectSQL assigned it, and the check
        ' keeps the cleanup from raising a second error inside the handler.
        If Not rds Is Nothing Then rds.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    
    ''' <summary>
    ''' Builds an UPDATE that writes every column, not only the changed ones, keyed by the current
    ''' lTrkStockItemID, so the ID must hold the loaded row's key when this runs. Numbers go through
    ''' SB_FormatSQLNumber unquoted, the date is formatted as year-month-day with 24-hour time
    ''' inside quotes, and the person number goes through SB_FormatSQLString inside quotes.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TrkStockItem Set "
        strSQL = strSQL & "TrkStockID=" & G_objService.SB_FormatSQLNumber(lTrkStockID) & ","
        strSQL = strSQL & "TrkCargoItemID=" & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & "StockItemStkType=" & G_objService.SB_FormatSQLNumber(lStockItemStkType) & ","
        strSQL = strSQL & "StockItemInPkgQty=" & G_objService.SB_FormatSQLNumber(cStockItemInPkgQty) & ","
        strSQL = strSQL & "StockItemInQty=" & G_objService.SB_FormatSQLNumber(cStockItemInQty) & ","
        strSQL = strSQL & "StockItemInWT=" & G_objService.SB_FormatSQLNumber(cStockItemInWT) & ","
        strSQL = strSQL & "StockItemInVol=" & G_objService.SB_FormatSQLNumber(cStockItemInVol) & ","
        strSQL = strSQL & "StockItemOutPkgQty=" & G_objService.SB_FormatSQLNumber(cStockItemOutPkgQty) & ","
        strSQL = strSQL & "StockItemOutQty=" & G_objService.SB_FormatSQLNumber(cStockItemOutQty) & ","
        strSQL = strSQL & "StockItemOutWT=" & G_objService.SB_FormatSQLNumber(cStockItemOutWT) & ","
        strSQL = strSQL & "StockItemOutVol=" & G_objService.SB_FormatSQLNumber(cStockItemOutVol) & ","
        strSQL = strSQL & "StockItemPreInPkgQty=" & G_objService.SB_FormatSQLNumber(cStockItemPreInPkgQty) & ","
        strSQL = strSQL & "StockItemPreInQty=" & G_objService.SB_FormatSQLNumber(cStockItemPreInQty) & ","
        strSQL = strSQL & "StockItemPreInWT=" & G_objService.SB_FormatSQLNumber(cStockItemPreInWT) & ","
        strSQL = strSQL & "StockItemPreInVol=" & G_objService.SB_FormatSQLNumber(cStockItemPreInVol) & ","
        strSQL = strSQL & "StockItemPreOutPkgQty=" & G_objService.SB_FormatSQLNumber(cStockItemPreOutPkgQty) & ","
        strSQL = strSQL & "StockItemPreOutQty=" & G_objService.SB_FormatSQLNumber(cStockItemPreOutQty) & ","
        strSQL = strSQL & "StockItemPreOutWT=" & G_objService.SB_FormatSQLNumber(cStockItemPreOutWT) & ","
        strSQL = strSQL & "StockItemPreOutVol=" & G_objService.SB_FormatSQLNumber(cStockItemPreOutVol) & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "StockItemBadInQty=" & G_objService.SB_FormatSQLNumber(cStockItemBadInQty) & ","
        strSQL = strSQL & "StockItemBadInQWT=" & G_objService.SB_FormatSQLNumber(cStockItemBadInQWT) & ","
        strSQL = strSQL & "StockItemBadInVol=" & G_objService.SB_FormatSQLNumber(cStockItemBadInVol) & ","
        strSQL = strSQL & "StockItemSmallQty=" & G_objService.SB_FormatSQLNumber(cStockItemSmallQty) & ","
        strSQL = strSQL & "StockItemSmallWT=" & G_objService.SB_FormatSQLNumber(cStockItemSmallWT) & ","
        ' The last assignment has no trailing comma, so appending a column means adding a comma to
        ' this line as well.
        strSQL = strSQL & "StockItemSmallVol=" & G_objService.SB_FormatSQLNumber(cStockItemSmallVol) & ""
        strSQL = strSQL & " Where TrkStockItemID=" & CStr(lTrkStockItemID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT that lists 27 columns and then 27 values in the same order. TrkStockItemID
    ''' is left out, and SaveToDB takes the new key from DB_GetInsertID. A column that is added or
    ''' moved must change in both lists at the same position, or values land in the wrong columns.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
    
        strSQL = "Insert Into TrkStockItem ("
        strSQL = strSQL & "TrkStockID,"
        strSQL = strSQL & "TrkCargoItemID,"
        strSQL = strSQL & "StockItemStkType,"
        strSQL = strSQL & "StockItemInPkgQty,"
        strSQL = strSQL & "StockItemInQty,"
        strSQL = strSQL & "StockItemInWT,"
        strSQL = strSQL & "StockItemInVol,"
        strSQL = strSQL & "StockItemOutPkgQty,"
        strSQL = strSQL & "StockItemOutQty,"
        strSQL = strSQL & "StockItemOutWT,"
        strSQL = strSQL & "StockItemOutVol,"
        strSQL = strSQL & "StockItemPreInPkgQty,"
        strSQL = strSQL & "StockItemPreInQty,"
        strSQL = strSQL & "StockItemPreInWT,"
        strSQL = strSQL & "StockItemPreInVol,"
        strSQL = strSQL & "StockItemPreOutPkgQty,"
        strSQL = strSQL & "StockItemPreOutQty,"
        strSQL = strSQL & "StockItemPreOutWT,"
        strSQL = strSQL & "StockItemPreOutVol,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "StockItemBadInQty,"
        strSQL = strSQL & "StockItemBadInQWT,"
        strSQL = strSQL & "StockItemBadInVol,"
        strSQL = strSQL & "StockItemSmallQty,"
        strSQL = strSQL & "StockItemSmallWT,"
        strSQL = strSQL & "StockItemSmallVol"
            
        strSQL = strSQL & ") Values("
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkStockID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lStockItemStkType) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemInPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemOutPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemOutQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemOutWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemOutVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreInPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreInWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreOutPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreOutQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreOutWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemPreOutVol) & ","
        ' Uses the same date format as GetUpdateSQL, so inserts and updates store MakingDate the
        ' same way.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemBadInQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemBadInQWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemBadInVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemSmallWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cStockItemSmallVol) & ""
        
        strSQL = strSQL & ")"
    
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to the state of a fresh one: status New, its own ID and both linked IDs
    ''' -1, StkType 0, every amount 0, MakingDate a fixed early default, and the person number
    ''' cleared. The error text is not touched, so messages survive the reset that a failed load
    ''' performs.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        ' -1 is below the zero bound that LoadFromDB, CopyFromDB and Delete test, so a cleared
        ' object cannot be reloaded or deleted without an explicit key.
        lTrkStockItemID = -1

        lTrkStockID = -1

        lTrkCargoItemID = -1

        lStockItemStkType = 0

        cStockItemInPkgQty = 0.0#

        cStockItemInQty = 0.0#

        cStockItemInWT = 0.0#

        cStockItemInVol = 0.0#

        cStockItemOutPkgQty = 0.0#

        cStockItemOutQty = 0.0#

        cStockItemOutWT = 0.0#

        cStockItemOutVol = 0.0#

        cStockItemPreInPkgQty = 0.0#

        cStockItemPreInQty = 0.0#

        cStockItemPreInWT = 0.0#

        cStockItemPreInVol = 0.0#

        cStockItemPreOutPkgQty = 0.0#

        cStockItemPreOutQty = 0.0#

        cStockItemPreOutWT = 0.0#

        cStockItemPreOutVol = 0.0#

        ' A fixed early date rather than the type's minimum value; GetInsertSQL writes it for a
        ' record whose MakingDate was never set.
        dtMakingDate = CDate("1900-01-01")

        strMakingPersonNo = ""

        cStockItemBadInQty = 0.0#

        cStockItemBadInQWT = 0.0#

        cStockItemBadInVol = 0.0#

        cStockItemSmallQty = 0.0#

        cStockItemSmallWT = 0.0#

        cStockItemSmallVol = 0.0#


    End Sub
    
    ''' <summary>
    ''' The constructor's only step, which makes a new instance identical to one just reset by
    ''' ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only a Loaded object becomes Changed. New stays New, so an unsaved object is still inserted,
    ''' and Changed stays Changed. Deleted is also left as it is, so property edits on a Deleted
    ''' object still make SaveToDB fail.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case (lObjStatus)
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub


End Class
