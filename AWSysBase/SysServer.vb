''' <summary>
''' The database service of the business objects: one connection to the MariaDB server, the SQL
''' that the objects build run over it, and the conversions of column values that they use.
''' </summary>
Public Class SysServer
    Private m_objConnection As MySqlConnection

    ''' <summary>Connects to the database that strConnect names; False when it can't be reached.</summary>
    Public Function DB_Connect(ByVal strConnect As String) As Boolean
        If m_objConnection IsNot Nothing Then m_objConnection.Dispose()
        m_objConnection = New MySqlConnection(strConnect)
        Try
            m_objConnection.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public ReadOnly Property DB_IsConnect() As Boolean
        Get
            Return m_objConnection IsNot Nothing AndAlso m_objConnection.State = ConnectionState.Open
        End Get
    End Property

    ''' <summary>The rows of a query; a failing query raises its error to the caller.</summary>
    Public Function DB_ExecSelectSQL(ByVal strSQL As String, ByVal bShowErr As Boolean) As ADODB.Recordset
        Dim objTable As New DataTable
        Using objAdapter As New MySqlDataAdapter(strSQL, m_objConnection)
            objAdapter.Fill(objTable)
        End Using
        Return New ADODB.Recordset(objTable)
    End Function

    ''' <summary>Runs a statement; False when the database refuses it.</summary>
    Public Function DB_ExecUpdateSQL(ByVal strSQL As String, ByVal bShowErr As Boolean) As Boolean
        Try
            Using objCommand As New MySqlCommand(strSQL, m_objConnection)
                objCommand.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Runs an insert and returns the key that the database gave the new row, 0 when it fails.</summary>
    Public Function DB_GetInsertID(ByVal strSQL As String, ByVal bShowErr As Boolean) As Integer
        Try
            Using objCommand As New MySqlCommand(strSQL, m_objConnection)
                objCommand.ExecuteNonQuery()
                Return CInt(objCommand.LastInsertedId)
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>The text to put between single quotes in SQL, so that it is stored unchanged.</summary>
    Public Function SB_FormatSQLString(ByVal strValue As String) As String
        If strValue Is Nothing Then Return ""
        Return strValue.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>The text of a number in SQL, with a point and a plain minus sign whatever the culture.</summary>
    Public Function SB_FormatSQLNumber(ByVal vValue As Object) As String
        Return Convert.ToString(vValue, CultureInfo.InvariantCulture)
    End Function

    Public Function SB_MyTrim(ByVal vValue As Object) As String
        If vValue Is Nothing OrElse IsDBNull(vValue) Then Return ""
        Return Trim(CStr(vValue))
    End Function

    Public Function SB_MyVal(ByVal vValue As Object) As Decimal
        If vValue Is Nothing OrElse IsDBNull(vValue) Then Return 0
        Return CDec(vValue)
    End Function

    Public Function DB_MyDate(ByVal vValue As Object) As Date
        If vValue Is Nothing OrElse IsDBNull(vValue) Then Return #1/1/1900#
        Return CDate(vValue)
    End Function

    ''' <summary>The text stored for system parameter lParaNo, "" when there is none.</summary>
    Public Function LG_GetParaStr(ByVal lParaNo As Integer) As String
        Using objCommand As New MySqlCommand("Select ParaValue From SysPara Where ParaNo = @ParaNo", m_objConnection)
            objCommand.Parameters.AddWithValue("@ParaNo", lParaNo)
            Return SB_MyTrim(objCommand.ExecuteScalar())
        End Using
    End Function

    Public Function DB_GetSystemValue(ByVal lParaNo As Integer) As String
        Return LG_GetParaStr(lParaNo)
    End Function

    ''' <summary>For a maintenance type, iIndex 0 gives its table and 1 its key column.</summary>
    Public Function MT_GetMaintainFieldName(ByVal lType As SysConst.MaintainTypeConstants, ByVal iIndex As Integer) As String
        Select Case lType
            Case SysConst.MaintainTypeConstants.MT_TYPE_CARPARK
                Return {"MTPark", "ParkNo"}(iIndex)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The next number after the highest one in a key column, laid out like strFirst ("001",
    ''' "002", ...) behind strPrefix; strPrefix and strFirst when the column holds none.
    ''' </summary>
    Public Function SB_GetNextIndex(ByVal strTable As String, ByVal strField As String, ByVal strPrefix As String, ByVal strFirst As String) As String
        Dim lHighest As Long = 0
        Using objCommand As New MySqlCommand("Select " & strField & " From " & strTable, m_objConnection)
            Using objReader As MySqlDataReader = objCommand.ExecuteReader()
                While objReader.Read()
                    Dim strKey As String = SB_MyTrim(objReader.GetValue(0))
                    Dim strNumber As String = Mid(strKey, strPrefix.Length + 1)
                    If strKey.StartsWith(strPrefix) AndAlso strNumber <> "" AndAlso strNumber.All(AddressOf Char.IsDigit) Then
                        lHighest = Math.Max(lHighest, CLng(strNumber))
                    End If
                End While
            End Using
        End Using
        If lHighest = 0 Then Return strPrefix & strFirst
        Return strPrefix & Format(lHighest + 1, New String("0"c, strFirst.Length))
    End Function
End Class
