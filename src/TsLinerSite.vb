' Maps one row of the TsLinerSite table onto an object and tracks whether that object is New,
' Loaded, Changed or Deleted, so that SaveToDB knows whether to insert, update or do nothing.
' SetService must first hand over a connected SysServer, because every database method goes
' through G_objService. LoadFromDB fills the fields through LoadDataFromDB, the property setters
' move a Loaded object to Changed through ChangeObjStatus, and SaveToDB builds its statement from
' GetInsertSQL or GetUpdateSQL. CopyFromDB turns a stored row into an unsaved New copy, and Delete
' removes a row and then resets the object through ClearData.
Imports ADODB
Imports AWSysBase
Imports VB = Microsoft.VisualBasic
Imports System.Math

Public Class TsLinerSite
    Inherits SysBaseCargo

	''' <summary>
	''' SaveToDB branches on this status. Load, save, copy, delete and ClearData set it directly,
	''' while the data setters change it only through ChangeObjStatus.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants	'对象状态
    ''' <summary>
    ''' Failures append to this text rather than replace it, so messages from earlier failures stay
    ''' until the caller assigns ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String    '错误信息

	''' <summary>
	''' -1 means no row is attached. LoadFromDB, CopyFromDB and Delete use it when they get no key,
	''' and GetUpdateSQL puts it in its Where clause.
	''' </summary>
	Private lLinerSiteID As Integer	'编号
	Private strLinerNo As String	'衬里编号
	Private strLinerSiteNo As String	'造型编号
	Private lLinerSiteIdx As Integer	'序号
	Private lLinerSiteType As Integer	'错误造型
	Private cLinerSiteKM As Decimal	'耐磨厚度
	Private strLinerSiteNote As String	'备注

	''' <summary>
	''' Through SetDefaultNew and ClearData, a fresh object starts as New with ID -1, so calling
	''' SaveToDB on it runs an insert.
	''' </summary>
	Public Sub New( ) 
        SetDefaultNew() 
	End Sub

    ''' <summary>
    ''' A disconnected service is refused and the previously stored service is kept. This must
    ''' succeed before any load, save or delete call.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The setter bypasses ChangeObjStatus, so a caller can force any state; for example, setting
    ''' Changed makes SaveToDB run an update for the current ID.
    ''' </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property

	''' <summary>
	''' Setting the key does not mark the record. On a Loaded object SaveToDB then writes nothing,
	''' and on a Changed one the new ID decides which row the update overwrites.
	''' </summary>
	Public Property LinerSiteID As Integer
		Get
			Return lLinerSiteID 
		End Get
		Set(ByVal value As Integer)
			lLinerSiteID  = value 
		End Set
	End Property

	Public Property LinerNo As String
		Get
			Return strLinerNo 
		End Get
		Set(ByVal value As String)
			' Only a real change marks the record, so assigning the same value keeps a Loaded record
			' unmodified.
			If strLinerNo <> value Then
				strLinerNo = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property LinerSiteNo As String
		Get
			Return strLinerSiteNo 
		End Get
		Set(ByVal value As String)
			If strLinerSiteNo <> value Then
				strLinerSiteNo = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property LinerSiteIdx As Integer
		Get
			Return lLinerSiteIdx 
		End Get
		Set(ByVal value As Integer)
			If lLinerSiteIdx <> value Then
				lLinerSiteIdx = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property LinerSiteType As Integer
		Get
			Return lLinerSiteType 
		End Get
		Set(ByVal value As Integer)
			If lLinerSiteType <> value Then
				lLinerSiteType = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property LinerSiteKM As Decimal
		Get
			Return cLinerSiteKM 
		End Get
		Set(ByVal value As Decimal)
			If cLinerSiteKM <> value Then
				cLinerSiteKM = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property LinerSiteNote As String
		Get
			Return strLinerSiteNote 
		End Get
		Set(ByVal value As String)
			If strLinerSiteNote <> value Then
				strLinerSiteNote = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property


    ''' <summary>
    ''' A negative key, whether passed in or stored, means there is no row to read. On success the
    ''' object becomes Loaded and any unsaved edits are overwritten.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        ' For example, after a load of row 7, LoadFromDB() reads row 7 again. On a fresh object
        ' both the argument and the stored ID are -1, so it returns False without setting any
        ' message.
        If lKey < 0 Then lKey = lLinerSiteID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' When no row matches, LoadDataFromDB returns False before touching any field, so the
            ' object keeps its old data and status.
            If Not LoadDataFromDB(lKey) Then Return False
            lLinerSiteID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            Return False
        End If

        ' The status becomes Loaded only after every field has been filled, which lets later
        ' setter calls mark the record Changed.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded

        Exit Function
ErrorHandle:
        ' An error raised outside LoadDataFromDB wipes the object back to a blank New record, so
        ' partly read data is never left marked as loaded.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lLinerSiteID
        If lKey < 0 Then Return False
        ' The same key is already loaded and unedited, so the fields in memory match the row and
        ' only the status flips to New. LinerSiteID is -1 until SaveToDB stores the inserted one.
        If lKey = lLinerSiteID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then 
            lLinerSiteID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            ' A different key, or an object that is New or edited, needs a fresh read. For
            ' example, CopyFromDB(5) on an object holding row 9 discards its data, reads row 5 and
            ' then detaches it as New.
            If LoadFromDB(lKey) Then
                lLinerSiteID  = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The status decides the statement: New inserts, Changed updates, Loaded writes nothing and
    ''' returns True, and any other status, such as Deleted, fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String
        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus

                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()

                    ' The inserted row's key comes back from the service. Only a positive value
                    ' counts as success; otherwise the returned value is left in LinerSiteID and
                    ' the error path runs.
                    lLinerSiteID = G_objService.DB_GetInsertID(strSql, False)
                    If lLinerSiteID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSql = GetUpdateSQL()

                    ' The update targets the row whose key is currently held in LinerSiteID.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    Return True

                Case Else  '状态错误
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for LinerSiteID when no key is given. On success ClearData
    ''' resets this object to New with ID -1, even when lKey named another row, so callers never
    ''' see Deleted after a successful delete.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lLinerSiteID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is concatenated as a plain number with no quoting.
            Dim strSql = "Delete From TsLinerSite Where LinerSiteID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusDeleted
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ClearData()

Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

	Private Function LoadDataFromDB(ByVal lKey As Integer) As boolean
		Dim strSql As String
		Dim objRs As Recordset

		On Error GoTo ErrorHandle

		LoadDataFromDB = False
		' The key is concatenated as an integer. Select * is used, and the fields are then read by
		' column name.
		strSql = "Select * From TsLinerSite Where LinerSiteID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' If no row matches, the method returns False without setting a message, so LoadFromDB
        ' fails with ErrorMessage unchanged.
        If objRs.EOF Then objRs.Close() : Return False

		LoadDataFromDB = True
		' Numeric columns go through SB_MyVal and text columns through SB_MyTrim before they are
		' assigned.
		lLinerSiteID = G_objService.SB_MyVal(objRs.Fields("LinerSiteID").Value) 
		strLinerNo = G_objService.SB_MyTrim(objRs.Fields("LinerNo").Value) 
		strLinerSiteNo = G_objService.SB_MyTrim(objRs.Fields("LinerSiteNo").Value) 
		lLinerSiteIdx = G_objService.SB_MyVal(objRs.Fields("LinerSiteIdx").Value) 
		lLinerSiteType = G_objService.SB_MyVal(objRs.Fields("LinerSiteType").Value) 
		cLinerSiteKM = G_objService.SB_MyVal(objRs.Fields("LinerSiteKM").Value) 
		strLinerSiteNote = G_objService.SB_MyTrim(objRs.Fields("LinerSiteNote").Value) 

		objRs.Close()
		Exit Function
ErrorHandle:
		' objRs is still Nothing when the select call itself raised the error, so it is closed
		' only if it was opened.
		If Not objRs Is Nothing Then objRs.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Every data column is written each time, not only the ones that changed. Text is wrapped in
	''' quotes after SB_FormatSQLString, and numbers are passed through SB_FormatSQLNumber unquoted.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSql As String

		strSql = "Update TsLinerSite Set "
		strSql = strSql & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		strSql = strSql & "LinerSiteNo='" & G_objService.SB_FormatSQLString(strLinerSiteNo) & "',"
		strSql = strSql & "LinerSiteIdx=" & G_objService.SB_FormatSQLNumber(lLinerSiteIdx) & ","
		strSql = strSql & "LinerSiteType=" & G_objService.SB_FormatSQLNumber(lLinerSiteType) & ","
		strSql = strSql & "LinerSiteKM=" & G_objService.SB_FormatSQLNumber(cLinerSiteKM) & ","
		strSql = strSql & "LinerSiteNote='" & G_objService.SB_FormatSQLString(strLinerSiteNote) & "'"

		strSql = strSql & " Where LinerSiteID=" & lLinerSiteID

		Return strSql
	End Function

	Friend Function GetInsertSQL() As String
		Dim strSql As String

		' LinerSiteID is left out because the database supplies it, and SaveToDB reads it back
		' through DB_GetInsertID. The column list and the value list must stay in the same order.
		strSql = "Insert Into TsLinerSite ("
		strSql = strSql & "LinerNo,"
		strSql = strSql & "LinerSiteNo,"
		strSql = strSql & "LinerSiteIdx,"
		strSql = strSql & "LinerSiteType,"
		strSql = strSql & "LinerSiteKM,"
		strSql = strSql & "LinerSiteNote"
		strSql = strSql & ") Values("
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerSiteNo) & "',"
		strSql = strSql & G_objService.SB_FormatSQLNumber(lLinerSiteIdx) & ","
		strSql = strSql & G_objService.SB_FormatSQLNumber(lLinerSiteType) & ","
		strSql = strSql & G_objService.SB_FormatSQLNumber(cLinerSiteKM) & ","
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerSiteNote) & "'"
		strSql = strSql & ")"

		Return strSql
	End Function

	''' <summary>
	''' Resets to a blank New record: ID -1, empty strings and zero numbers.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' This also runs after a successful Delete and when LoadFromDB hits an error, so both
		' leave the object ready for a fresh insert.
		lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
		lLinerSiteID = -1
		strLinerNo = ""
		strLinerSiteNo = ""
		lLinerSiteIdx = 0
		lLinerSiteType = 0
		cLinerSiteKM = 0
		strLinerSiteNote = ""
	End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. A New record stays New, so edits made before its first save
    ''' still end in an insert, and Deleted is left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '设置记录状态
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew '记录已建立
            Case SysConst.SysObjStatusConstants.SysObjStatusChanged '记录已修改
            Case SysConst.SysObjStatusConstants.SysObjStatusLoaded '记录已读行完成
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case SysConst.SysObjStatusConstants.SysObjStatusDeleted '对象已销毁
        End Select
    End Sub

End Class
