Imports AWSysBase
Imports AWSysBase.SysConst
''' <summary>
''' Record of one driver assigned to a freight order, with a dirty state: New rows are inserted,
''' Changed rows are updated, and Loaded rows are left alone on save.
''' </summary>
Public Class TrkDriver
	Inherits SysBaseCargo
	Private lObjStatus As SysObjStatusConstants
	Private strErrorMsg As String
	Private lTrkDriverID As Integer
	Private lOrderBillID As Integer		'订单编号
	Private lTrkCarBillID As Integer		'车辆订单号
	Private lTrkTraceID As Integer		'车货跟踪编号
	Private dtMakingDate As Date		'制单日期
	Private strMakingPersonNo As String		'制单人
	Private strDriverName As String		'司机姓名
	Private strDriverMobile As String		'司机移动电话
	Private strDriverCarCode As String		'司机车牌号
	Private strDriverCarTypeNo As String		'司机车辆类型编号
	Private strDriverNote As String		'司机留言
	Private strMakingWX As String		'制单人微信
	Private cDriverLongitude As Decimal		'司机经度
	Private cDriverLatitude As Decimal		'司机纬度
	Private strDriverLocation As String		'司机地址
	Public Sub New()
		Call SetDefaultNew()
	End Sub
	''' <summary>
	''' A service is accepted only while it is connected. On False, the previously set G_objService
	''' stays in use.
	''' </summary>
	Public Function SetService(objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(lValue As SysObjStatusConstants)
			' Setting the state bypasses ChangeObjStatus, so callers can force any state,
			' including back to Loaded.
			If lObjStatus <> lValue Then
				lObjStatus = lValue
			End If
		End Set
	End Property
	Public Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
		Set(strIn As String)
			strErrorMsg = strIn
		End Set
	End Property

	Public Property TrkDriverID() As Integer
		Get
			TrkDriverID = lTrkDriverID
		End Get
		Set(lValue As Integer)
			lTrkDriverID = lValue
		End Set
	End Property

	Public Property OrderBillID() As Integer		'订单编号
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(lValue As Integer)
			If lOrderBillID <> lValue Then
				lOrderBillID = lValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TrkCarBillID() As Integer		'车辆订单号
		Get
			TrkCarBillID = lTrkCarBillID
		End Get
		Set(lValue As Integer)
			If lTrkCarBillID <> lValue Then
				lTrkCarBillID = lValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TrkTraceID() As Integer		'车货跟踪编号
		Get
			TrkTraceID = lTrkTraceID
		End Get
		Set(lValue As Integer)
			If lTrkTraceID <> lValue Then
				lTrkTraceID = lValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As Date		'制单日期
		Get
			MakingDate = dtMakingDate
		End Get
		Set(dtValue As Date)
			If dtMakingDate <> dtValue Then
				dtMakingDate = dtValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String		'制单人
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(strIn As String)
			If strMakingPersonNo <> strIn Then
				strMakingPersonNo = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverName() As String		'司机姓名
		Get
			DriverName = strDriverName
		End Get
		Set(strIn As String)
			If strDriverName <> strIn Then
				strDriverName = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverMobile() As String		'司机移动电话
		Get
			DriverMobile = strDriverMobile
		End Get
		Set(strIn As String)
			If strDriverMobile <> strIn Then
				strDriverMobile = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverCarCode() As String		'司机车牌号
		Get
			DriverCarCode = strDriverCarCode
		End Get
		Set(strIn As String)
			If strDriverCarCode <> strIn Then
				strDriverCarCode = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverCarTypeNo() As String		'司机车辆类型编号
		Get
			DriverCarTypeNo = strDriverCarTypeNo
		End Get
		Set(strIn As String)
			If strDriverCarTypeNo <> strIn Then
				strDriverCarTypeNo = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverNote() As String		'司机留言
		Get
			DriverNote = strDriverNote
		End Get
		Set(strIn As String)
			If strDriverNote <> strIn Then
				strDriverNote = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingWX() As String		'制单人微信
		Get
			MakingWX = strMakingWX
		End Get
		Set(strIn As String)
			If strMakingWX <> strIn Then
				strMakingWX = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverLongitude() As Decimal		'司机经度
		Get
			DriverLongitude = cDriverLongitude
		End Get
		Set(cValue As Decimal)
			If cDriverLongitude <> cValue Then
				cDriverLongitude = cValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverLatitude() As Decimal		'司机纬度
		Get
			DriverLatitude = cDriverLatitude
		End Get
		Set(cValue As Decimal)
			If cDriverLatitude <> cValue Then
				cDriverLatitude = cValue
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DriverLocation() As String		'司机地址
		Get
			DriverLocation = strDriverLocation
		End Get
		Set(strIn As String)
			If strDriverLocation <> strIn Then
				strDriverLocation = strIn
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
		On Error GoTo L1

		' -1 means use the current ID. If that is still negative, the call returns False without
		' touching ErrorMessage.
		If lKey < 0 Then
			lKey = lTrkDriverID
		End If

		If lKey < 0 Then
			Return False
		End If

		LoadFromDB = False
		If G_objService.DB_IsConnect = True Then
			If Not LoadDataFromDB(lKey) Then GoTo L1
			lTrkDriverID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' This is set last because LoadDataFromDB writes the fields directly, bypassing
		' ChangeObjStatus. The state after a load is always Loaded.
		lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
		Exit Function
L1:
		' A failed load wipes every field and resets the ID to -1 and the state to New. The
		' previous contents are lost.
		Call ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lTrkDriverID
		End If

		If lKey < 0 Then
			Return False
		End If

		' This object already holds that row unchanged, so the database is not read again. The ID
		' goes to -1 as after a reload.
		If lKey = lTrkDriverID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
			lTrkDriverID = -1
			lObjStatus = SysObjStatusConstants.SysObjStatusNew
			Return True
		End If

		' The loaded row becomes a template. The ID goes to -1 and the state to New, so the next
		' SaveToDB inserts a new row with the same values.
		If LoadFromDB(lKey) = True Then
			lTrkDriverID = -1
			lObjStatus = SysObjStatusConstants.SysObjStatusNew
			Return True
		Else
			Return False
		End If
	End Function

	Public Function SaveToDB() As Boolean
		On Error GoTo L2
		Dim strSQL As String

		If G_objService.DB_IsConnect = True Then
			' The state alone decides between insert and update. Setting ObjStatus directly forces
			' either path.
			Select Case lObjStatus
				Case SysObjStatusConstants.SysObjStatusNew
					strSQL = GetInsertSQL()
					' The new key comes back from the insert. A result of 0 or below counts as
					' failure, even though the insert statement has already run.
					lTrkDriverID = G_objService.DB_GetInsertID(strSQL, False)
					If lTrkDriverID > 0 Then
						lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
						SaveToDB = True
						Exit Function
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.SysObjStatusChanged
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
						SaveToDB = True
						Exit Function
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				' Nothing has changed since the load or the last save, so no SQL is sent.
				Case SysObjStatusConstants.SysObjStatusLoaded
					SaveToDB = True
					Exit Function
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
L2:
		' Errors are appended, never replaced. Messages keep building up across calls until a
		' caller resets ErrorMessage.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Public Function Delete(Optional lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim strSQL As String

		If lKey < 0 Then
			lKey = lTrkDriverID
		End If

		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		If G_objService.DB_IsConnect = True Then
			strSQL = "Delete From TrkDriver Where TrkDriverID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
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

		' Any successful delete clears this object, even when lKey named another row.
		Call ClearData(False)
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Private Function LoadDataFromDB(lKey As Integer) As Boolean
		On Error GoTo L0
		Dim strSQL As String
		Dim rsData As ADODB.Recordset

		strSQL = "Select * From TrkDriver Where TrkDriverID = " & CStr(lKey)
		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
		' No matching row gives False with no message of its own. LoadFromDB then clears the
		' object.
		If rsData.EOF = True Then
			LoadDataFromDB = False
			rsData.Close()
			Exit Function
		End If

		LoadDataFromDB = True

		lTrkDriverID =G_objService.SB_MyVal(rsData.Fields("TrkDriverID").Value)		 'TrkDriverID
		lOrderBillID =G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)		'*订单编号 OrderBillID
		lTrkCarBillID =G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").Value)		'*车辆订单号 TrkCarBillID
		lTrkTraceID =G_objService.SB_MyVal(rsData.Fields("TrkTraceID").Value)		'*车货跟踪编号 TrkTraceID
		dtMakingDate =G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)		'*制单日期 MakingDate
		strMakingPersonNo =G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)		'*制单人 MakingPersonNo
		strDriverName =G_objService.SB_MyTrim(rsData.Fields("DriverName").Value)		'*司机姓名 DriverName
		strDriverMobile =G_objService.SB_MyTrim(rsData.Fields("DriverMobile").Value)		'*司机移动电话 DriverMobile
		strDriverCarCode =G_objService.SB_MyTrim(rsData.Fields("DriverCarCode").Value)		'*司机车牌号 DriverCarCode
		strDriverCarTypeNo =G_objService.SB_MyTrim(rsData.Fields("DriverCarTypeNo").Value)		'*司机车辆类型编号 DriverCarTypeNo
		strDriverNote =G_objService.SB_MyTrim(rsData.Fields("DriverNote").Value)		'*司机留言 DriverNote
		strMakingWX =G_objService.SB_MyTrim(rsData.Fields("MakingWX").Value)		'*制单人微信 MakingWX
		cDriverLongitude =G_objService.SB_MyVal(rsData.Fields("DriverLongitude").Value)		'*司机经度 DriverLongitude
		cDriverLatitude =G_objService.SB_MyVal(rsData.Fields("DriverLatitude").Value)		'*司机纬度 DriverLatitude
		strDriverLocation =G_objService.SB_MyTrim(rsData.Fields("DriverLocation").Value)		'*司机地址 DriverLocation

		rsData.Close()
		Exit Function
L0:
		If Not rsData Is Nothing Then rsData.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Friend Function GetUpdateSQL() As String		'Update From TrkDriver
		Dim strSQL As String

		strSQL = "Update TrkDriver Set "
		strSQL = strSQL & "OrderBillID=" & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","		'订单编号 OrderBillID
		strSQL = strSQL & "TrkCarBillID=" & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","		'车辆订单号 TrkCarBillID
		strSQL = strSQL & "TrkTraceID=" & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","		'车货跟踪编号 TrkTraceID
		' Fixed 24-hour layout, for example 2021-03-05 14:07:09. This must match the insert
		' statement.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate,"yyyy-MM-dd HH:mm:ss") & "',"		'制单日期 MakingDate
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"		'制单人 MakingPersonNo
		strSQL = strSQL & "DriverName='" & G_objService.SB_FormatSQLString(strDriverName) & "',"		'司机姓名 DriverName
		strSQL = strSQL & "DriverMobile='" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"		'司机移动电话 DriverMobile
		strSQL = strSQL & "DriverCarCode='" & G_objService.SB_FormatSQLString(strDriverCarCode) & "',"		'司机车牌号 DriverCarCode
		strSQL = strSQL & "DriverCarTypeNo='" & G_objService.SB_FormatSQLString(strDriverCarTypeNo) & "',"		'司机车辆类型编号 DriverCarTypeNo
		strSQL = strSQL & "DriverNote='" & G_objService.SB_FormatSQLString(strDriverNote) & "',"		'司机留言 DriverNote
		strSQL = strSQL & "MakingWX='" & G_objService.SB_FormatSQLString(strMakingWX) & "',"		'制单人微信 MakingWX
		' Decimals are written unquoted via SB_FormatSQLNumber, whose text has a point and a plain
		' minus sign whatever the culture, so it goes straight into the statement.
		strSQL = strSQL & "DriverLongitude=" & G_objService.SB_FormatSQLNumber(cDriverLongitude) & ","		'司机经度 DriverLongitude
		strSQL = strSQL & "DriverLatitude=" & G_objService.SB_FormatSQLNumber(cDriverLatitude) & ","		'司机纬度 DriverLatitude
		strSQL = strSQL & "DriverLocation='" & G_objService.SB_FormatSQLString(strDriverLocation) & "'"		'司机地址 DriverLocation
		' The row is chosen by the current TrkDriverID. Changing TrkDriverID does not mark the
		' object Changed.
		strSQL = strSQL & " Where TrkDriverID=" & CStr(lTrkDriverID)

		Return strSQL
	End Function

	Friend Function GetInsertSQL() As String		'Insert Into TrkDriver
		Dim strSQL As String

		' The column list and the value list below must stay in the same order and count.
		' TrkDriverID is left out, so the database assigns it.
		strSQL = "Insert Into TrkDriver ("
		strSQL = strSQL & "OrderBillID,"		'订单编号 OrderBillID
		strSQL = strSQL & "TrkCarBillID,"		'车辆订单号 TrkCarBillID
		strSQL = strSQL & "TrkTraceID,"		'车货跟踪编号 TrkTraceID
		strSQL = strSQL & "MakingDate,"		'制单日期 MakingDate
		strSQL = strSQL & "MakingPersonNo,"		'制单人 MakingPersonNo
		strSQL = strSQL & "DriverName,"		'司机姓名 DriverName
		strSQL = strSQL & "DriverMobile,"		'司机移动电话 DriverMobile
		strSQL = strSQL & "DriverCarCode,"		'司机车牌号 DriverCarCode
		strSQL = strSQL & "DriverCarTypeNo,"		'司机车辆类型编号 DriverCarTypeNo
		strSQL = strSQL & "DriverNote,"		'司机留言 DriverNote
		strSQL = strSQL & "MakingWX,"		'制单人微信 MakingWX
		strSQL = strSQL & "DriverLongitude,"		'司机经度 DriverLongitude
		strSQL = strSQL & "DriverLatitude,"		'司机纬度 DriverLatitude
		strSQL = strSQL & "DriverLocation"		'司机地址 DriverLocation
		strSQL = strSQL & ") Values("
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lOrderBillID) & ","		'订单编号 OrderBillID
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkCarBillID) & ","		'车辆订单号 TrkCarBillID
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(lTrkTraceID) & ","		'车货跟踪编号 TrkTraceID
		strSQL = strSQL & "'" & Format(dtMakingDate,"yyyy-MM-dd HH:mm:ss") & "',"		'制单日期 MakingDate
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"		'制单人 MakingPersonNo
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverName) & "',"		'司机姓名 DriverName
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"		'司机移动电话 DriverMobile
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverCarCode) & "',"		'司机车牌号 DriverCarCode
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverCarTypeNo) & "',"		'司机车辆类型编号 DriverCarTypeNo
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNote) & "',"		'司机留言 DriverNote
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingWX) & "',"		'制单人微信 MakingWX
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(cDriverLongitude) & ","		'司机经度 DriverLongitude
		strSQL = strSQL & G_objService.SB_FormatSQLNumber(cDriverLatitude) & ","		'司机纬度 DriverLatitude
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverLocation) & "'"		'司机地址 DriverLocation
		strSQL = strSQL & ")"

		Return strSQL
	End Function

	Public Sub ClearData(Optional bCopy As Boolean=False)
		lObjStatus = SysObjStatusConstants.SysObjStatusNew
		' -1 is the "no row" sentinel that LoadFromDB, CopyFromDB and Delete test with < 0.
		lTrkDriverID = -1
		lOrderBillID = -1		'订单编号
		lTrkCarBillID = -1		'车辆订单号
		lTrkTraceID = -1		'车货跟踪编号
		' The string is converted to a Date, which gives midnight on 1900-01-01 as the empty date.
		dtMakingDate = "1900-01-01"		'制单日期
		strMakingPersonNo = ""		'制单人
		strDriverName = ""		'司机姓名
		strDriverMobile = ""		'司机移动电话
		strDriverCarCode = ""		'司机车牌号
		strDriverCarTypeNo = ""		'司机车辆类型编号
		strDriverNote = ""		'司机留言
		strMakingWX = ""		'制单人微信
		cDriverLongitude = 0		'司机经度
		cDriverLatitude = 0		'司机纬度
		strDriverLocation = ""		'司机地址
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData(False)
	End Sub

	''' <summary>
	''' Only a Loaded object becomes Changed. A New object stays New, so edits to a never-saved
	''' or copied record still end in an insert, not an update.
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
