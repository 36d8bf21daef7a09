' Stand-in for the Jet 4.0 OLE DB provider (System.Data.OleDb), which Mono does not implement.
' Only the members AccessDBClass calls; the work is handed on to SQLite (Mono.Data.Sqlite).
' Compiled into the project that uses it, so its Friend types are what that project binds to.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Enum OleDbType
        VarChar
        [Integer]
        Binary
        [Boolean]
    End Enum

    Friend Class OleDbException
        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' "Provider=...;Data Source=file": the file must exist; Windows separators are mapped.
    ''' </summary>
    Friend Class OleDbConnection
        Implements IDisposable
        Public ConnectionString As String = ""
        Friend Engine As SqliteConnection

        Public ReadOnly Property State() As ConnectionState
            Get
                If Engine Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property

        Public Sub Open()
            If Engine IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim file As String = ""
            ' Only the Data Source key is read and any Provider key is ignored in this stub, while
            ' the real OleDbConnection refuses a connection string that names no Provider.
            For Each part As String In ConnectionString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim.ToLower = "data source" Then file = kv(1).Trim
            Next
            file = file.Replace("\"c, Path.DirectorySeparatorChar)
            If file = "" OrElse Not IO.File.Exists(file) Then
                Throw New OleDbException("Could not find file '" & file & "'.")
            End If
            Dim conn As New SqliteConnection("Data Source=" & file & ";Version=3")
            Try
                conn.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message)
            End Try
            Engine = conn
        End Sub

        Public Sub Close()
            If Engine IsNot Nothing Then Engine.Dispose()
            Engine = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Friend Class OleDbParameter
        Public Type As OleDbType
        Public Size As Integer
        Public Value As Object

        ''' <summary>
        ''' The value as the engine stores it; a Size cuts a longer text or binary value.
        ''' </summary>
        Friend Function EngineValue() As Object
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DBNull.Value
            Select Case Type
                Case OleDbType.Integer
                    Return Convert.ToInt32(Value)
                Case OleDbType.Boolean
                    Return Convert.ToBoolean(Value)
                Case OleDbType.Binary
                    Dim bytes As Byte() = CType(Value, Byte())
                    If Size > 0 AndAlso bytes.Length > Size Then
                        Dim cut(Size - 1) As Byte
                        Array.Copy(bytes, cut, Size)
                        Return cut
                    End If
                    Return bytes
                Case Else
                    Dim text As String = Convert.ToString(Value)
                    If Size > 0 AndAlso text.Length > Size Then Return text.Substring(0, Size)
                    Return text
            End Select
        End Function
    End Class

    Friend Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        ''' <summary>
        ''' In this stub the name is ignored and the parameter keeps none, unlike System.Data.OleDb,
        ''' whose Add stores it as the new parameter's ParameterName.
        ''' </summary>
        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType) As OleDbParameter
            Return Add(name, type, 0)
        End Function

        Public Overloads Function Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer) As OleDbParameter
            Dim p As New OleDbParameter
            p.Type = type
            p.Size = size
            Add(p)
            Return p
        End Function
    End Class

    ''' <summary>
    ''' Parameters bind by position, as in Jet: each @name, each ? and each bare name in a VALUES
    ''' list is the next parameter; the names given to Parameters.Add do not matter.
    ''' </summary>
    Friend Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection
        Public CommandTimeout As Integer = 30
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal conn As OleDbConnection)
            CommandText = sql
            Connection = conn
        End Sub

        Private Function EngineCommand() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Engine Is Nothing Then
                Throw New InvalidOperationException("The connection is not open.")
            End If
            Dim sql As String = Regex.Replace(CommandText, "VALUES\s*\(([^)]*)\)", _
                Function(m As Match) "VALUES (" & Regex.Replace(m.Groups(1).Value, "(?<=^|,)\s*[A-Za-z_]\w*\s*(?=,|$)", "?") & ")", _
                RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "@\w+", "?")
            Dim cmd As New SqliteCommand(sql, Connection.Engine)
            cmd.CommandTimeout = CommandTimeout
            For Each p As OleDbParameter In Parameters
                Dim value As New SqliteParameter()
                value.Value = p.EngineValue()
                cmd.Parameters.Add(value)
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using cmd As SqliteCommand = EngineCommand()
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message)
            End Try
        End Function

        Friend Sub FillTable(ByVal table As DataTable)
            Try
                Using cmd As SqliteCommand = EngineCommand(), reader As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To reader.FieldCount - 1
                        Dim t As Type = reader.GetFieldType(i)
                        If t Is GetType(Long) Then t = GetType(Integer)
                        table.Columns.Add(reader.GetName(i), t)
                    Next
                    While reader.Read()
                        Dim row As DataRow = table.NewRow()
                        For i As Integer = 0 To reader.FieldCount - 1
                            If Not reader.IsDBNull(i) Then row(i) = reader.GetValue(i)
                        Next
                        table.Rows.Add(row)
                    End While
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message)
            End Try
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Public SelectCommand As OleDbCommand

        ''' <summary>
        ''' Opens a closed connection for the read and closes it again.
        ''' </summary>
        Public Function Fill(ByVal ds As DataSet, ByVal tableName As String) As Integer
            Dim conn As OleDbConnection = SelectCommand.Connection
            Dim opened As Boolean = conn.State = ConnectionState.Closed
            If opened Then conn.Open()
            Try
                ' This stub always adds a new table, so a DataSet that already holds a table of
                ' that name throws DuplicateNameException, whereas the real adapter fills the
                ' existing table.
                Dim table As DataTable = ds.Tables.Add(tableName)
                SelectCommand.FillTable(table)
                Return table.Rows.Count
            Finally
                If opened Then conn.Close()
            End Try
        End Function
    End Class

End Namespace
