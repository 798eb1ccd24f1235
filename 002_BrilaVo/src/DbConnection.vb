Imports System.Data.OleDb

Public Class DbConnection
    ''' <summary>
    ''' Read once from settings when the type is first used. A connection already created keeps the
    ''' string it was built with.
    ''' </summary>
    Public Shared ConnString As String = My.Settings.Sql_Conn

    ''' <summary>
    ''' Gets the OleDb connection used by this instance.
    ''' </summary>
    Public ReadOnly Property ConnObj() As OleDbConnection
        Get
            ' See if the connection has already been initialized. If not, then create it.
            If _Connect Is Nothing Then
                _Connect = New OleDbConnection(ConnString)
            End If
            Return _Connect
        End Get
    End Property
    Private _Connect As OleDbConnection

    Private m_LastError As String

    Public Function Connect() As Boolean
        Try
            ' Opens only when not already open, so repeated calls do not reopen it.
            If ConnObj.State <> ConnectionState.Open Then
                ConnObj.Open()
            End If
            Return True
        Catch ex As Exception
            ' On failure this returns False and keeps the prefixed message for LastError.
            m_LastError = "数据库连接错误：" & ex.Message
            Return False
        End Try
    End Function

    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

End Class
