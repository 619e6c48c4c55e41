' Stand-in for ADO's COM library (ADODB), which does not exist without COM. It holds only the
' members the page calls, and runs the given SQL for real through System.Data.Odbc. Visual
' Basic's CreateObject("ADODB.Connection") finds Connection here by its full name.
Namespace ADODB
    Public Class Connection
        Private conn As OdbcConnection

        ''' <summary>Opens an ODBC connection string; a user and password are added as UID and PWD.</summary>
        Public Sub Open(ByVal connectionString As String, Optional ByVal userId As String = "", Optional ByVal password As String = "")
            Dim builder As New OdbcConnectionStringBuilder(connectionString)
            If userId <> "" Then builder("UID") = userId
            If password <> "" Then builder("PWD") = password
            conn = New OdbcConnection(builder.ConnectionString)
            conn.Open()
        End Sub

        ''' <summary>Runs the SQL and returns its rows, positioned on the first.</summary>
        Public Function Execute(ByVal commandText As String) As Recordset
            Dim table As New DataTable()
            Using adapter As New OdbcDataAdapter(commandText, conn)
                adapter.Fill(table)
            End Using
            Return New Recordset(table)
        End Function

        Public Sub Close()
            conn.Close()
        End Sub
    End Class

    Public Class Recordset
        Private ReadOnly table As DataTable
        Private position As Integer

        Friend Sub New(ByVal table As DataTable)
            Me.table = table
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= table.Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            position += 1
        End Sub

        ''' <summary>The current row's column, by name or by ordinal.</summary>
        Public ReadOnly Property Fields(ByVal index As Object) As Field
            Get
                If TypeOf index Is String Then Return New Field(table.Rows(position)(CStr(index)))
                Return New Field(table.Rows(position)(CInt(index)))
            End Get
        End Property
    End Class

    Public Class Field
        ''' <summary>The column's value, DBNull for SQL NULL.</summary>
        Public ReadOnly Value As Object

        Friend Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class
End Namespace
