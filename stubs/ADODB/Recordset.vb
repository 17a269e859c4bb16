' Stand-in for ADO's Recordset, a Windows COM library that can't be had here. It holds the rows
' that AWSysBase.SysServer read into a System.Data.DataTable and gives the business objects the
' members they call: EOF and Fields(name).Value of the current (first) row, and Close.

''' <summary>The rows of one query; the current row is the first, and EOF is True when there is none.</summary>
Public Class Recordset
    Private m_objTable As DataTable

    Public Sub New(ByVal objTable As DataTable)
        m_objTable = objTable
    End Sub

    Public ReadOnly Property EOF() As Boolean
        Get
            Return m_objTable.Rows.Count = 0
        End Get
    End Property

    Public ReadOnly Property Fields(ByVal strName As String) As Field
        Get
            Return New Field(m_objTable.Rows(0)(strName))
        End Get
    End Property

    ''' <summary>Releases the rows; like ADO's, a closed recordset can't be read or closed again.</summary>
    Public Sub Close()
        m_objTable.Dispose()
        m_objTable = Nothing
    End Sub
End Class

''' <summary>One column of the current row; Value is DBNull.Value for a Null.</summary>
Public Class Field
    Public ReadOnly Property Value() As Object

    Public Sub New(ByVal vValue As Object)
        Value = vValue
    End Sub
End Class
