'Stand-in for the Windows-only OLE DB provider (System.Data.OleDb): holds only the members that
'src/dCommon.vb calls, and hands each call on to PostgreSQL through Npgsql.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Friend Inner As New NpgsqlConnection

        'The OLE DB string that dCommon builds, read as a PostgreSQL login
        Public WriteOnly Property ConnectionString As String
            Set(ByVal value As String)
                Dim OleDbStr As New DbConnectionStringBuilder
                OleDbStr.ConnectionString = value
                Dim PgStr As New NpgsqlConnectionStringBuilder
                ' Only these four keywords are read, so a Provider keyword, which picks the
                ' provider in System.Data.OleDb, is ignored here, and every statement runs on
                ' PostgreSQL with its SQL dialect.
                PgStr.Host = OleDbStr("Data Source")
                PgStr.Database = OleDbStr("Initial Catalog")
                PgStr.Username = OleDbStr("User ID")
                PgStr.Password = OleDbStr("Password")
                Inner.ConnectionString = PgStr.ConnectionString
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private Inner As New NpgsqlCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        ''' <summary>
        ''' Unlike System.Data.OleDb, CommandText and Connection here, like ConnectionString above,
        ''' can only be set and not read back.
        ''' </summary>
        Public WriteOnly Property CommandText As String
            Set(ByVal value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public WriteOnly Property Connection As OleDbConnection
            Set(ByVal value As OleDbConnection)
                Inner.Connection = value.Inner
            End Set
        End Property

        Public WriteOnly Property CommandType As CommandType
            Set(ByVal value As CommandType)
                Inner.CommandType = value
            End Set
        End Property

        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Friend Inner As NpgsqlDataAdapter

        Public Sub New(ByVal SelectCommandText As String, ByVal Connection As OleDbConnection)
            Inner = New NpgsqlDataAdapter(SelectCommandText, Connection.Inner)
        End Sub

        Public Function Fill(ByVal dSet As DataSet) As Integer
            Return Inner.Fill(dSet)
        End Function

        Public Function Fill(ByVal dSet As DataSet, ByVal TableName As String) As Integer
            Return Inner.Fill(dSet, TableName)
        End Function

        Public Function Update(ByVal dTbl As DataTable) As Integer
            Return Inner.Update(dTbl)
        End Function

        Public Function Update(ByVal dSet As DataSet, ByVal TableName As String) As Integer
            Return Inner.Update(dSet, TableName)
        End Function
    End Class

    'Gives the adapter its insert, update and delete commands, made from its select
    Public Class OleDbCommandBuilder
        Private Inner As NpgsqlCommandBuilder

        Public Sub New(ByVal Adapter As OleDbDataAdapter)
            Inner = New NpgsqlCommandBuilder(Adapter.Inner)
        End Sub
    End Class

End Namespace
