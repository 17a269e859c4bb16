' Maps one TrkCarVerify table row to an object holding a row ID, a bill ID and a liner ID, a site
' number, fifteen integer flag fields, a making date, a making person number and a note. All
' database work goes through G_objService. SetService stores that service, and LoadFromDB,
' CopyFromDB, SaveToDB and Delete each call it. Setters mark a Loaded object Changed through
' ChangeObjStatus, LoadFromDB marks it Loaded and ClearData marks it New. SaveToDB then picks
' GetInsertSQL or GetUpdateSQL from that state. The database methods trap errors with On Error,
' return False and append text to strErrorMsg instead of raising.
Option Strict Off
Option Explicit On

''' <summary>
''' Holds one TrkCarVerify row and tracks its state through lObjStatus (New, Changed, Loaded,
''' Deleted). SaveToDB picks insert or update from that state.
''' </summary>
Public Class TrkCarVerify
    Inherits AWSysBase.SysBaseCargo
	
	''' <summary>
	''' Lifecycle state read by SaveToDB and ChangeObjStatus. ClearData sets New, a successful
	''' LoadFromDB or SaveToDB sets Loaded, and Delete sets Deleted just before ClearData sets New
	''' again.
	''' </summary>
	Private lObjStatus As AWSysBase.SysConst.SysObjStatusConstants
	''' <summary>
	''' Failure paths append to this text. Only the ErrorMessage setter replaces it, so messages
	''' from earlier calls pile up until a caller clears it.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Row key. -1 means the record is not yet stored. LoadFromDB, CopyFromDB and Delete fall back
	''' to this value when they are called without a key.
	''' </summary>
	Private lTrkCarVerifyID As Integer
	Private lTrkCarBillID As Integer
	Private lTrkCarLinerID As Integer
	Private strVeriSiteNo As String
	''' <summary>
	''' The flag fields are plain integers with no range check. ClearData sets each one to 0, and
	''' GetInsertSQL and GetUpdateSQL write them through SB_FormatSQLNumber.
	''' </summary>
	Private lVeriDriverFlag As Integer
	Private lVeriPaperFlag As Integer
	Private lVeriSafeBeltFlag As Integer
	Private lVeriTrunFlag As Integer
	Private lVeriBreakFlag As Integer
	Private lVeriTyreFlag As Integer
	Private lVeriCarriageFlag As Integer
	Private lVeriEngineFlag As Integer
	Private lVeriCircuitFlag As Integer
	Private lVeriPartsFlag As Integer
	Private lVeriEquipFlag As Integer
	Private lVeriAirPathFlag As Integer
	Private lVeriCareFlag As Integer
	Private lVeriFireFlag As Integer
	Private lVeriGPSFlag As Integer
	''' <summary>
	''' Written into SQL as a quoted yyyy-MM-dd HH:mm:ss literal. ClearData sets it to 1900-01-01.
	''' </summary>
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private strVeriNote As String

    Public Sub New()
        MyBase.New()
        ' A new object starts as an empty New record with ID -1.
        SetDefaultNew()
    End Sub
	
	''' <summary>
	''' Stores the service only when it reports a live connection. On False, G_objService keeps
	''' whatever it held before, and later database calls use that.
	''' </summary>
	Public Function SetService(ByVal objSvc As AWSysBase.SysServer) As Boolean
		
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	
	''' <summary>
	''' Assigning here bypasses ChangeObjStatus, so a caller can force any state. For example,
	''' setting Changed on a Loaded record makes the next SaveToDB run an update.
	''' </summary>
	Public Property ObjStatus() As AWSysBase.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As AWSysBase.SysConst.SysObjStatusConstants)
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	''' <summary>
	''' The only way to clear the accumulated error text is to assign an empty string here.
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
	''' Unlike the other data setters, this one never marks the record Changed. On a Loaded record,
	''' changing the ID makes SaveToDB return True without writing. On a Changed record, the update
	''' targets the new ID.
	''' </summary>
	Public Property TrkCarVerifyID() As Integer
		Get
			TrkCarVerifyID = lTrkCarVerifyID
		End Get
		Set(ByVal Value As Integer)
			lTrkCarVerifyID = Value
		End Set
	End Property
	
	Public Property TrkCarBillID() As Integer
		Get
			TrkCarBillID = lTrkCarBillID
		End Get
		Set(ByVal Value As Integer)
			' The value is compared first, so assigning the value already held does not turn a
			' Loaded record into Changed.
			If lTrkCarBillID <> Value Then
				lTrkCarBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TrkCarLinerID() As Integer
		Get
			TrkCarLinerID = lTrkCarLinerID
		End Get
		Set(ByVal Value As Integer)
			If lTrkCarLinerID <> Value Then
				lTrkCarLinerID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriSiteNo() As String
		Get
			VeriSiteNo = strVeriSiteNo
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and an empty string as equal, so assigning
			' Nothing over "" leaves the status alone.
			If strVeriSiteNo <> Value Then
				strVeriSiteNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriDriverFlag() As Integer
		Get
			VeriDriverFlag = lVeriDriverFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriDriverFlag <> Value Then
				lVeriDriverFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriPaperFlag() As Integer
		Get
			VeriPaperFlag = lVeriPaperFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriPaperFlag <> Value Then
				lVeriPaperFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriSafeBeltFlag() As Integer
		Get
			VeriSafeBeltFlag = lVeriSafeBeltFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriSafeBeltFlag <> Value Then
				lVeriSafeBeltFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriTrunFlag() As Integer
		Get
			VeriTrunFlag = lVeriTrunFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriTrunFlag <> Value Then
				lVeriTrunFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriBreakFlag() As Integer
		Get
			VeriBreakFlag = lVeriBreakFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriBreakFlag <> Value Then
				lVeriBreakFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriTyreFlag() As Integer
		Get
			VeriTyreFlag = lVeriTyreFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriTyreFlag <> Value Then
				lVeriTyreFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriCarriageFlag() As Integer
		Get
			VeriCarriageFlag = lVeriCarriageFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriCarriageFlag <> Value Then
				lVeriCarriageFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriEngineFlag() As Integer
		Get
			VeriEngineFlag = lVeriEngineFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriEngineFlag <> Value Then
				lVeriEngineFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriCircuitFlag() As Integer
		Get
			VeriCircuitFlag = lVeriCircuitFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriCircuitFlag <> Value Then
				lVeriCircuitFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriPartsFlag() As Integer
		Get
			VeriPartsFlag = lVeriPartsFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriPartsFlag <> Value Then
				lVeriPartsFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriEquipFlag() As Integer
		Get
			VeriEquipFlag = lVeriEquipFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriEquipFlag <> Value Then
				lVeriEquipFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriAirPathFlag() As Integer
		Get
			VeriAirPathFlag = lVeriAirPathFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriAirPathFlag <> Value Then
				lVeriAirPathFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriCareFlag() As Integer
		Get
			VeriCareFlag = lVeriCareFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriCareFlag <> Value Then
				lVeriCareFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriFireFlag() As Integer
		Get
			VeriFireFlag = lVeriFireFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriFireFlag <> Value Then
				lVeriFireFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriGPSFlag() As Integer
		Get
			VeriGPSFlag = lVeriGPSFlag
		End Get
		Set(ByVal Value As Integer)
			If lVeriGPSFlag <> Value Then
				lVeriGPSFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			' Dates compare exactly, so a value that differs only in its seconds still marks a
			' Loaded record Changed.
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
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property VeriNote() As String
		Get
			VeriNote = strVeriNote
		End Get
		Set(ByVal Value As String)
			If strVeriNote <> Value Then
				strVeriNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Reads one row by key. With no key, or a negative one, it reloads the ID already held. If
	''' that ID is also negative, as on a fresh object, the function returns False at once, without
	''' clearing data or setting a message.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bRet As Boolean
		
		On Error GoTo LoadFromDB_Error
		
		If lKey < 0 Then
			lKey = lTrkCarVerifyID
		End If
		
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If
		
		bRet = False
		
		' The connection is checked again here because SetService only checked it once, when the
		' service was stored.
		If G_objService.DB_IsConnect = True Then
			' LoadDataFromDB fills the fields directly rather than through the setters, so loading
			' does not trigger ChangeObjStatus.
			bRet = LoadDataFromDB(lKey)
			If bRet = False Then GoTo LoadFromDB_Error
			lTrkCarVerifyID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo LoadFromDB_Error
		End If
		' Only a successful load reaches this line, so later setter calls mark the record Changed.
		lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
		Exit Function
		
LoadFromDB_Error: 
		' On any failure, including a missing row, the object is reset to an empty New record.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Turns a stored row into an unsaved duplicate. Example: holding Loaded row 7, CopyFromDB() or
	''' CopyFromDB(7) skips the database and only sets ID -1 and status New. CopyFromDB(9) first
	''' loads row 9 through LoadFromDB and then does the same. A failed load returns False, with the
	''' object already cleared by LoadFromDB.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then
			lKey = lTrkCarVerifyID
		End If
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lTrkCarVerifyID And lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded Then 
			lTrkCarVerifyID = -1
			lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) = True Then 
			' With ID -1 and status New, a later SaveToDB inserts a new row and leaves the source
			' row untouched.
			lTrkCarVerifyID = -1
			lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	''' <summary>
	''' Writes according to lObjStatus and also returns True when there is nothing to write. After
	''' either write the status is Loaded, so calling it again with no edits touches nothing.
	''' </summary>
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		
		On Error GoTo SaveToDB_Error
		
		If G_objService.DB_IsConnect = True Then
			Select Case lObjStatus
				Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
					
					strSQL = GetInsertSQL()
					' The new ID comes back from the insert. On a result of 0 or less it stays in
					' the field and the status stays New, so a retry inserts again.
					lTrkCarVerifyID = G_objService.DB_GetInsertID(strSQL, False)
					' Only a positive ID counts as success. A result of 0 sets the insert error
					' message.
					If lTrkCarVerifyID > 0 Then
						lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveToDB_Error
					End If
					
				Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
					
					' The update rewrites every data column from the current fields, not only the
					' edited ones, and its Where clause uses the ID held now.
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveToDB_Error
					End If
					
				' Nothing was edited since the last load or save, so no SQL is sent.
				Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
					SaveToDB = True
					
				' This covers Deleted and any other status. Such an object cannot be saved until
				' ClearData or a load resets it.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveToDB_Error
					
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo SaveToDB_Error
		End If
		
		Exit Function
		
SaveToDB_Error: 
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
		
	End Function
	
	''' <summary>
	''' Deletes by key, defaulting to the held ID. Success depends only on DB_ExecUpdateSQL
	''' returning True.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		
		On Error GoTo Delete_Error
		
		If lKey < 0 Then
			lKey = lTrkCarVerifyID
		End If
		
		' A negative key sets a message and returns without touching the database or the fields.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect = True Then
			
			strSQL = "Delete From TrkCarVerify Where TrkCarVerifyID= " & lKey
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusDeleted
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo Delete_Error
			End If
			
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo Delete_Error
		End If
		
		' ClearData sets the status back to New and the ID to -1, so after a successful Delete the
		' object reads as a fresh empty record, never as Deleted. This also happens when lKey
		' named a row other than the one held here.
		ClearData()
		Exit Function
		
' On failure the fields and the status stay as they were, unlike LoadFromDB, which clears the
' object on failure.
Delete_Error: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	''' <summary>
	''' Fills every field from the first row the select returns. When no row matches, it closes the
	''' recordset and returns False with the fields unchanged. A runtime error partway through can
	''' leave some fields filled, and LoadFromDB's handler then clears them. It never sets
	''' lObjStatus, which LoadFromDB does after it returns.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsData As ADODB.Recordset
		
		On Error GoTo LoadDataFromDB_Error
		
		' The key is an Integer, so only digits and an optional sign end up in the Where clause.
		rsData = G_objService.DB_ExecSelectSQL("Select * From TrkCarVerify Where TrkCarVerifyID = " & lKey, False)
		
		If rsData.EOF Then
			LoadDataFromDB = False
			rsData.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		
		' Column names here must match those in GetInsertSQL and GetUpdateSQL. A misspelt name
		' raises an error that lands in the handler below.
		lTrkCarVerifyID = G_objService.SB_MyVal(rsData.Fields("TrkCarVerifyID").Value)
		lTrkCarBillID = G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").Value)
		lTrkCarLinerID = G_objService.SB_MyVal(rsData.Fields("TrkCarLinerID").Value)
		strVeriSiteNo = G_objService.SB_MyTrim(rsData.Fields("VeriSiteNo").Value)
		lVeriDriverFlag = G_objService.SB_MyVal(rsData.Fields("VeriDriverFlag").Value)
		lVeriPaperFlag = G_objService.SB_MyVal(rsData.Fields("VeriPaperFlag").Value)
		lVeriSafeBeltFlag = G_objService.SB_MyVal(rsData.Fields("VeriSafeBeltFlag").Value)
		lVeriTrunFlag = G_objService.SB_MyVal(rsData.Fields("VeriTrunFlag").Value)
		lVeriBreakFlag = G_objService.SB_MyVal(rsData.Fields("VeriBreakFlag").Value)
		lVeriTyreFlag = G_objService.SB_MyVal(rsData.Fields("VeriTyreFlag").Value)
		lVeriCarriageFlag = G_objService.SB_MyVal(rsData.Fields("VeriCarriageFlag").Value)
		lVeriEngineFlag = G_objService.SB_MyVal(rsData.Fields("VeriEngineFlag").Value)
		lVeriCircuitFlag = G_objService.SB_MyVal(rsData.Fields("VeriCircuitFlag").Value)
		lVeriPartsFlag = G_objService.SB_MyVal(rsData.Fields("VeriPartsFlag").Value)
		lVeriEquipFlag = G_objService.SB_MyVal(rsData.Fields("VeriEquipFlag").Value)
		lVeriAirPathFlag = G_objService.SB_MyVal(rsData.Fields("VeriAirPathFlag").Value)
		lVeriCareFlag = G_objService.SB_MyVal(rsData.Fields("VeriCareFlag").Value)
		lVeriFireFlag = G_objService.SB_MyVal(rsData.Fields("VeriFireFlag").Value)
		lVeriGPSFlag = G_objService.SB_MyVal(rsData.Fields("VeriGPSFlag").Value)
		' Dates go through DB_MyDate and text through SB_MyTrim, unlike the numeric fields, which
		' go through SB_MyVal.
		dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
		strVeriNote = G_objService.SB_MyTrim(rsData.Fields("VeriNote").Value)
		
		rsData.Close()
		Exit Function
		
LoadDataFromDB_Error: 
		' rsData is Nothing when the select itself failed. The check keeps the handler from
		' raising a second error on Close.
		If Not rsData Is Nothing Then rsData.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds an UPDATE of all 21 data columns. Text passes through SB_FormatSQLString inside
	''' single quotes and numbers through SB_FormatSQLNumber. The function has no error trap of its
	''' own, so an error raised here is caught by SaveToDB's handler.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update TrkCarVerify Set "
		strSQL = strSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
		strSQL = strSQL & "TrkCarLinerID=" & G_objService.SB_FormatSQLNumber(lTrkCarLinerID) & ","
		strSQL = strSQL & "VeriSiteNo='" & G_objService.SB_FormatSQLString(strVeriSiteNo) & "',"
		strSQL = strSQL & "VeriDriverFlag=" & G_objService.SB_FormatSQLNumber(lVeriDriverFlag) & ","
		strSQL = strSQL & "VeriPaperFlag=" & G_objService.SB_FormatSQLNumber(lVeriPaperFlag) & ","
		strSQL = strSQL & "VeriSafeBeltFlag=" & G_objService.SB_FormatSQLNumber(lVeriSafeBeltFlag) & ","
		strSQL = strSQL & "VeriTrunFlag=" & G_objService.SB_FormatSQLNumber(lVeriTrunFlag) & ","
		strSQL = strSQL & "VeriBreakFlag=" & G_objService.SB_FormatSQLNumber(lVeriBreakFlag) & ","
		strSQL = strSQL & "VeriTyreFlag=" & G_objService.SB_FormatSQLNumber(lVeriTyreFlag) & ","
		strSQL = strSQL & "VeriCarriageFlag=" & G_objService.SB_FormatSQLNumber(lVeriCarriageFlag) & ","
		strSQL = strSQL & "VeriEngineFlag=" & G_objService.SB_FormatSQLNumber(lVeriEngineFlag) & ","
		strSQL = strSQL & "VeriCircuitFlag=" & G_objService.SB_FormatSQLNumber(lVeriCircuitFlag) & ","
		strSQL = strSQL & "VeriPartsFlag=" & G_objService.SB_FormatSQLNumber(lVeriPartsFlag) & ","
		strSQL = strSQL & "VeriEquipFlag=" & G_objService.SB_FormatSQLNumber(lVeriEquipFlag) & ","
		strSQL = strSQL & "VeriAirPathFlag=" & G_objService.SB_FormatSQLNumber(lVeriAirPathFlag) & ","
		strSQL = strSQL & "VeriCareFlag=" & G_objService.SB_FormatSQLNumber(lVeriCareFlag) & ","
		strSQL = strSQL & "VeriFireFlag=" & G_objService.SB_FormatSQLNumber(lVeriFireFlag) & ","
		strSQL = strSQL & "VeriGPSFlag=" & G_objService.SB_FormatSQLNumber(lVeriGPSFlag) & ","
		' For the cleared default date this produces '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "VeriNote='" & G_objService.SB_FormatSQLString(strVeriNote) & "'"
		strSQL = strSQL & " Where TrkCarVerifyID=" & lTrkCarVerifyID
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' The column list and the Values list must keep the same order, 21 entries each.
	''' TrkCarVerifyID is left out, and SaveToDB takes the new ID from DB_GetInsertID.
	''' </summary>
	Friend Function GetInsertSQL() As String
		Dim strSQL As String
		
		strSQL = "Insert Into TrkCarVerify ("
		strSQL = strSQL & "TrkCarBillID,"
		strSQL = strSQL & "TrkCarLinerID,"
		strSQL = strSQL & "VeriSiteNo,"
		strSQL = strSQL & "VeriDriverFlag,"
		strSQL = strSQL & "VeriPaperFlag,"
		strSQL = strSQL & "VeriSafeBeltFlag,"
		strSQL = strSQL & "VeriTrunFlag,"
		strSQL = strSQL & "VeriBreakFlag,"
		strSQL = strSQL & "VeriTyreFlag,"
		strSQL = strSQL & "VeriCarriageFlag,"
		strSQL = strSQL & "VeriEngineFlag,"
		strSQL = strSQL & "VeriCircuitFlag,"
		strSQL = strSQL & "VeriPartsFlag,"
		strSQL = strSQL & "VeriEquipFlag,"
		strSQL = strSQL & "VeriAirPathFlag,"
		strSQL = strSQL & "VeriCareFlag,"
		strSQL = strSQL & "VeriFireFlag,"
		strSQL = strSQL & "VeriGPSFlag,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "VeriNote"
		strSQL = strSQL & ") Values("
		' Each value below lines up by position with the column named above. Inserting or removing
		' one entry in only one list shifts every later value into the wrong column.
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarLinerID) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVeriSiteNo) & "',"
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriDriverFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriPaperFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriSafeBeltFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriTrunFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriBreakFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriTyreFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriCarriageFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriEngineFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriCircuitFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriPartsFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriEquipFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriAirPathFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriCareFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriFireFlag) & ","
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lVeriGPSFlag) & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVeriNote) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets to an empty New record by assigning fields directly, so ChangeObjStatus never runs.
	''' The bill ID and liner ID become -1 like the row ID, while the flags become 0. strErrorMsg is
	''' kept as it was.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
		
		' With ID -1, a following LoadFromDB or Delete called without a key returns False instead
		' of reaching the database.
		lTrkCarVerifyID = -1
		lTrkCarBillID = -1
		lTrkCarLinerID = -1
		strVeriSiteNo = ""
		lVeriDriverFlag = 0
		lVeriPaperFlag = 0
		lVeriSafeBeltFlag = 0
		lVeriTrunFlag = 0
		lVeriBreakFlag = 0
		lVeriTyreFlag = 0
		lVeriCarriageFlag = 0
		lVeriEngineFlag = 0
		lVeriCircuitFlag = 0
		lVeriPartsFlag = 0
		lVeriEquipFlag = 0
		lVeriAirPathFlag = 0
		lVeriCareFlag = 0
		lVeriFireFlag = 0
		lVeriGPSFlag = 0
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strVeriNote = ""
		
	End Sub
	
	''' <summary>
	''' Called from the constructor and only delegates to ClearData, so a new object and a cleared
	''' one start identical.
	''' </summary>
	Private Sub SetDefaultNew()
		ClearData()
	End Sub
	
	''' <summary>
	''' Only a Loaded record becomes Changed. A New record stays New, so a record that was never saved
	''' is still inserted rather than updated, and a Deleted one is not revived by setter calls.
	''' </summary>
	Private Sub ChangeObjStatus()
		' New, Changed and Deleted have empty bodies, and any other value matches no case, so only
		' Loaded is ever changed here.
		Select Case lObjStatus
			Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusNew
			Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
			Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusLoaded
				lObjStatus = AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusChanged
			Case AWSysBase.SysConst.SysObjStatusConstants.SysObjStatusDeleted
		End Select
	End Sub
End Class
