' Stand-in for System.Data.SqlServerCe (SQL Server CE), handing on to SQLite through Mono.Data.Sqlite,
' with only the members DBOper and SqlCeUtil use.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe
    ''' <summary>Every error from the engine reaches the caller as this exception.</summary>
    Public Class SqlCeException
        Inherits Exception

        Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class SqlCeEngine
        Private path As String

        Public Sub New(ByVal connectionString As String)
            path = SqlCeConnection.PathOf(connectionString)
        End Sub

        ''' <summary>Creates the empty database file. Like SQL Server CE, fails if the file exists.</summary>
        Public Sub CreateDatabase()
            If System.IO.File.Exists(path) Then
                Throw New SqlCeException("The database file already exists: " & path)
            End If
            ' A cached connection may still point at an earlier file of the same name.
            SqlCeConnection.DropShared(path)
            Try
                SqliteConnection.CreateFile(path)
            Catch ex As Exception
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A light wrapper: the process keeps ONE SQLite connection per database file, shared by every
    ''' wrapper and thread. Dispose marks the wrapper closed, and a command on a closed wrapper
    ''' fails, as on the device.
    ''' </summary>
    Public Class SqlCeConnection
        Implements IDisposable

        Private Shared ReadOnly sharedConns As New Dictionary(Of String, SqliteConnection)
        Private connState As ConnectionState = ConnectionState.Closed

        Public Property ConnectionString As String

        Public ReadOnly Property State() As ConnectionState
            Get
                Return connState
            End Get
        End Property

        ''' <summary>Opens the shared connection now, so a missing file fails here as on the device.</summary>
        Public Sub Open()
            Underlying()
            connState = ConnectionState.Open
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            connState = ConnectionState.Closed
        End Sub

        ''' <summary>As on the device, a command or reader cannot use a closed connection.</summary>
        Friend Sub CheckOpen()
            If connState <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is closed.")
        End Sub

        ''' <summary>
        ''' "Data Source = \My Documents\x.sdf" gives "/My Documents/x.sdf", the file Mono opens for
        ''' the device path under MONO_IOMAP=all.
        ''' </summary>
        Friend Shared Function PathOf(ByVal connectionString As String) As String
            Dim value As String = connectionString.Substring(connectionString.IndexOf("="c) + 1)
            Return value.Trim().Replace("\", "/")
        End Function

        ''' <summary>The shared SQLite connection for this wrapper's file, opened on first use.</summary>
        Friend Function Underlying() As SqliteConnection
            Dim path As String = PathOf(ConnectionString)
            SyncLock sharedConns
                Dim conn As SqliteConnection = Nothing
                If Not sharedConns.TryGetValue(path, conn) Then
                    conn = New SqliteConnection("Data Source=" & path & ";FailIfMissing=True")
                    Try
                        conn.Open()
                    Catch ex As Exception
                        Throw New SqlCeException(ex.Message, ex)
                    End Try
                    sharedConns(path) = conn
                End If
                Return conn
            End SyncLock
        End Function

        ''' <summary>Closes and forgets the shared connection for path, after any running command.</summary>
        Friend Shared Sub DropShared(ByVal path As String)
            SyncLock sharedConns
                Dim conn As SqliteConnection = Nothing
                If sharedConns.TryGetValue(path, conn) Then
                    SyncLock conn
                        conn.Close()
                    End SyncLock
                    sharedConns.Remove(path)
                End If
            End SyncLock
        End Sub
    End Class

    Public Class SqlCeParameter
        Public Value As Object

        ''' <summary>name and type are not kept: ? binds by position and SQLite types by value.</summary>
        Public Sub New(ByVal name As String, ByVal type As SqlDbType)
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Private items As New List(Of SqlCeParameter)

        Public Function Add(ByVal parameter As SqlCeParameter) As SqlCeParameter
            items.Add(parameter)
            Return parameter
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As SqlCeParameter
            Get
                Return items(index)
            End Get
        End Property

        Friend ReadOnly Property Count() As Integer
            Get
                Return items.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each execution takes the lock of the shared SQLite connection, so commands from different
    ''' threads run one at a time.
    ''' </summary>
    Public Class SqlCeCommand
        Implements IDisposable

        Private sql As String
        Public CommandType As CommandType = CommandType.Text
        Public Connection As SqlCeConnection
        Public ReadOnly Parameters As New SqlCeParameterCollection

        Public Sub New(ByVal sql As String)
            Me.sql = sql
        End Sub

        Public Sub New(ByVal sql As String, ByVal conn As SqlCeConnection)
            Me.sql = sql
            Connection = conn
        End Sub

        Public Sub Prepare()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim conn As SqliteConnection = SharedConnection()
            SyncLock conn
                Try
                    Using cmd As SqliteCommand = MakeCommand(conn)
                        Return cmd.ExecuteNonQuery()
                    End Using
                Catch ex As Exception
                    Throw New SqlCeException(ex.Message, ex)
                End Try
            End SyncLock
        End Function

        ''' <summary>Reads every row under the lock and returns a reader over those rows.</summary>
        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As SqlCeDataReader
            Dim rows As New List(Of Object())
            Dim conn As SqliteConnection = SharedConnection()
            SyncLock conn
                Try
                    Using cmd As SqliteCommand = MakeCommand(conn), reader As SqliteDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                If reader.IsDBNull(i) Then
                                    row(i) = DBNull.Value
                                ElseIf reader.GetFieldType(i) Is GetType(DateTime) Then
                                    ' Raw text: Mono.Data.Sqlite fails on dates not in ISO form.
                                    row(i) = reader.GetString(i)
                                Else
                                    row(i) = reader.GetValue(i)
                                End If
                            Next
                            rows.Add(row)
                        End While
                    End Using
                Catch ex As Exception
                    Throw New SqlCeException(ex.Message, ex)
                End Try
            End SyncLock
            Return New SqlCeDataReader(rows, Connection)
        End Function

        Private Function SharedConnection() As SqliteConnection
            If Connection Is Nothing Then Throw New InvalidOperationException("Connection is not set.")
            Connection.CheckOpen()
            Return Connection.Underlying()
        End Function

        Private Function MakeCommand(ByVal conn As SqliteConnection) As SqliteCommand
            Dim cmd As New SqliteCommand(ToSqlite(sql), conn)
            For i As Integer = 0 To Parameters.Count - 1
                ' Unnamed, so Mono.Data.Sqlite binds it to the i-th ? placeholder.
                Dim p As New SqliteParameter()
                p.Value = ToSqliteValue(Parameters(i).Value)
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Rewrites SQL Server CE table definitions: identity columns become SQLite autoincrement
        ''' keys, and nchar columns compare without trailing spaces, as padded nchar values do.
        ''' </summary>
        Private Shared Function ToSqlite(ByVal sql As String) As String
            If Not Regex.IsMatch(sql, "^\s*create\s+table\b", RegexOptions.IgnoreCase) Then Return sql
            sql = Regex.Replace(sql, "\bint\s+not\s+null\s+identity\s*\(\s*\d+\s*,\s*\d+\s*\)", _
                                "integer primary key autoincrement", RegexOptions.IgnoreCase)
            Return Regex.Replace(sql, "\bnchar\s*\(\s*\d+\s*\)", "$0 collate rtrim", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>Dates are stored as text in the form SqlCeUtil.getSqlTimeString writes.</summary>
        Private Shared Function ToSqliteValue(ByVal value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is Char Then Return value.ToString()
            If TypeOf value Is DateTime Then
                Return CType(value, DateTime).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            End If
            Return value
        End Function
    End Class

    ''' <summary>
    ''' A reader over rows already read into memory. Like a reader on the device, it cannot read on
    ''' once its connection is closed.
    ''' </summary>
    Public Class SqlCeDataReader
        Implements IDisposable

        Private rows As List(Of Object())
        Private index As Integer = -1
        Private conn As SqlCeConnection

        Friend Sub New(ByVal rows As List(Of Object()), ByVal conn As SqlCeConnection)
            Me.rows = rows
            Me.conn = conn
        End Sub

        Public Function Read() As Boolean
            conn.CheckOpen()
            index += 1
            Return index < rows.Count
        End Function

        Private Function Value(ByVal i As Integer) As Object
            Return rows(index)(i)
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return Convert.ToInt32(Value(i))
        End Function

        Public Function GetInt16(ByVal i As Integer) As Short
            Return Convert.ToInt16(Value(i))
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return Convert.ToString(Value(i))
        End Function

        Public Function GetChar(ByVal i As Integer) As Char
            Return GetString(i)(0)
        End Function

        ''' <summary>
        ''' Text in the getSqlTimeString form (fractions allowed) parses invariantly; any other text,
        ''' such as a date inlined with the culture's default format, parses in the current culture.
        ''' </summary>
        Public Function GetDateTime(ByVal i As Integer) As DateTime
            Dim text As String = GetString(i)
            Dim result As DateTime
            If DateTime.TryParseExact(text, "yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture, _
                                      DateTimeStyles.None, result) Then
                Return result
            End If
            Return DateTime.Parse(text, CultureInfo.CurrentCulture)
        End Function

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return Value(i) Is Nothing OrElse TypeOf Value(i) Is DBNull
        End Function

        Public Sub Close()
            index = rows.Count
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
