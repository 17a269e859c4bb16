' Maps one row of the TsMatContainer table onto an object and records its state as New, Loaded,
' Changed or Deleted, so that SaveToDB chooses an insert, an update or no write. All database work
' goes through G_objService, which SetService sets only when it is handed a connected SysServer.
' LoadFromDB reads a row through LoadDataFromDB, the property setters turn a Loaded object into
' Changed through ChangeObjStatus, and SaveToDB sends the text from GetInsertSQL or GetUpdateSQL.
' CopyFromDB detaches a stored row as an unsaved New copy, and Delete removes a row and then
' resets the object with ClearData.
Imports ADODB
Imports AWSysBase
Imports VB = Microsoft.VisualBasic
Imports System.Math

Public Class TsMatContainer
    Inherits SysBaseCargo

	''' <summary>
	''' This state picks the SaveToDB branch. Loading, saving, copying, deleting and ClearData
	''' assign it outright, and the data setters change it only through ChangeObjStatus.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants	'对象状态
    ''' <summary>
    ''' Each failure appends its text here, so the message can hold several failures until the
    ''' caller clears ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String    '错误信息

	''' <summary>
	''' -1 means no row is attached. It is the fallback key for LoadFromDB, CopyFromDB and Delete,
	''' and it forms the Where clause of GetUpdateSQL.
	''' </summary>
	Private lMatContainerID As Integer	'编号
	Private strMakingPersonNo As String	'制单人
	''' <summary>
	''' This value is written to the database as text in the form yyyy-MM-dd HH:mm:ss, so the time
	''' of day is saved along with the date.
	''' </summary>
	Private dtMakingDate As DateTime	'制单日期
	Private strContainerTypeNo As String	'料仓
	Private strMaterialNo As String	'物料
	Private cConQty As Decimal	'数量
	Private lValidFlag As Integer	'有效标志
	Private lConditionType As Integer	'病害类型

	''' <summary>
	''' SetDefaultNew runs ClearData, so a new object is New with ID -1 and its first SaveToDB
	''' inserts a row.
	''' </summary>
	Public Sub New( ) 
        SetDefaultNew() 
	End Sub

    ''' <summary>
    ''' A service that is not connected is rejected and the previous one stays in use. Call this
    ''' before any method that reads or writes the table.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Assigning here skips ChangeObjStatus, so any state can be forced; for example, setting
    ''' Loaded makes SaveToDB skip writing pending edits.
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
	''' Changing the key does not mark the record. On a Loaded object nothing is saved, and on a
	''' Changed one this ID chooses the row the update overwrites.
	''' </summary>
	Public Property MatContainerID As Integer
		Get
			Return lMatContainerID 
		End Get
		Set(ByVal value As Integer)
			lMatContainerID  = value 
		End Set
	End Property

	Public Property MakingPersonNo As String
		Get
			Return strMakingPersonNo 
		End Get
		Set(ByVal value As String)
			' Only a real change marks the record, so assigning the same value keeps a Loaded record
			' unmodified.
			If strMakingPersonNo <> value Then
				strMakingPersonNo = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	''' <summary>
	''' DateTime compares by value, so assigning the same date and time leaves a Loaded record
	''' unmodified.
	''' </summary>
	Public Property MakingDate As DateTime
		Get
			Return dtMakingDate 
		End Get
		Set(ByVal value As DateTime)
			If dtMakingDate <> value Then
				dtMakingDate = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property ContainerTypeNo As String
		Get
			Return strContainerTypeNo 
		End Get
		Set(ByVal value As String)
			If strContainerTypeNo <> value Then
				strContainerTypeNo = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property MaterialNo As String
		Get
			Return strMaterialNo 
		End Get
		Set(ByVal value As String)
			If strMaterialNo <> value Then
				strMaterialNo = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property ConQty As Decimal
		Get
			Return cConQty 
		End Get
		Set(ByVal value As Decimal)
			If cConQty <> value Then
				cConQty = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property ValidFlag As Integer
		Get
			Return lValidFlag 
		End Get
		Set(ByVal value As Integer)
			If lValidFlag <> value Then
				lValidFlag = value 
                ChangeObjStatus()
			End If 			
		End Set
	End Property

	Public Property ConditionType As Integer
		Get
			Return lConditionType 
		End Get
		Set(ByVal value As Integer)
			If lConditionType <> value Then
				lConditionType = value 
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

        ' An explicit non-negative key wins over the stored ID. A fresh object with no argument
        ' returns False without recording any message.
        If lKey < 0 Then lKey = lMatContainerID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row makes LoadDataFromDB return False before any field is written, so the
            ' object keeps its earlier contents and status.
            If Not LoadDataFromDB(lKey) Then Return False
            lMatContainerID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            Return False
        End If

        ' The status becomes Loaded only after every field has been filled, so later edits through
        ' the setters will mark the record Changed.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded

        Exit Function
ErrorHandle:
        ' An error outside LoadDataFromDB clears every field and returns the object to a blank New
        ' record.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lMatContainerID
        If lKey < 0 Then Return False
        ' The same key is already loaded and unedited, so the fields in memory match the row and
        ' only the status flips to New. MatContainerID is -1 until SaveToDB stores the inserted
        ' one.
        If lKey = lMatContainerID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then 
            lMatContainerID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            ' Any other key, or an object that is New or edited, is reloaded first, which discards
            ' unsaved edits. For example, with row 4 loaded, CopyFromDB(4) skips the read, while
            ' CopyFromDB(8) reads row 8 before setting the ID to -1.
            If LoadFromDB(lKey) Then
                lMatContainerID  = -1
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

                    ' The inserted row's key is read back here. A value of zero or less is treated
                    ' as failure, and that value stays in MatContainerID.
                    lMatContainerID = G_objService.DB_GetInsertID(strSql, False)
                    If lMatContainerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSql = GetUpdateSQL()

                    ' The update overwrites the row whose key is currently in MatContainerID,
                    ' writing every column.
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
    ''' Deletes the row for lKey, or for MatContainerID when no key is given. On success ClearData
    ''' resets this object to New with ID -1, even when lKey named another row, so callers never
    ''' see Deleted after a successful delete.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lMatContainerID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is concatenated as a plain number, the same way it is in the select and
            ' update statements.
            Dim strSql = "Delete From TsMatContainer Where MatContainerID= " & lKey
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
		' Select * is used and the fields are then read by column name, so the order of the
		' table's columns does not matter here.
		strSql = "Select * From TsMatContainer Where MatContainerID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' If no row matches, the method returns False without setting a message, so the caller's
        ' ErrorMessage is left as it was.
        If objRs.EOF Then objRs.Close() : Return False

		LoadDataFromDB = True
		lMatContainerID = G_objService.SB_MyVal(objRs.Fields("MatContainerID").Value) 
		strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value) 
		' MakingDate is converted through DB_MyDate, while numbers use SB_MyVal and text uses
		' SB_MyTrim.
		dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value) 
		strContainerTypeNo = G_objService.SB_MyTrim(objRs.Fields("ContainerTypeNo").Value) 
		strMaterialNo = G_objService.SB_MyTrim(objRs.Fields("MaterialNo").Value) 
		cConQty = G_objService.SB_MyVal(objRs.Fields("ConQty").Value) 
		lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value) 
		lConditionType = G_objService.SB_MyVal(objRs.Fields("ConditionType").Value) 

		objRs.Close()
		Exit Function
ErrorHandle:
		' When the select call itself raised the error, objRs was never assigned, so it is closed
		' only if it exists.
		If Not objRs Is Nothing Then objRs.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Every column is written on each update. The date is formatted as quoted text, so the
	''' ClearData default goes out as '1900-01-01 00:00:00'.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSql As String

		strSql = "Update TsMatContainer Set "
		strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSql = strSql & "MakingDate='" & Format(dtMakingDate,"yyyy-MM-dd HH:mm:ss") & "',"
		strSql = strSql & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSql = strSql & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
		strSql = strSql & "ConQty=" & G_objService.SB_FormatSQLNumber(cConQty) & ","
		strSql = strSql & "ValidFlag=" & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
		' ConditionType is the last assignment, so it takes no trailing comma before the Where
		' clause.
		strSql = strSql & "ConditionType=" & G_objService.SB_FormatSQLNumber(lConditionType) & ""

		strSql = strSql & " Where MatContainerID=" & lMatContainerID

		Return strSql
	End Function

	Friend Function GetInsertSQL() As String
		Dim strSql As String

		' MatContainerID is not inserted because SaveToDB reads the database's key back. The seven
		' column names must stay in the same order as the seven values below.
		strSql = "Insert Into TsMatContainer ("
		strSql = strSql & "MakingPersonNo,"
		strSql = strSql & "MakingDate,"
		strSql = strSql & "ContainerTypeNo,"
		strSql = strSql & "MaterialNo,"
		strSql = strSql & "ConQty,"
		strSql = strSql & "ValidFlag,"
		strSql = strSql & "ConditionType"
		strSql = strSql & ") Values("
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSql = strSql & "'" & Format(dtMakingDate,"yyyy-MM-dd HH:mm:ss") & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
		strSql = strSql & G_objService.SB_FormatSQLNumber(cConQty) & ","
		strSql = strSql & G_objService.SB_FormatSQLNumber(lValidFlag) & ","
		strSql = strSql & G_objService.SB_FormatSQLNumber(lConditionType) & ""
		strSql = strSql & ")"

		Return strSql
	End Function

	''' <summary>
	''' Resets to a blank New record with ID -1. Unlike the other numbers, ValidFlag starts at 1,
	''' and MakingDate gets the fixed value below rather than the current time.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Delete and a failed LoadFromDB also call this, so both leave the object blank and ready
		' to insert.
		lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
		lMatContainerID = -1
		strMakingPersonNo = ""
		' The string is converted to a DateTime on assignment, so this default is midnight of that
		' day.
		dtMakingDate = "1900-01-01"
		strContainerTypeNo = ""
		strMaterialNo = ""
		cConQty = 0
		lValidFlag = 1
		lConditionType = 0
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
