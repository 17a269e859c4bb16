''' <summary>
''' The test database, named by the connection string in AWTRUCK_DB (by default the server that
''' db/server.sh starts). The database tests share one connected SysServer and run one at a time.
''' </summary>
Public Class DatabaseFixture
    Public ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("AWTRUCK_DB"),
        "Server=127.0.0.1;Port=3307;Database=awtruck;User ID=awtruck;Password=awtruck")
    Public ReadOnly Service As New SysServer

    Public Sub New()
        Assert.True(Service.DB_Connect(ConnectionString), "no database at " & ConnectionString)
    End Sub

    ''' <summary>Runs a statement of a test's own, with its values as the parameters @p0, @p1, ...</summary>
    Public Sub Execute(strSQL As String, ParamArray vValues() As Object)
        Using objConnection As New MySqlConnector.MySqlConnection(ConnectionString)
            objConnection.Open()
            Using objCommand As New MySqlConnector.MySqlCommand(strSQL, objConnection)
                For i = 0 To vValues.Length - 1
                    objCommand.Parameters.AddWithValue("@p" & i, vValues(i))
                Next
                objCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class

<CollectionDefinition("Database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of DatabaseFixture)
End Class

''' <summary>The whole job of a business object: insert, load, update, copy and delete one row.</summary>
Public Module RoundTrip
    ''' <summary>The column properties of a business object, all but its key.</summary>
    Private Function Columns(objRow As Object, strKey As String) As IEnumerable(Of PropertyInfo)
        Return objRow.GetType().GetProperties().Where(
            Function(p) p.Name <> "ObjStatus" AndAlso p.Name <> "ErrorMessage" AndAlso p.Name <> strKey)
    End Function

    ''' <summary>Gives every column but the key its own value made from nSeed; texts hold ' and \.</summary>
    Public Sub Fill(objRow As Object, strKey As String, nSeed As Integer)
        Dim nColumn As Integer = 0
        For Each objColumn In Columns(objRow, strKey)
            nColumn += 1
            Dim vValue As Object = nSeed * 100 + nColumn + 0.25D
            If objColumn.PropertyType Is GetType(String) Then vValue = $"{objColumn.Name} 'O\{nSeed}"
            If objColumn.PropertyType Is GetType(Date) Then vValue = New Date(2021, 3, 5, 14, 7, 9).AddDays(nColumn).AddHours(nSeed)
            objColumn.SetValue(objRow, Convert.ChangeType(vValue, objColumn.PropertyType))
        Next
    End Sub

    Public Sub AssertSameColumns(objExpected As Object, objActual As Object, strKey As String)
        For Each objColumn In Columns(objExpected, strKey)
            Assert.Equal((objColumn.Name, objColumn.GetValue(objExpected)), (objColumn.Name, objColumn.GetValue(objActual)))
        Next
    End Sub

    Private Function Connected(objService As SysServer, objLike As Object) As Object
        Dim objRow As Object = Activator.CreateInstance(objLike.GetType())
        Assert.True(objRow.SetService(objService))
        Return objRow
    End Function

    ''' <summary>
    ''' Runs the job on objNew, a new object of a class whose key property strKey the database
    ''' assigns, or, where vNewKey is given, a text key that the caller chooses.
    ''' </summary>
    Public Function Run(objService As SysServer, objNew As Object, strKey As String, Optional vNewKey As Object = Nothing) As Object
        Dim keyOf = Function(objRow As Object) CallByName(objRow, strKey, CallType.Get)
        Assert.True(objNew.SetService(objService))
        If vNewKey IsNot Nothing Then CallByName(objNew, strKey, CallType.Let, vNewKey)
        Fill(objNew, strKey, 1)
        Assert.True(objNew.SaveToDB(), objNew.ErrorMessage)
        Dim vKey As Object = keyOf(objNew)
        If vNewKey Is Nothing Then Assert.True(vKey > 0)

        Dim objLoaded As Object = Connected(objService, objNew)
        Assert.True(objLoaded.LoadFromDB(vKey), objLoaded.ErrorMessage)
        Assert.Equal(vKey, keyOf(objLoaded))
        AssertSameColumns(objNew, objLoaded, strKey)

        ' The update and the copies run under a culture that writes a decimal comma and a minus
        ' sign of its own, with negative numbers.
        Dim objCulture As CultureInfo = CultureInfo.CurrentCulture
        CultureInfo.CurrentCulture = CultureInfo.GetCultureInfo("fi-FI")
        Fill(objLoaded, strKey, -2)
        Assert.True(objLoaded.SaveToDB(), objLoaded.ErrorMessage)
        Dim objUpdated As Object = Connected(objService, objNew)
        Assert.True(objUpdated.LoadFromDB(vKey), objUpdated.ErrorMessage)
        AssertSameColumns(objLoaded, objUpdated, strKey)

        Dim objCopy As Object = Connected(objService, objNew)
        Assert.True(objCopy.CopyFromDB(vKey), objCopy.ErrorMessage)
        If vNewKey IsNot Nothing Then CallByName(objCopy, strKey, CallType.Let, vNewKey & "C")
        Assert.True(objCopy.SaveToDB(), objCopy.ErrorMessage)
        Dim vCopyKey As Object = keyOf(objCopy)
        Assert.NotEqual(vKey, vCopyKey)
        Dim objCopied As Object = Connected(objService, objNew)
        Assert.True(objCopied.LoadFromDB(vCopyKey), objCopied.ErrorMessage)
        AssertSameColumns(objLoaded, objCopied, strKey)

        ' A copy of the row that an object holds unchanged inserts a new row too. Until then it
        ' holds no key, so Delete without one leaves the source row; MTPark and MTSite keep the
        ' source number for the caller to change.
        Assert.True(objUpdated.CopyFromDB(), objUpdated.ErrorMessage)
        If Not (TypeOf objNew Is MTPark OrElse TypeOf objNew Is MTSite) Then Assert.False(objUpdated.Delete())
        If vNewKey IsNot Nothing Then CallByName(objUpdated, strKey, CallType.Let, vNewKey & "D")
        Assert.True(objUpdated.SaveToDB(), objUpdated.ErrorMessage)
        Assert.DoesNotContain(keyOf(objUpdated), {vKey, vCopyKey})

        Assert.True(objCopied.Delete(vKey), objCopied.ErrorMessage)
        Assert.False(Connected(objService, objNew).LoadFromDB(vKey))
        CultureInfo.CurrentCulture = objCulture
        Return vCopyKey
    End Function
End Module
