' Maps one row of the TrkCargoBarCode table to an object and moves it between memory and the
' database through the G_objService service object, which SetService installs. LoadFromDB reads a
' row by key through LoadDataFromDB, and CopyFromDB turns a loaded row into an unsaved copy.
' SaveToDB writes the object back with SQL text from GetInsertSQL or GetUpdateSQL, and Delete
' removes a row. Property setters that really change a value call ChangeObjStatus, which is how a
' loaded object becomes due for an update. The load, save and delete methods trap runtime errors
' with On Error and report them by returning False and appending text to ErrorMessage.
Imports AWSysBase
Imports AWSysBase.SysConst
Imports AWSysBase.SysServer

''' <summary>
''' Holds one row of TrkCargoBarCode. ObjStatus decides what SaveToDB does: New inserts, Changed
''' updates, Loaded skips the database, and any other state is an error.
''' </summary>
Public Class TrkCargoBarCode
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that drives SaveToDB; the constructor starts it at New through ClearData,
    ''' and only the load, save, copy, delete and clear paths or the ObjStatus setter move it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text is only ever appended to by this class, never reset, so messages from earlier
    ''' failed calls pile up unless a caller clears ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means the object has no database row yet; SaveToDB fills it from the insert ID, and the
    ''' load and delete methods use it as their default key.
    ''' </summary>
    Private lTrkCargoBarCodeID As Integer
    Private lTrkCargoItemID As Integer
    Private lOrderBillID As Integer
    Private lTrkPalletDtlID As Integer
    Private strCargoBarCode As String
    Private cBCQty As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lBCFlag As Integer
    Private dtBCFlagDate As Date
    Private strBCFlagPersonNo As String
    Public Sub New()
        SetDefaultNew()
    End Sub
''' <summary>
''' Installs the service only when it reports a live connection; otherwise it returns False and
''' leaves any earlier service in place.
''' </summary>
Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            ' Writing the status here bypasses ChangeObjStatus, so forcing Changed on an object
            ' that was never inserted makes SaveToDB run an UPDATE for key -1 instead of an
            ' INSERT.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(value As String)
            strErrorMsg = value
        End Set
    End Property
    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing only the key never marks the record
    ''' as Changed.
    ''' </summary>
    Public Property TrkCargoBarCodeID() As Integer
        Get
            Return lTrkCargoBarCodeID
        End Get
        Set(ByVal value As Integer)
            lTrkCargoBarCodeID = value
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
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkPalletDtlID() As Integer
        Get
            Return lTrkPalletDtlID
        End Get
        Set(ByVal value As Integer)
            If lTrkPalletDtlID <> value Then
                lTrkPalletDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoBarCode() As String
        Get
            Return strCargoBarCode
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field does not count as a change.
            If strCargoBarCode <> value Then
                strCargoBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCQty() As Decimal
        Get
            Return cBCQty
        End Get
        Set(ByVal value As Decimal)
            If cBCQty <> value Then
                cBCQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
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
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCFlag() As Integer
        Get
            Return lBCFlag
        End Get
        Set(ByVal value As Integer)
            If lBCFlag <> value Then
                lBCFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCFlagDate() As Date
        Get
            Return dtBCFlagDate
        End Get
        Set(ByVal value As Date)
            If dtBCFlagDate <> value Then
                dtBCFlagDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BCFlagPersonNo() As String
        Get
            Return strBCFlagPersonNo
        End Get
        Set(ByVal value As String)
            If strBCFlagPersonNo <> value Then
                strBCFlagPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument the key falls back to the current ID; a fresh object holds -1 and returns
    ''' False here without any error message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lTrkCargoBarCodeID
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False

        ' If no service was ever set, this access raises an error that On Error sends to L1,
        ' giving the same result as a failed load.
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False when no row matches, and that case also ends at L1.
            If LoadDataFromDB(lKey) = False Then GoTo L1

            lTrkCargoBarCodeID = lKey
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes Loaded only after every field has loaded, so loading never counts
        ' as a change.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Return bResult
L1:
        ' A failed load wipes every field and resets the status to New with ID -1, so the values
        ' held before the call are lost.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into a new unsaved record. If the object is already Loaded with key 42
    ''' and CopyFromDB() is called, nothing is read again. The ID becomes -1 and the status New, so
    ''' the next SaveToDB inserts a second row with the same field values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkCargoBarCodeID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTrkCargoBarCodeID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lTrkCargoBarCodeID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) = True Then
            lTrkCargoBarCodeID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        If G_objService.DB_IsConnect = True Then
            Dim strSql As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()

                    ' The returned value is stored before it is checked, so after a failed insert
                    ' the ID holds whatever non-positive value came back and the status stays New.
                    lTrkCargoBarCodeID = G_objService.DB_GetInsertID(strSql, False)
                    If lTrkCargoBarCodeID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusChanged
                    strSql = GetUpdateSQL()

                    ' The UPDATE targets the current lTrkCargoBarCodeID and rewrites every column,
                    ' not only the ones that changed.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unchanged loaded object needs no database work and counts as saved.
                Case SysObjStatusConstants.SysObjStatusLoaded
                    Return True
                ' Deleted and any other status end here, so a deleted object cannot be saved again
                ' until its status is reset.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
L2:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for the given key, or for the current ID when none is passed. After a
    ''' successful delete, ClearData turns the object into an empty New one, so the Deleted status
    ''' set below does not survive the call.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lTrkCargoBarCodeID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect = True Then
            Dim strSql As String
            ' The key is an Integer, so only a number is concatenated into this statement.
            strSql = "Delete From TrkCargoBarCode Where TrkCargoBarCodeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusDeleted
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bResult
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads at most the first matching row into the fields, converting each column through the
    ''' service helpers. It returns False with no message when the key has no row, and the recordset
    ''' is closed on every exit path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From TrkCargoBarCode Where TrkCargoBarCodeID = " & lKey, False)
        If rs.EOF = True Then rs.Close() : Return False

        lTrkCargoBarCodeID = G_objService.SB_MyVal(rs.Fields("TrkCargoBarCodeID").Value)
        lTrkCargoItemID = G_objService.SB_MyVal(rs.Fields("TrkCargoItemID").Value)
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        lTrkPalletDtlID = G_objService.SB_MyVal(rs.Fields("TrkPalletDtlID").Value)
        strCargoBarCode = G_objService.SB_MyTrim(rs.Fields("CargoBarCode").Value)
        cBCQty = G_objService.SB_MyVal(rs.Fields("BCQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        lBCFlag = G_objService.SB_MyVal(rs.Fields("BCFlag").Value)
        dtBCFlagDate = G_objService.DB_MyDate(rs.Fields("BCFlagDate").Value)
        strBCFlagPersonNo = G_objService.SB_MyTrim(rs.Fields("BCFlagPersonNo").Value)

        rs.Close()
        Return True
L0:
        ' The recordset is Nothing when the select call itself failed, so it is only closed when
        ' it exists.
        If Not rs Is Nothing Then rs.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets all ten non-key columns; numbers go through SB_FormatSQLNumber,
    ''' strings through SB_FormatSQLString inside single quotes, and dates are formatted as
    ''' yyyy-MM-dd HH:mm:ss inside quotes. With ID 42 the statement ends in " Where
    ''' TrkCargoBarCodeID=42".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update TrkCargoBarCode Set "
        strSql = strSql & "TrkCargoItemID=" & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSql = strSql & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & "TrkPalletDtlID=" & G_objService.SB_FormatSQLNumber(lTrkPalletDtlID) & ","
        strSql = strSql & "CargoBarCode='" & G_objService.SB_FormatSQLString(strCargoBarCode) & "',"
        strSql = strSql & "BCQty=" & G_objService.SB_FormatSQLNumber(cBCQty) & ","
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "BCFlag=" & G_objService.SB_FormatSQLNumber(lBCFlag) & ","
        strSql = strSql & "BCFlagDate='" & Format(dtBCFlagDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "BCFlagPersonNo='" & G_objService.SB_FormatSQLString(strBCFlagPersonNo) & "'"
        strSql = strSql & " Where TrkCargoBarCodeID=" & lTrkCargoBarCodeID

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, one value per column. The
    ''' key column is left out, and SaveToDB takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into TrkCargoBarCode ("
        strSql = strSql & "TrkCargoItemID,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "TrkPalletDtlID,"
        strSql = strSql & "CargoBarCode,"
        strSql = strSql & "BCQty,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "BCFlag,"
        strSql = strSql & "BCFlagDate,"
        strSql = strSql & "BCFlagPersonNo"
        strSql = strSql & ") Values("
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","
        strSql = strSql & G_objService.SB_FormatSQLNumber(lTrkPalletDtlID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoBarCode) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(cBCQty) & ","
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & G_objService.SB_FormatSQLNumber(lBCFlag) & ","
        strSql = strSql & "'" & Format(dtBCFlagDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBCFlagPersonNo) & "'"
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Resets every field to its empty marker: IDs -1, quantity and flag 0, both dates 1900-01-01,
    ''' and strings empty. It writes the fields directly, so ChangeObjStatus is not triggered, and
    ''' the status is forced back to New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lTrkCargoBarCodeID = -1
        lTrkCargoItemID = -1
        lOrderBillID = -1
        lTrkPalletDtlID = -1
        strCargoBarCode = ""
        cBCQty = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lBCFlag = 0
        dtBCFlagDate = CDate("1900-01-01")
        strBCFlagPersonNo = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()

    End Sub
    ''' <summary>
    ''' Only Loaded moves to Changed. New stays New, so an edited new object is still inserted,
    ''' and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            ' Changed stays Changed until a successful SaveToDB sets Loaded again.
            Case SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

End Class
