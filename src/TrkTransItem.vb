' Keeps one row of the TrkTransItem table in memory and moves it to and from the database through
' the inherited service object. A caller first gives it a connected service with SetService. It
' then either fills the properties and saves, which sends an INSERT, or loads a row by key, edits
' properties and saves again, which sends an UPDATE. The load, save and delete methods report
' failure by returning False and adding text to ErrorMessage. Each of them also checks the
' connection before it builds its SQL text by joining strings. ClearData sets the defaults that
' the constructor and every failed load leave behind, and the status field ties the calls
' together.
Imports ADODB

Imports AWSysBase.SysConst
Imports AWSysBase.SysConst.SysObjStatusConstants

''' <summary>
''' One line item of a truck transport bill. Setters move Loaded to Changed, LoadFromDB and
''' successful saves set Loaded, CopyFromDB sets New, and SaveToDB chooses insert or update from
''' that status. All database work goes through the inherited G_objService, which SetService
''' replaces only when the new service is connected.
''' </summary>
Public Class TrkTransItem
    Inherits AWSysBase.SysBaseCargo

    'Default Property Values:
    Const m_def_ObjStatus = SysObjStatusNew
    Const m_def_ErrorMessage = ""

    ''' <summary>
    ''' Read by SaveToDB and ChangeObjStatus. ClearData puts it back to the New default, which is
    ''' why any failed load also leaves the object as New.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The load, save and delete paths only add to this text and never clear it, so after several
    ''' failures it holds all their messages one after another. A caller can empty it through
    ''' ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means no row. ClearData sets it to -1, and LoadFromDB, CopyFromDB and
    ''' Delete treat any negative value as missing, while the UPDATE built by GetUpdateSQL uses it
    ''' as the WHERE key.
    ''' </summary>
    Private lTrkTransItemID As Integer
    ''' <summary>
    ''' Both foreign keys are -1 after ClearData and are sent on insert and update whatever their
    ''' value.
    ''' </summary>
    Private lTrkTransBillID As Integer
    Private lTrkCargoItemID As Integer
    ''' <summary>
    ''' These Decimal fields, down to the sign volume, all start at 0 after ClearData and map one to
    ''' one to the columns of the same names.
    ''' </summary>
    Private cTransItemPkgQty As Decimal
    Private cTransItemQty As Decimal
    Private cTransItemWT As Decimal
    Private cTransItemVol As Decimal
    Private cTransArriPkgQty As Decimal
    Private cTransArriQty As Decimal
    Private cTransArriWT As Decimal
    Private cTransArriVol As Decimal
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and the SQL builders write it with seconds, so that
    ''' default goes out as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private cTransItemBadQty As Decimal
    Private cTransItemBadWT As Decimal
    Private cTransItemBadVol As Decimal
    Private cTransItemSmallQty As Decimal
    Private cTransItemSmallWT As Decimal
    Private cTransItemSmallVol As Decimal
    Private cTransItemSignQty As Decimal
    Private cTransItemSignWT As Decimal
    Private cTransItemSignVol As Decimal

    ''' <summary>
    ''' A fresh object is New and empty with ID -1, ready to fill and insert.
    ''' </summary>
    Public Sub New()
        '类初始化
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' objSvc must not be Nothing, since DB_IsConnect is called on it. When it is not connected the
    ''' function returns False and the earlier service stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
        '设置数据服务
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            ' Writes the status without checks. Setting Changed on a New object would turn its
            ' insert into an update.
            If lObjStatus <> vNewValue Then
                lObjStatus = vNewValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets a caller read the collected failure text, or clear it before a new call so only that
    ''' call's message is kept.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal vNewValue As String)
            strErrorMsg = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the ID of a
    ''' Loaded object leaves it Loaded, so SaveToDB writes nothing. On a Changed object the new ID
    ''' becomes the WHERE key of the next update.
    ''' </summary>
    Public Property TrkTransItemID() As Integer
        Get
            TrkTransItemID = lTrkTransItemID
        End Get
        Set(ByVal vNewValue As Integer)
            lTrkTransItemID = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Each data setter assigns and calls ChangeObjStatus only when the value differs. On a Loaded
    ''' object with bill ID 12, setting 12 again keeps it Loaded, while setting 13 makes it Changed.
    ''' </summary>
    Public Property TrkTransBillID() As Integer
        Get
            TrkTransBillID = lTrkTransBillID
        End Get
        Set(ByVal vNewValue As Integer)
            If lTrkTransBillID <> vNewValue Then
                lTrkTransBillID = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCargoItemID() As Integer
        Get
            TrkCargoItemID = lTrkCargoItemID
        End Get
        Set(ByVal vNewValue As Integer)
            If lTrkCargoItemID <> vNewValue Then
                lTrkCargoItemID = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores trailing zeros, so replacing 5 with 5.00 counts as no change and
    ''' does not mark the object Changed.
    ''' </summary>
    Public Property TransItemPkgQty() As Decimal
        Get
            TransItemPkgQty = cTransItemPkgQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemPkgQty <> vNewValue Then
                cTransItemPkgQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemQty() As Decimal
        Get
            TransItemQty = cTransItemQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemQty <> vNewValue Then
                cTransItemQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemWT() As Decimal
        Get
            TransItemWT = cTransItemWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemWT <> vNewValue Then
                cTransItemWT = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemVol() As Decimal
        Get
            TransItemVol = cTransItemVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemVol <> vNewValue Then
                cTransItemVol = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransArriPkgQty() As Decimal
        Get
            TransArriPkgQty = cTransArriPkgQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransArriPkgQty <> vNewValue Then
                cTransArriPkgQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransArriQty() As Decimal
        Get
            TransArriQty = cTransArriQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransArriQty <> vNewValue Then
                cTransArriQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransArriWT() As Decimal
        Get
            TransArriWT = cTransArriWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransArriWT <> vNewValue Then
                cTransArriWT = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransArriVol() As Decimal
        Get
            TransArriVol = cTransArriVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransArriVol <> vNewValue Then
                cTransArriVol = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Date compare includes the time, so setting the same day with a different hour marks the
    ''' item Changed.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtMakingDate <> vNewValue Then
                dtMakingDate = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' VB string comparison treats Nothing and an empty string as equal, so replacing one with the
    ''' other does not mark Changed.
    ''' </summary>
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strMakingPersonNo <> vNewValue Then
                strMakingPersonNo = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemBadQty() As Decimal
        Get
            TransItemBadQty = cTransItemBadQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemBadQty <> vNewValue Then
                cTransItemBadQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemBadWT() As Decimal
        Get
            TransItemBadWT = cTransItemBadWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemBadWT <> vNewValue Then
                cTransItemBadWT = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemBadVol() As Decimal
        Get
            TransItemBadVol = cTransItemBadVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemBadVol <> vNewValue Then
                cTransItemBadVol = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSmallQty() As Decimal
        Get
            TransItemSmallQty = cTransItemSmallQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSmallQty <> vNewValue Then
                cTransItemSmallQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSmallWT() As Decimal
        Get
            TransItemSmallWT = cTransItemSmallWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSmallWT <> vNewValue Then
                cTransItemSmallWT = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSmallVol() As Decimal
        Get
            TransItemSmallVol = cTransItemSmallVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSmallVol <> vNewValue Then
                cTransItemSmallVol = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSignQty() As Decimal
        Get
            TransItemSignQty = cTransItemSignQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSignQty <> vNewValue Then
                cTransItemSignQty = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSignWT() As Decimal
        Get
            TransItemSignWT = cTransItemSignWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSignWT <> vNewValue Then
                cTransItemSignWT = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransItemSignVol() As Decimal
        Get
            TransItemSignVol = cTransItemSignVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cTransItemSignVol <> vNewValue Then
                cTransItemSignVol = vNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative argument falls back to the current ID. Key 0 is not treated as missing and is
    ''' looked up like any other key.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lTrkTransItemID

        ' This return leaves ErrorMessage, the fields and the status untouched, unlike the failure
        ' path at L1.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        ' LoadDataFromDB writes the fields directly and bypasses the setters, so reading the row
        ' never changes the status. Loaded is set only after the whole row has been read.
        If G_objService.DB_IsConnect Then
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            ' Stores the requested key, which the row just read also holds.
            lTrkTransItemID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusLoaded
        Exit Function
' Every failure here, including a missing row or no connection, clears all fields and resets the
' status to New. After a failed load the object no longer holds what it held before the call.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Same key fallback as LoadFromDB. On success the object holds the row's values with ID -1 and
    ''' status New, so the next SaveToDB inserts a copy as a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTrkTransItemID

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The fields already match the stored row, so only the status flips to New and the ID to
        ' -1 until SaveToDB stores the inserted one; the insert never sends the ID.
        If lKey = lTrkTransItemID And lObjStatus = SysObjStatusLoaded Then
            'Copy the data without loading from DB.
            lTrkTransItemID = -1
            lObjStatus = SysObjStatusNew

            CopyFromDB = True
            Exit Function
        End If

        ' Reached when the key names another row or the object was not Loaded, so the row is read
        ' first. If that read fails, LoadFromDB has already cleared the object and this function
        ' just returns False.
        If LoadFromDB(lKey) Then
            lTrkTransItemID = -1
            lObjStatus = SysObjStatusNew

            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' With status Loaded nothing is sent and True is returned. After a successful insert or
    ''' update, a second call in a row sends no statement.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysObjStatusNew 'Save new
                    ' The column list of the insert leaves out TrkTransItemID, so the key comes
                    ' only from DB_GetInsertID.
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored even when it is not positive. Status then stays
                    ' New, so a later save tries the insert again.
                    lTrkTransItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkTransItemID > 0 Then
                        lObjStatus = SysObjStatusLoaded
                        SaveToDB = True
                    Else 'Insert exception
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusLoaded 'Saved, no need save.
                    SaveToDB = True

                Case SysObjStatusChanged 'Update changes.
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays Changed, so the same update can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Covers Deleted and any status outside the three cases above.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function

' Failure here keeps the field values, unlike the failed-load path, so the caller can correct them
' and call again.
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Same key fallback as LoadFromDB, but a negative key here also sets an error text.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lTrkTransItemID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            ' This statement removes only the TrkTransItem row with the resolved key.
            strSQL = "Delete From TrkTransItem Where TrkTransItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusDeleted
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

        ' ClearData resets lObjStatus to the default, so the Deleted status set above does not
        ' survive a successful call. It also clears this object even when lKey named a different
        ' row.
        Call ClearData()
        Exit Function
' On failure the fields and status are left as they were before the call.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns False with no error text when no row matches. LoadFromDB then handles that like any
    ''' other failure and clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As Recordset
        Dim strSQL As String

        strSQL = "Select * From TrkTransItem" & " Where TrkTransItemID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Each column passes through the service's SB_MyVal, DB_MyDate or SB_MyTrim helper before
        ' it is stored. These column names must stay in step with those in GetInsertSQL and
        ' GetUpdateSQL.
        lTrkTransItemID = G_objService.SB_MyVal(rs.Fields("TrkTransItemID").Value)
        lTrkTransBillID = G_objService.SB_MyVal(rs.Fields("TrkTransBillID").Value)
        lTrkCargoItemID = G_objService.SB_MyVal(rs.Fields("TrkCargoItemID").Value)
        cTransItemPkgQty = G_objService.SB_MyVal(rs.Fields("TransItemPkgQty").Value)
        cTransItemQty = G_objService.SB_MyVal(rs.Fields("TransItemQty").Value)
        cTransItemWT = G_objService.SB_MyVal(rs.Fields("TransItemWT").Value)
        cTransItemVol = G_objService.SB_MyVal(rs.Fields("TransItemVol").Value)
        cTransArriPkgQty = G_objService.SB_MyVal(rs.Fields("TransArriPkgQty").Value)
        cTransArriQty = G_objService.SB_MyVal(rs.Fields("TransArriQty").Value)
        cTransArriWT = G_objService.SB_MyVal(rs.Fields("TransArriWT").Value)
        cTransArriVol = G_objService.SB_MyVal(rs.Fields("TransArriVol").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        cTransItemBadQty = G_objService.SB_MyVal(rs.Fields("TransItemBadQty").Value)
        cTransItemBadWT = G_objService.SB_MyVal(rs.Fields("TransItemBadWT").Value)
        cTransItemBadVol = G_objService.SB_MyVal(rs.Fields("TransItemBadVol").Value)
        cTransItemSmallQty = G_objService.SB_MyVal(rs.Fields("TransItemSmallQty").Value)
        cTransItemSmallWT = G_objService.SB_MyVal(rs.Fields("TransItemSmallWT").Value)
        cTransItemSmallVol = G_objService.SB_MyVal(rs.Fields("TransItemSmallVol").Value)
        cTransItemSignQty = G_objService.SB_MyVal(rs.Fields("TransItemSignQty").Value)
        cTransItemSignWT = G_objService.SB_MyVal(rs.Fields("TransItemSignWT").Value)
        cTransItemSignVol = G_objService.SB_MyVal(rs.Fields("TransItemSignVol").Value)
        rs.Close()
        Exit Function
L0:
        ' rs is still Nothing if the select call itself raised the error, so the close is skipped
        ' in that case.
        If Not rs Is Nothing Then rs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes all 21 data columns from the current fields, whether or not each one changed. The key
    ''' goes into the WHERE clause as it stands, so ID 42 ends the text with " Where
    ''' TrkTransItemID=42", and the object must hold a real row ID before this is used.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TrkTransItem Set "

        strSQL = strSQL & "TrkTransBillID=" & G_objService.SB_FormatSQLNumber(lTrkTransBillID) & ","
        strSQL = strSQL & "TrkCargoItemID=" & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & "TransItemPkgQty=" & G_objService.SB_FormatSQLNumber(cTransItemPkgQty) & ","
        strSQL = strSQL & "TransItemQty=" & G_objService.SB_FormatSQLNumber(cTransItemQty) & ","
        strSQL = strSQL & "TransItemWT=" & G_objService.SB_FormatSQLNumber(cTransItemWT) & ","
        strSQL = strSQL & "TransItemVol=" & G_objService.SB_FormatSQLNumber(cTransItemVol) & ","
        strSQL = strSQL & "TransArriPkgQty=" & G_objService.SB_FormatSQLNumber(cTransArriPkgQty) & ","
        strSQL = strSQL & "TransArriQty=" & G_objService.SB_FormatSQLNumber(cTransArriQty) & ","
        strSQL = strSQL & "TransArriWT=" & G_objService.SB_FormatSQLNumber(cTransArriWT) & ","
        strSQL = strSQL & "TransArriVol=" & G_objService.SB_FormatSQLNumber(cTransArriVol) & ","
        ' The date and the person number are the only quoted values. The person number passes
        ' through SB_FormatSQLString before it is placed between the quotes.
        strSQL = strSQL & "MakingDate='" & Microsoft.VisualBasic.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "TransItemBadQty=" & G_objService.SB_FormatSQLNumber(cTransItemBadQty) & ","
        strSQL = strSQL & "TransItemBadWT=" & G_objService.SB_FormatSQLNumber(cTransItemBadWT) & ","
        strSQL = strSQL & "TransItemBadVol=" & G_objService.SB_FormatSQLNumber(cTransItemBadVol) & ","
        strSQL = strSQL & "TransItemSmallQty=" & G_objService.SB_FormatSQLNumber(cTransItemSmallQty) & ","
        strSQL = strSQL & "TransItemSmallWT=" & G_objService.SB_FormatSQLNumber(cTransItemSmallWT) & ","
        strSQL = strSQL & "TransItemSmallVol=" & G_objService.SB_FormatSQLNumber(cTransItemSmallVol) & ","
        strSQL = strSQL & "TransItemSignQty=" & G_objService.SB_FormatSQLNumber(cTransItemSignQty) & ","
        strSQL = strSQL & "TransItemSignWT=" & G_objService.SB_FormatSQLNumber(cTransItemSignWT) & ","
        strSQL = strSQL & "TransItemSignVol=" & G_objService.SB_FormatSQLNumber(cTransItemSignVol) & ""

        ' The key is joined as plain text without SB_FormatSQLNumber, unlike the values above.
        strSQL = strSQL & " Where TrkTransItemID=" & lTrkTransItemID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are built in the same order, with 21 entries each. A new
    ''' column must go in at the same position in both lists, and also in GetUpdateSQL and
    ''' LoadDataFromDB.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TrkTransItem ("
        strSQL = strSQL & "TrkTransBillID,"
        strSQL = strSQL & "TrkCargoItemID,"
        strSQL = strSQL & "TransItemPkgQty,"
        strSQL = strSQL & "TransItemQty,"
        strSQL = strSQL & "TransItemWT,"
        strSQL = strSQL & "TransItemVol,"
        strSQL = strSQL & "TransArriPkgQty,"
        strSQL = strSQL & "TransArriQty,"
        strSQL = strSQL & "TransArriWT,"
        strSQL = strSQL & "TransArriVol,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "TransItemBadQty,"
        strSQL = strSQL & "TransItemBadWT,"
        strSQL = strSQL & "TransItemBadVol,"
        strSQL = strSQL & "TransItemSmallQty,"
        strSQL = strSQL & "TransItemSmallWT,"
        strSQL = strSQL & "TransItemSmallVol,"
        strSQL = strSQL & "TransItemSignQty,"
        strSQL = strSQL & "TransItemSignWT,"
        strSQL = strSQL & "TransItemSignVol"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkTransBillID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCargoItemID) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransArriPkgQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransArriQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransArriWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransArriVol) & ","
        ' Same date pattern and quoting as in GetUpdateSQL, so the inserted row and later updates
        ' store the date in one form.
        strSQL = strSQL & "'" & Microsoft.VisualBasic.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemBadQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemBadWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemBadVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSmallQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSmallWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSmallVol) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSignQty) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSignWT) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLNumber(cTransItemSignVol) & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to the defaults the class relies on: IDs -1, measures 0, making date
    ''' 1900-01-01, an empty person number and status New. ErrorMessage is not touched. Being
    ''' public, it lets a caller reuse the object for a fresh item.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = m_def_ObjStatus
        lTrkTransItemID = -1
        lTrkTransBillID = -1
        lTrkCargoItemID = -1
        cTransItemPkgQty = 0
        cTransItemQty = 0
        cTransItemWT = 0
        cTransItemVol = 0
        cTransArriPkgQty = 0
        cTransArriQty = 0
        cTransArriWT = 0
        cTransArriVol = 0
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        cTransItemBadQty = 0
        cTransItemBadWT = 0
        cTransItemBadVol = 0
        cTransItemSmallQty = 0
        cTransItemSmallWT = 0
        cTransItemSmallVol = 0
        cTransItemSignQty = 0
        cTransItemSignWT = 0
        cTransItemSignVol = 0
    End Sub

    ''' <summary>
    ''' This is the constructor's only step, so a new object starts in exactly the state that
    ''' ClearData and every failed load leave behind.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only an unchanged object becomes Changed. A New object stays New so SaveToDB still inserts
    ''' it, and a Deleted object stays Deleted, which SaveToDB rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusNew
            Case SysObjStatusChanged
            ' For example, after a successful LoadFromDB(5) the status is Loaded. The first real
            ' change makes it Changed, and later changes find Changed and leave it.
            Case SysObjStatusLoaded
                lObjStatus = SysObjStatusChanged
            Case SysObjStatusDeleted
        End Select
    End Sub

End Class
