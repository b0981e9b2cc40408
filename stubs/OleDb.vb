' Stand-in for System.Data.OleDb and the Jet engine, which Mono does not have: the classes and
' members that the program calls, under their own names, compiled into the program. They hand the
' program's Jet SQL on to SQLite through Mono.Data.Sqlite, on the file that the connection
' string's Data Source names.
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private connString As String = ""
        Private dataFile As String
        Friend Inner As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return connString
            End Get
            Set(ByVal value As String)
                ' Only Data Source is read here, and Provider and every other keyword are ignored.
                ' Each set replaces Inner with a new, closed SqliteConnection, even when the old
                ' one is open. OleDb rejects a string without a Provider and refuses any change
                ' while the connection is open.
                connString = value
                Dim source As Match = Regex.Match(value, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
                ' The program reads on one connection while it writes on another, as Jet allows;
                ' SQLite allows it in write-ahead-log mode.
                dataFile = FindFile(source.Groups(1).Value.Trim())
                Inner = New SqliteConnection("Data Source=" & dataFile & ";Journal Mode=Wal")
            End Set
        End Property

        ' Windows paths: backslashes, and any case of each folder's name.
        Private Shared Function FindFile(ByVal windowsPath As String) As String
            Dim parts() As String = windowsPath.Replace("\", "/").Split("/"c)
            Dim found As String = If(parts(0) = "", "/", parts(0))
            For n As Integer = 1 To parts.Length - 1
                If parts(n) = "" Then Continue For
                Dim candidate As String = Path.Combine(found, parts(n))
                If Not File.Exists(candidate) AndAlso Not Directory.Exists(candidate) AndAlso Directory.Exists(found) Then
                    For Each entry As String In Directory.GetFileSystemEntries(found)
                        If String.Equals(Path.GetFileName(entry), parts(n), StringComparison.OrdinalIgnoreCase) Then candidate = entry
                    Next
                End If
                found = candidate
            Next
            Return found
        End Function

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Inner.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            If Not File.Exists(dataFile) Then
                Throw New OleDbException("Could not find file '" & dataFile & "'.")
            End If
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        ''' <summary>
        ''' The transaction handed back is never attached to any command, as the DbTransaction
        ''' property below is never read by ToSqlite. OleDb instead throws when a command on a
        ''' connection with a pending transaction does not carry it.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

    Public Class OleDbException
        Inherits DbException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class OleDbParameter
        Public ParameterName As String
        Public Value As Object

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of OleDbParameter)

        Public Overloads Function Add(ByVal parameter As OleDbParameter) As OleDbParameter
            MyBase.Add(parameter)
            Return parameter
        End Function

        Public Overloads Function Add(ByVal name As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private myConnection As OleDbConnection
        Private myParameters As New OleDbParameterCollection
        Public Overrides Property CommandText As String = ""
        ''' <summary>
        ''' CommandTimeout and CommandType are stored, but ToSqlite passes neither on, so each
        ''' command runs as text with SQLite's defaults, whereas OleDb honours both.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            myConnection = connection
        End Sub

        Public Shadows Property Connection As OleDbConnection
            Get
                Return myConnection
            End Get
            Set(ByVal value As OleDbConnection)
                myConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return myConnection
            End Get
            Set(ByVal value As DbConnection)
                myConnection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return myParameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                ' Each read builds a fresh SqliteCommand and hands back its collection. Parameters
                ' added through the DbCommand view are therefore lost, and those in Parameters are
                ' not seen there, whereas OleDb returns the command's own collection.
                Return ToSqlite().Parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction

        ' Jet SQL to SQLite: "DELETE * FROM" loses its "*", and each "?" or "@name" outside quotes
        ' becomes the next positional parameter, as Jet binds them in order.
        Private Function ToSqlite() As SqliteCommand
            Dim sql As New StringBuilder
            Dim text As String = Regex.Replace(CommandText, "\bDELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            ' Numbered column names in an INSERT's column list are bracketed.
            text = Regex.Replace(text, "(\bINSERT\s+INTO\s+\S+\s*\()([^)]*)", Function(m) m.Groups(1).Value & Regex.Replace(m.Groups(2).Value, "\b(\d+)\b", "[$1]"), RegexOptions.IgnoreCase)
            Dim quote As Char = Nothing
            Dim count As Integer = 0
            Dim n As Integer = 0
            While n < text.Length
                Dim c As Char = text(n)
                If quote <> Nothing Then
                    If c = quote Then quote = Nothing
                    sql.Append(c)
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                    sql.Append(c)
                ElseIf c = "?"c OrElse (c = "@"c AndAlso n + 1 < text.Length AndAlso (Char.IsLetterOrDigit(text(n + 1)) OrElse text(n + 1) = "_"c)) Then
                    If c = "@"c Then
                        While n + 1 < text.Length AndAlso (Char.IsLetterOrDigit(text(n + 1)) OrElse text(n + 1) = "_"c)
                            n += 1
                        End While
                    End If
                    count += 1
                    sql.Append("@p" & count)
                Else
                    sql.Append(c)
                End If
                n += 1
            End While
            Dim cmd As New SqliteCommand(sql.ToString(), If(myConnection Is Nothing, Nothing, myConnection.Inner))
            For p As Integer = 1 To Math.Min(count, myParameters.Count)
                Dim value As Object = myParameters(p - 1).Value
                cmd.Parameters.AddWithValue("@p" & p, If(value Is Nothing, DBNull.Value, value))
            Next
            Return cmd
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ToSqlite().ExecuteReader())
        End Function

        Public Shadows Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(ToSqlite().ExecuteReader(behavior))
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return ToSqlite().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return ToSqlite().ExecuteScalar()
        End Function

        ''' <summary>
        ''' Cancel and Prepare do nothing here, whereas OleDb tries to cancel a running command and
        ''' prepares it on the provider.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        ''' <summary>
        ''' Gives a SqliteParameter, where OleDb gives an OleDbParameter.
        ''' </summary>
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqliteParameter
        End Function
    End Class

    Public Class OleDbDataReader
        Inherits DbDataReader

        Private Inner As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Inner = reader
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Inner.RecordsAffected
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return Inner.GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Inner.GetValue(Inner.GetOrdinal(name))
            End Get
        End Property

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return Inner.GetSchemaTable()
        End Function

        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return Inner.NextResult()
        End Function

        ''' <summary>
        ''' The typed getters here go through Convert, so text "5" gives 5 and a Long fits into
        ''' GetInt32. OleDb's getters throw InvalidCastException unless the column already holds
        ''' that type.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return Inner.GetEnumerator()
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return Inner.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return Inner.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return Inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return Inner.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return Inner.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return Inner.IsDBNull(ordinal)
        End Function
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(CType(Me, IDbDataAdapter).SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                CType(Me, IDbDataAdapter).SelectCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return CType(CType(Me, IDbDataAdapter).UpdateCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                CType(Me, IDbDataAdapter).UpdateCommand = value
            End Set
        End Property
    End Class

    Public Class OleDbCommandBuilder
        ''' <summary>
        ''' The connection argument is ignored and square brackets are always used, whereas OleDb
        ''' asks the connection's provider for its quote characters.
        ''' </summary>
        Public Function QuoteIdentifier(ByVal unquotedIdentifier As String, ByVal connection As OleDbConnection) As String
            Return "[" & unquotedIdentifier.Replace("]", "]]") & "]"
        End Function
    End Class

End Namespace
