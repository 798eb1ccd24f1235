' Data access over one OleDb connection. DbBase opens the connection through DbConnection, builds
' a command with a 5-second timeout and optional parameters, runs it, and closes the connection
' again, recording caught error text in StrError. entity_TB_LoginUser holds one TB_LoginUser row,
' and Da_TB_LoginUser maps it to positional ? parameters for delete, default-flag update, full
' update, insert and a full listing. StrError is cleared each time a command is built, so it
' reflects only the latest call. A reader from CreateOleDbDataReader keeps the connection open
' until the caller closes it.
Imports System.Data.OleDb
Public Class DbBase
    ''' <summary>
    ''' Each DbBase owns one DbConnection object, which every command on this instance reopens and
    ''' then closes.
    ''' </summary>
    Private Conn As New DbConnection
    Private _StrError As String
    Public ReadOnly Property StrError() As String
        Get
            Return Me._StrError
        End Get
    End Property

    Public Function ExecuteNonQuery(ByVal OleDbCommandText As String, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Integer
        Return ExecuteNonQuery(OleDbCommandText, Nothing, OleDbCommandType)
    End Function

    ''' <summary>
    ''' Returns the affected row count. If the connection cannot open, it returns 0 with StrError
    ''' set. If execution throws, StrError gets the error and the function ends without a Return,
    ''' which also gives 0. Callers must check StrError to tell a failure from zero rows; the
    ''' connection is closed in every case.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal OleDbCommandText As String, _
            ByVal OleDbParameters As ArrayList, _
            Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Integer
        Dim objCommand As OleDbCommand = CreateSqlComm(OleDbCommandText, OleDbParameters, OleDbCommandType)
        If objCommand Is Nothing Then Return 0
        Try
            Return objCommand.ExecuteNonQuery
        Catch ex As Exception
            ' Message and stack trace sit on separate lines, so StrError is non-empty after any
            ' caught failure; ExecuteBool relies on this.
            Me._StrError = ex.Message() & vbCrLf & ex.StackTrace()
        Finally
            Me.Conn.ConnObj.Close()
        End Try
    End Function

    Public Function ExecuteBool(ByVal OleDbCommandText As String, ByVal OleDbParameters As ArrayList, _
        Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Boolean
        ' Success means no error, not that a row changed: an UPDATE matching no row gives 0 >= 0
        ' with an empty StrError, so True. The left side runs first, so StrError is read after
        ' this call has set or cleared it.
        Return Me.ExecuteNonQuery(OleDbCommandText, OleDbParameters, OleDbCommandType) >= 0 And Len(Me.StrError) = 0
    End Function

    Public Function ExecuteBool(ByVal OleDbCommandText As String, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Boolean
        Return Me.ExecuteNonQuery(OleDbCommandText, Nothing, OleDbCommandType) >= 0 And Len(Me.StrError) = 0
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the connection fails or execution
    ''' throws; only StrError tells those cases apart from a query that returns no value.
    ''' </summary>
    Public Function ExecuteScalar(ByVal OleDbCommandText As String, _
        ByVal OleDbParameters As ArrayList, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Object
        Dim objRetVal As Object = Nothing
        Dim objCommand As OleDbCommand = CreateSqlComm(OleDbCommandText, OleDbParameters, OleDbCommandType)
        If objCommand Is Nothing Then Return Nothing
        Try
            objRetVal = objCommand.ExecuteScalar()
        Catch ex As Exception
            Me._StrError = ex.Message() & vbCrLf & ex.StackTrace()
        Finally
            Me.Conn.ConnObj.Close()
        End Try

        Return objRetVal
    End Function

    Public Function ExecuteScalar(ByVal OleDbCommandText As String, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As Object
        Return ExecuteScalar(OleDbCommandText, Nothing, OleDbCommandType)
    End Function
    ''' <summary>
    ''' Returns Nothing only when the connection cannot open. A failing query still returns the
    ''' unfilled DataSet, with the error in StrError and on the console. Only OleDbException is
    ''' caught; other exceptions reach the caller after the connection is closed and the adapter
    ''' disposed.
    ''' </summary>
    Public Function LoadDataSet( _
    ByVal OleDbCommandText As String, _
        ByVal OleDbParameters As ArrayList, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As DataSet
        Dim da As New OleDbDataAdapter
        Dim dst As New DataSet
        da.SelectCommand = CreateSqlComm(OleDbCommandText, OleDbParameters, OleDbCommandType)
        If da.SelectCommand Is Nothing Then Return Nothing
        Try
            da.Fill(dst)
        Catch ex As Data.OleDb.OleDbException
            Me._StrError = ex.Message() & vbCrLf & ex.StackTrace()
            Console.WriteLine(Me._StrError)
        Finally
            Me.Conn.ConnObj.Close()
            da.Dispose()
        End Try
        Return dst
    End Function

    Public Function LoadDataSet( _
    ByVal OleDbCommandText As String, _
    Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As DataSet
        Return LoadDataSet(OleDbCommandText, Nothing, OleDbCommandType)
    End Function

    ''' <summary>
    ''' Clears StrError, opens the connection unless it is already open, and returns a command bound
    ''' to it. If opening fails, it returns Nothing with DbConnection's message in StrError, and
    ''' every caller here checks for that before running.
    ''' </summary>
    Public Function CreateSqlComm(ByVal OleDbCommandText As String, ByVal OleDbParameters As ArrayList, _
        Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As OleDbCommand
        Dim Command As New OleDbCommand
        Me._StrError = Nothing
        If Not Conn.Connect() Then Me._StrError = Conn.LastError : Return Nothing
        With Command
            .Connection = Conn.ConnObj
            .CommandType = OleDbCommandType
            .CommandText = OleDbCommandText
            ' The provider waits at most 5 seconds for a command before ending it with an error.
            .CommandTimeout = 5
        End With

        AddParameters(Command, OleDbParameters)
        Return Command
    End Function

    Public Function CreateSqlComm(ByVal OleDbCommandText As String, _
        Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As OleDbCommand
        Return CreateSqlComm(OleDbCommandText, Nothing, OleDbCommandType)
    End Function

    ''' <summary>
    ''' The command has empty text, so CommandText must be set before it runs.
    ''' </summary>
    Public Function CreateSqlComm() As Object
        Return CreateSqlComm("", Nothing, CommandType.Text)
    End Function

    ''' <summary>
    ''' Parameters are added in list order, which matters because OleDb binds ? placeholders by
    ''' position, not by name. For Each casts each item to OleDbParameter.
    ''' </summary>
    Public Sub AddParameters(ByVal SqlComm As OleDbCommand, ByVal OleDbParameters As ArrayList)
        Dim cparas As OleDbParameter
        If OleDbParameters IsNot Nothing AndAlso OleDbParameters.Count > 0 Then
            For Each cparas In OleDbParameters
                SqlComm.Parameters.Add(cparas)
            Next
        End If
    End Sub

    ''' <summary>
    ''' With CloseConnection, closing the returned reader closes the connection as well, so the
    ''' caller must close the reader. On failure the connection is closed here and Nothing is
    ''' returned.
    ''' </summary>
    Public Function CreateOleDbDataReader(ByVal OleDbCommandText As String, ByVal OleDbParameters As ArrayList, _
        Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As OleDbDataReader
        Dim objCommand As OleDbCommand = CreateSqlComm(OleDbCommandText, OleDbParameters, OleDbCommandType)
        If objCommand Is Nothing Then Return Nothing
        Try
            Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            Me._StrError = ex.Message() & vbCrLf & ex.StackTrace()
            Me.Conn.ConnObj.Close()
            Return Nothing
        End Try
    End Function

    Public Function CreateOleDbDataReader(ByVal OleDbCommandText As String, _
       Optional ByVal OleDbCommandType As CommandType = CommandType.Text) As OleDbDataReader
        Return CreateOleDbDataReader(OleDbCommandText, Nothing, OleDbCommandType)
    End Function

End Class


''' <summary>
''' Plain row holder. GetList turns NULL text columns into empty strings and a NULL Default into 0,
''' so a listed entity never holds Nothing in those fields. CheckLogin has no column and
''' Da_TB_LoginUser never reads or writes it.
''' </summary>
Public Class entity_TB_LoginUser
    ''' <summary>
    ''' Da_TB_LoginUser builds each column's parameter with these types and lengths.
    ''' </summary>
    Public Const COL_TYPE_ABCDEF As OleDbType = OleDbType.WChar
    Public Const COL_LEN_ABCDEF As Integer = 255
    ''' <summary>
    ''' Default is a single unsigned byte, which matches the Byte property and GetByte in GetList.
    ''' </summary>
    Public Const COL_TYPE_DEFAULT As OleDbType = OleDbType.UnsignedTinyInt
    Public Const COL_LEN_DEFAULT As Integer = 4
    Public Const COL_TYPE_PASS As OleDbType = OleDbType.WChar
    Public Const COL_LEN_PASS As Integer = 50
    Public Const COL_TYPE_QWERTOP As OleDbType = OleDbType.WChar
    Public Const COL_LEN_QWERTOP As Integer = 10
    Public Const COL_TYPE_USERID As OleDbType = OleDbType.WChar
    Public Const COL_LEN_USERID As Integer = 10
    Public Const COL_TYPE_USERNAME As OleDbType = OleDbType.WChar
    Public Const COL_LEN_USERNAME As Integer = 50
    Private _ABCDEF As String
    Private _Default As Byte
    Private _Pass As String
    Private _QWERTOP As String
    Private _Userid As String
    Private _UserName As String
    Public Property ABCDEF() As String
        Get
            Return Me._ABCDEF
        End Get
        Set(ByVal value As String)
            Me._ABCDEF = value
        End Set
    End Property

    Public Property [Default]() As Byte
        Get
            Return Me._Default
        End Get
        Set(ByVal value As Byte)
            Me._Default = value
        End Set
    End Property

    Public Property Pass() As String
        Get
            Return Me._Pass
        End Get
        Set(ByVal value As String)
            Me._Pass = value
        End Set
    End Property

    Public Property QWERTOP() As String
        Get
            Return Me._QWERTOP
        End Get
        Set(ByVal value As String)
            Me._QWERTOP = value
        End Set
    End Property

    Public Property Userid() As String
        Get
            Return Me._Userid
        End Get
        Set(ByVal value As String)
            Me._Userid = value
        End Set
    End Property

    Public Property [UserName]() As String
        Get
            Return Me._UserName
        End Get
        Set(ByVal value As String)
            Me._UserName = value
        End Set
    End Property
    Public Property CheckLogin() As Boolean
        Get
            Return Me._CheckLogin
        End Get
        Set(ByVal value As Boolean)
            Me._CheckLogin = value
        End Set
    End Property

    Private _CheckLogin As Boolean
End Class

''' <summary>
''' Rows are found by UserName, and values go through ? placeholders, so parameters must be added in
''' the order their placeholders appear; the @ names play no part in binding.
''' </summary>
Public Class Da_TB_LoginUser : Inherits DbBase
    Public Function Del(ByVal entity As entity_TB_LoginUser) As Boolean

        ' Deletes every row with a matching UserName. The result is True even when no row matched,
        ' because ExecuteBool checks only for errors.
        Dim SQL As String = "Delete From TB_LoginUser Where [UserName] =?"
        Dim paras As New ArrayList
        Dim Para As OleDbParameter

        Para = New OleDbParameter("@UserName", entity_TB_LoginUser.COL_TYPE_USERNAME, entity_TB_LoginUser.COL_LEN_USERNAME, "@UserName")
        Para.Value = entity.UserName
        paras.Add(Para)


        Return ExecuteBool(SQL, paras)
    End Function

    ''' <summary>
    ''' Two steps: Default is first set to False on every row, then the entity's value is written to
    ''' the rows with its UserName, so only those rows can keep a nonzero Default. The first
    ''' statement's result is not checked; the return value comes from the second.
    ''' </summary>
    Public Function SetDef(ByVal entity As entity_TB_LoginUser) As Boolean
        Dim SQL As String = "UPDATE TB_LoginUser SET [Default] = ?  "
        Dim paras As New ArrayList
        Dim Para As OleDbParameter
        Para = New OleDbParameter("@Default", entity_TB_LoginUser.COL_TYPE_DEFAULT, entity_TB_LoginUser.COL_LEN_DEFAULT, "@Default")
        Para.Value = False
        paras.Add(Para)
        ExecuteBool(SQL, paras)
        ' Emptying the list makes the second statement's parameters start at the first position.
        paras.Clear()


        SQL = "UPDATE TB_LoginUser SET [Default] = ?  Where [UserName] = ?"
        ' A new parameter object is needed because the first one already belongs to the earlier
        ' command's collection, and OleDb does not let one parameter belong to two.
        Para = New OleDbParameter("@Default", entity_TB_LoginUser.COL_TYPE_DEFAULT, entity_TB_LoginUser.COL_LEN_DEFAULT, "@Default")
        Para.Value = entity.Default
        paras.Add(Para)

        Para = New OleDbParameter("@UserName", entity_TB_LoginUser.COL_TYPE_USERNAME, entity_TB_LoginUser.COL_LEN_USERNAME, "@UserName")
        Para.Value = entity.UserName
        paras.Add(Para)

        Return ExecuteBool(SQL, paras)
    End Function

    ''' <summary>
    ''' Updates every column except UserName, which picks the row. It returns the affected count,
    ''' not a Boolean: 0 both when no row matched and on failure, so StrError must be checked.
    ''' </summary>
    Public Function Update(ByVal entity As entity_TB_LoginUser) As Integer
        Dim SQL As String = "UPDATE TB_LoginUser SET ABCDEF = ? ,[Default] = ? ,Pass = ? ,QWERTOP = ? ,Userid = ?  Where [UserName] = ?"
        Dim paras As New ArrayList
        Dim Para As OleDbParameter
        Para = New OleDbParameter("@ABCDEF", entity_TB_LoginUser.COL_TYPE_ABCDEF, entity_TB_LoginUser.COL_LEN_ABCDEF, "@ABCDEF")
        Para.Value = entity.ABCDEF
        paras.Add(Para)

        Para = New OleDbParameter("@Default", entity_TB_LoginUser.COL_TYPE_DEFAULT, entity_TB_LoginUser.COL_LEN_DEFAULT, "@Default")
        Para.Value = entity.Default
        paras.Add(Para)

        Para = New OleDbParameter("@Pass", entity_TB_LoginUser.COL_TYPE_PASS, entity_TB_LoginUser.COL_LEN_PASS, "@Pass")
        Para.Value = entity.Pass
        paras.Add(Para)

        Para = New OleDbParameter("@QWERTOP", entity_TB_LoginUser.COL_TYPE_QWERTOP, entity_TB_LoginUser.COL_LEN_QWERTOP, "@QWERTOP")
        Para.Value = entity.QWERTOP
        paras.Add(Para)

        Para = New OleDbParameter("@Userid", entity_TB_LoginUser.COL_TYPE_USERID, entity_TB_LoginUser.COL_LEN_USERID, "@Userid")
        Para.Value = entity.Userid
        paras.Add(Para)

        ' UserName comes last because its ? is the last placeholder, in the Where clause.
        Para = New OleDbParameter("@UserName", entity_TB_LoginUser.COL_TYPE_USERNAME, entity_TB_LoginUser.COL_LEN_USERNAME, "@UserName")
        Para.Value = entity.UserName
        paras.Add(Para)

        Return ExecuteNonQuery(SQL, paras)
    End Function

    Public Function addNew(ByVal entity As entity_TB_LoginUser) As Boolean
        ' The placeholders follow the column list, and the parameters below follow the same order.
        Dim SQL As String = "INSERT INTO TB_LoginUser ( ABCDEF ,[Default] ,Pass ,QWERTOP ,Userid ,[UserName] ) VALUES (? ,? ,? ,? ,? ,? )"
        Dim paras As New ArrayList
        Dim Para As OleDbParameter
        Para = New OleDbParameter("@ABCDEF", entity_TB_LoginUser.COL_TYPE_ABCDEF, entity_TB_LoginUser.COL_LEN_ABCDEF, "@ABCDEF")
        Para.Value = entity.ABCDEF
        paras.Add(Para)

        Para = New OleDbParameter("@Default", entity_TB_LoginUser.COL_TYPE_DEFAULT, entity_TB_LoginUser.COL_LEN_DEFAULT, "@Default")
        Para.Value = entity.Default
        paras.Add(Para)

        Para = New OleDbParameter("@Pass", entity_TB_LoginUser.COL_TYPE_PASS, entity_TB_LoginUser.COL_LEN_PASS, "@Pass")
        Para.Value = entity.Pass
        paras.Add(Para)

        Para = New OleDbParameter("@QWERTOP", entity_TB_LoginUser.COL_TYPE_QWERTOP, entity_TB_LoginUser.COL_LEN_QWERTOP, "@QWERTOP")
        Para.Value = entity.QWERTOP
        paras.Add(Para)

        Para = New OleDbParameter("@Userid", entity_TB_LoginUser.COL_TYPE_USERID, entity_TB_LoginUser.COL_LEN_USERID, "@Userid")
        Para.Value = entity.Userid
        paras.Add(Para)

        Para = New OleDbParameter("@UserName", entity_TB_LoginUser.COL_TYPE_USERNAME, entity_TB_LoginUser.COL_LEN_USERNAME, "@UserName")
        Para.Value = entity.UserName
        paras.Add(Para)

        Return ExecuteBool(SQL, paras)
    End Function

    ''' <summary>
    ''' Returns one entity per row, or an empty list when the table has no rows.
    ''' </summary>
    Public Function GetList() As ArrayList
        Dim SQL As String = "Select ABCDEF,[Default],Pass,QWERTOP,Userid,[UserName] FROM TB_LoginUser"
        Dim dr As OleDbDataReader = CreateOleDbDataReader(SQL)
        ' Nothing when the query fails, with the message in StrError.
        If dr Is Nothing Then Return Nothing
        Dim arr As New ArrayList
        ' cols(5) gives indices 0 to 5, one per selected column. Ordinals are looked up once, on
        ' the first row, and reused for every later row.
        Dim cols(5) As Integer
        Dim hasCols As Boolean = False
        Do While dr.Read
            If Not hasCols Then
                cols(0) = dr.GetOrdinal("ABCDEF")
                cols(1) = dr.GetOrdinal("Default")
                cols(2) = dr.GetOrdinal("Pass")
                cols(3) = dr.GetOrdinal("QWERTOP")
                cols(4) = dr.GetOrdinal("Userid")
                cols(5) = dr.GetOrdinal("UserName")
                hasCols = True
            End If
            Dim entity As New entity_TB_LoginUser
            If dr.IsDBNull(cols(0)) Then
                entity.ABCDEF = ""
            Else
                entity.ABCDEF = dr.GetString(cols(0))
            End If

            If dr.IsDBNull(cols(1)) Then
                entity.Default = 0
            Else
                ' GetByte does no conversion, so the provider must report this column as a byte
                ' type or the read fails.
                entity.Default = dr.GetByte(cols(1))
            End If

            If dr.IsDBNull(cols(2)) Then
                entity.Pass = ""
            Else
                entity.Pass = dr.GetString(cols(2))
            End If

            If dr.IsDBNull(cols(3)) Then
                entity.QWERTOP = ""
            Else
                entity.QWERTOP = dr.GetString(cols(3))
            End If

            If dr.IsDBNull(cols(4)) Then
                entity.Userid = ""
            Else
                entity.Userid = dr.GetString(cols(4))
            End If

            If dr.IsDBNull(cols(5)) Then
                entity.UserName = ""
            Else
                entity.UserName = dr.GetString(cols(5))
            End If
            arr.Add(entity)
        Loop

        ' Because the reader was opened with CloseConnection, closing it also closes the
        ' connection.
        dr.Close()
        Return arr

    End Function

End Class
