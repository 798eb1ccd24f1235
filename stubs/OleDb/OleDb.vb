' Stand-in for System.Data.OleDb where there is no OLE DB provider (Mono off Windows): only the
' members that DbBase, DbConnection and Da_TB_LoginUser call. The SQL goes unchanged to Debian's
' Mono.Data.Sqlite, so the program's ZENVIDEX.mdb is then an SQLite file.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Enum OleDbType
        UnsignedTinyInt = 17
        WChar = 130
    End Enum

    ''' <summary>
    ''' Nothing in this stub raises it, so database errors come up as Mono.Data.Sqlite's own
    ''' exceptions and a Catch of OleDbException misses them, unlike the real provider.
    ''' </summary>
    Public Class OleDbException
        Inherits Exception
    End Class

    Public Class OleDbConnection
        Friend ReadOnly Inner As SqliteConnection

        ' Keeps the Data Source and drops the Provider, which SQLite does not know.
        Public Sub New(ByVal connectionString As String)
            Dim b As New Common.DbConnectionStringBuilder
            b.ConnectionString = connectionString
            Inner = New SqliteConnection("Data Source=" & CStr(b("Data Source")))
        End Sub

        Public ReadOnly Property State() As ConnectionState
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

    Public Class OleDbParameter
        Public ReadOnly OleDbType As OleDbType
        Public Property Value As Object

        ''' <summary>
        ''' Only the type is kept; name, size and sourceColumn are ignored, whereas the real class
        ''' stores them.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal dataType As OleDbType, ByVal size As Integer, ByVal sourceColumn As String)
            OleDbType = dataType
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType
        Public Property CommandText As String
        Public Property CommandTimeout As Integer
        Public ReadOnly Property Parameters As New List(Of OleDbParameter)

        ' OleDb binds ? by position; each value takes the type its OleDbType names.
        Private Function Build() As SqliteCommand
            Dim cmd As New SqliteCommand(CommandText, Connection.Inner)
            cmd.CommandTimeout = CommandTimeout
            For Each p As OleDbParameter In Parameters
                Dim v As Object = DBNull.Value
                If p.Value Is Nothing Then
                ElseIf p.OleDbType = OleDbType.UnsignedTinyInt Then
                    v = CByte(p.Value)
                Else
                    v = CStr(p.Value)
                End If
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Build().ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Build().ExecuteScalar()
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(Build().ExecuteReader(behavior))
        End Function
    End Class

    Public Class OleDbDataReader
        Friend ReadOnly Inner As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Inner = reader
        End Sub

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Function GetOrdinal(ByVal name As String) As Integer
            Return Inner.GetOrdinal(name)
        End Function

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return Inner.IsDBNull(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return CStr(Inner.GetValue(i))
        End Function

        Public Function GetByte(ByVal i As Integer) As Byte
            Return CByte(Inner.GetValue(i))
        End Function

        Public Sub Close()
            Inner.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand

        ''' <summary>
        ''' Unlike the real adapter, this neither opens a closed connection nor reuses an existing
        ''' "Table", so a second Fill into one DataSet throws.
        ''' </summary>
        Public Function Fill(ByVal ds As DataSet) As Integer
            Dim table As New DataTable("Table")
            table.Load(SelectCommand.ExecuteReader(CommandBehavior.Default).Inner)
            ds.Tables.Add(table)
            Return table.Rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
