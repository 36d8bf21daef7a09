Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing
Imports System.Runtime.Serialization

''' <summary>
''' Data access for the club's Access database. One shared OleDbConnection serves every call, and
''' SyncLock on MutxLockIt serializes its use within the process. Failures come back as -1, Nothing
''' or False, with the error text in g_exceptionmessage and the last SQL text in g_exceptionwarning.
''' </summary>
Public Class AccessDBClass
#Region "Locals"
    ''' <summary>
    ''' Jet OLE DB provider prefix. Appending a file path gives a complete connection string:
    ''' "C:\club.mdb" becomes the prefix followed by "C:\club.mdb". SetDataBaseName uses it for
    ''' every name it is given. CheckDataBase uses it only for names ending in .mdb.
    ''' </summary>
    Private Const DBfrontstr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
    ''' <summary>
    ''' The one connection every data method shares. SetDataBaseName and CheckDataBase replace it
    ''' with a new object. The empty-string check at the top of each data method sets it to Nothing.
    ''' Between calls it is left closed: reads let Fill open it, and writes open and close it
    ''' themselves inside the lock.
    ''' </summary>
    Private DbConn As OleDbConnection
    ''' <summary>
    ''' Created by SetDataBaseName, and used in two ways. It is the named OS mutex whose ownership
    ''' DBrelease gives back, and it is the plain object that every SyncLock in this class locks on.
    ''' </summary>
    Private MutxLockIt As Mutex
    ''' <summary>
    ''' Copied from createdNew in SetDataBaseName, so it is True only when that call created the
    ''' named mutex and the calling thread therefore holds it. DBrelease releases the mutex only
    ''' when this is True.
    ''' </summary>
    Private MutxOwned As Boolean
    ''' <summary>
    ''' Settings that CheckDataBase reads: DatabaseName, DatabaseUsername and DatabasePassword. When
    ''' this is Nothing, CheckDataBase returns Failed before building any connection.
    ''' </summary>
    Private m_Opt As MySettings
    ''' <summary>
    ''' SetDataBaseName sets this False at its start and True only after its test open and close
    ''' succeed. DBrelease sets it False again. CheckDataBase and the data methods read and write
    ''' DbConn without looking at this flag.
    ''' </summary>
    Public DB_OK As Boolean = False
    ''' <summary>
    ''' Text of the most recent failure, prefixed with a method label. Failing calls write it.
    ''' SetDataBaseName and GetLastExceptionMsg clear it. GetErrorMsg reads it without clearing, so
    ''' a later successful query does not erase an earlier error.
    ''' </summary>
    Public g_exceptionmessage As String
    ''' <summary>
    ''' SQL text, or the connection string in SetDataBaseName, of the latest operation. Each data
    ''' method sets it inside the lock before the query runs, so it still names the statement when
    ''' the query throws.
    ''' </summary>
    Public g_exceptionwarning As String
#End Region

#Region "DBRelease"
    ''' <summary>
    ''' Ends the session that SetDataBaseName opened. It gives back the mutex when this instance
    ''' owns it, then closes and disposes the shared connection. DbConn must already exist, because
    ''' Close and Dispose are called on it directly with no Nothing check.
    ''' </summary>
    Public Sub DBrelease()
        ' ReleaseMutex succeeds only on a thread that owns the mutex. So it is called only when
        ' SetDataBaseName gained ownership, and this must run on that thread.
        If MutxOwned Then MutxLockIt.ReleaseMutex()
        ' Close raises no error when the connection is already closed, which is the state the data
        ' methods leave it in.
        DbConn.Close()
        DbConn.Dispose()

        ' DbConn is disposed at this point, so data methods must not run again before
        ' SetDataBaseName.
        DB_OK = False
    End Sub
#End Region

#Region "Util Function"
    ''' <summary>
    ''' Example: after a failed AddGroup, msg receives the "AddGroup(GroupsTbl): " text and wrn
    ''' receives the insert statement, and both stores become empty. A successful read still sets
    ''' g_exceptionwarning, so the return is 0 with an empty msg.
    ''' </summary>
    Public Function GetLastExceptionMsg(ByRef msg As String, ByRef wrn As String) As Integer
        ' Every data method stores its SQL text in g_exceptionwarning, so this returns 0 after any
        ' query, not only after a failure; a non-empty msg is what marks an error. Both strings
        ' are read and cleared together, so an immediate second call returns -1.
        If Len(g_exceptionmessage) > 0 Or Len(g_exceptionwarning) > 0 Then
            msg = g_exceptionmessage
            g_exceptionmessage = ""
            wrn = g_exceptionwarning
            g_exceptionwarning = ""
            Return 0
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Opens a session. It claims the named mutex, builds the Jet connection string for dbstr, and
    ''' proves it with a test open. It returns 0 with DB_OK True on success, or -1 with DB_OK False
    ''' and the reason in g_exceptionmessage. dbstr is trimmed first, so " C:\club.mdb " reaches the
    ''' provider as "C:\club.mdb".
    ''' </summary>
    Public Function SetDataBaseName(ByVal dbstr As String) As Integer
        Dim createdNew As Boolean = False
        ' Cleared at once, so a failed call leaves DB_OK False even after an earlier session had
        ' succeeded.
        DB_OK = False
        Try
            ' This requests a named, system-wide mutex with initial ownership. createdNew comes back
            ' True only when this call created the mutex. If the constructor throws, the error is
            ' dropped and MutxLockIt keeps its previous value.
            MutxLockIt = New Mutex(True, "SPORTSLogMtx", createdNew)
            MutxOwned = createdNew
        Catch ex As Exception
        End Try

        ' Both stores are cleared here, so GetLastExceptionMsg reports only what happens in this
        ' call and later ones.
        g_exceptionmessage = ""
        g_exceptionwarning = ""
        ' Assigning to the function name presets the return value. The success path falls through
        ' to End Function and returns this 0. Only the Catch below returns -1.
        SetDataBaseName = 0
        Try
            ' A fresh connection object replaces DbConn on every call, so the data methods use the
            ' database name given most recently.
            DbConn = New OleDbConnection
            DbConn.ConnectionString = DBfrontstr + Trim(dbstr)
            ' The connection string is kept in g_exceptionwarning so it is reported along with any
            ' failure.
            g_exceptionwarning = DBfrontstr + Trim(dbstr)

            ' Opening and closing at once only proves the database can be reached. DB_OK becomes
            ' True only if both succeed, and the connection is left closed for the data methods.
            DbConn.Open()
            DbConn.Close()

        Catch ex As Exception
            g_exceptionmessage = "SetDataBaseName Exception: " + ex.Message
            Return -1
        End Try
        ' Reached only when both the test Open and the Close returned without an exception.
        DB_OK = True
    End Function
    ''' <summary>
    ''' Builds and test-opens a connection from m_Opt. Every data method calls this when DbConn is
    ''' missing or has an empty connection string. It returns OK after a clean open and close,
    ''' otherwise Failed. Unlike SetDataBaseName, it never touches the mutex and never sets DB_OK.
    ''' </summary>
    Public Function CheckDataBase() As RETURN_CODE
        Dim db_str As String
        Dim db_conn_str As String

        Dim IsAccessFile As Boolean = False

        ' Returns Failed without creating a connection when m_Opt is Nothing.
        If m_Opt Is Nothing Then
            Return RETURN_CODE.Failed
        End If

        db_str = m_Opt.DatabaseName

        Dim colonParts As String()
        Dim dotParts As String()

        Try
            ' DbConn is replaced before any of the checks below. A Failed return for a missing
            ' .mdb file therefore leaves a connection whose string is still empty. The next data
            ' method's check discards it and calls this method again.
            DbConn = New OleDbConnection
            colonParts = m_Opt.DatabaseName.Split(":"c)
            If colonParts.Length <= 1 Then
                db_str = m_Opt.DatabaseName
            End If

            ' Only the last dot-separated part is tested, upper-cased. "D:\club.data\members.mdb"
            ' splits into three parts ending in "mdb", so it counts as an Access file, as do "MDB"
            ' and "Mdb". A name with no dot gives one part and takes the other branch.
            dotParts = db_str.Split("."c)
            If dotParts.Length > 1 Then
                If dotParts(dotParts.Length - 1).ToUpper = "MDB" Then
                    IsAccessFile = True
                End If
            End If
            If IsAccessFile Then
                ' FileInfo resolves a relative name against the process's current directory, so
                ' "club.mdb" is looked for there.
                Dim file As New FileInfo(db_str)
                ' For an .mdb name the file must exist; otherwise the method returns Failed with
                ' the path in g_exceptionmessage.
                If Not file.Exists() Then
                    g_exceptionmessage = "DB File " + db_str + "Does not Exist"
                    Return RETURN_CODE.Failed
                End If
                ' An Access file opens through the Jet provider, as in SetDataBaseName.
                DbConn.ConnectionString = DBfrontstr + db_str
            Else
                ' Names that are not Access files take this branch. The whole DatabaseName becomes
                ' the initial catalog, and Windows integrated security is requested.
                db_conn_str = String.Format(";persist security info=False;initial catalog={0}", m_Opt.DatabaseName)
                DbConn.ConnectionString = String.Format("integrated security=SSPI;data source={0}", db_conn_str)
            End If

            ' User ID and password are appended only when set, and the password only together with
            ' a user name.
            If m_Opt.DatabaseUsername <> "" Then
                Dim newstr As String
                ' Example: DatabaseUsername "coach" makes the string end in ";User ID = coach". A
                ' password is then appended the same way after it.
                newstr = String.Format("{0};User ID = {1}", DbConn.ConnectionString, m_Opt.DatabaseUsername)
                If m_Opt.DatabasePassword <> "" Then
                    newstr = String.Format("{0};password ={1}", newstr, m_Opt.DatabasePassword)
                End If
                DbConn.ConnectionString = newstr
            End If

            ' The same open-then-close test as SetDataBaseName, so a successful call leaves the
            ' new connection closed and ready for Fill or Open.
            DbConn.Open()
            DbConn.Close()
            Return RETURN_CODE.OK
        Catch ex As Exception
            g_exceptionmessage = "CheckDataBase Exception: " + ex.Message
        End Try
        ' Any exception while building or opening the connection lands here as Failed, with its
        ' message in g_exceptionmessage.
        Return RETURN_CODE.Failed
    End Function
    ''' <summary>
    ''' Returns the last error text without clearing it, unlike GetLastExceptionMsg. Repeated calls
    ''' return the same text until something overwrites or clears it.
    ''' </summary>
    Public Function GetErrorMsg() As String
        Return g_exceptionmessage
    End Function
#End Region

#Region "Group Function"
    ''' <summary>
    ''' Looks up a group by name prefix and returns one GROUP_INFO or Nothing. inputStr is ByRef,
    ''' but it is only read. An empty inputStr becomes the pattern "%", which matches every name, so
    ''' a group is returned only when the table holds exactly one.
    ''' </summary>
    Public Function LookupGroup(ByRef inputStr As String) As GROUP_INFO
        Dim GetStr As String
        Dim grouplist As GROUP_INFO = Nothing
        Dim sqlTable As DataTable = Nothing
        ' The name arrives as a parameter value, not inside the SQL text, so quotes in the input
        ' do not change the statement.
        GetStr = "SELECT * from GroupsTbl WHERE Name LIKE @NAME "

        ' An empty connection string marks the connection as unusable. Dropping it lets
        ' CheckDataBase build a new one. Every data method starts with this same check.
        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        ' SyncLock uses the Mutex object only as an in-process monitor and never waits on the
        ' named OS mutex. It serializes this process's threads around the shared DbConn. It throws
        ' if MutxLockIt is Nothing, so SetDataBaseName must run before any data method.
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand
                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                ' A "%" is appended, so this is a prefix match: "Sen" finds "Seniors" as well as
                ' "Sen". A group is returned only when exactly one row matches; no match and
                ' several matches both give Nothing.
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = inputStr + "%"
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                ' Fill opens the connection if it is closed and closes it again afterwards, so
                ' reads need no explicit Open or Close. The write methods open and close it
                ' themselves inside the lock.
                dataAdapter.Fill(ds, "GroupsTbl")
                ' Fill adds the named table even when no rows come back, so Tables(0) is present
                ' and simply empty in that case.
                sqlTable = ds.Tables(0)
                If sqlTable.Rows.Count = 1 Then
                    grouplist = FillGroupFromRow(sqlTable.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "LookupGroup: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return grouplist
    End Function
    ''' <summary>
    ''' Returns every group ordered by GroupNumber, or Nothing when the table is empty. The array
    ''' index follows that order, so element 0 is the group with the lowest number.
    ''' </summary>
    Public Function GetAllGroups() As GROUP_INFO()
        Dim GetStr As String
        Dim sqlTable As DataTable = Nothing
        Dim a As Integer
        Dim thelist As GROUP_INFO() = Nothing
        GetStr = "SELECT * from GroupsTbl ORDER BY GroupNumber ASC"
        a = 0

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "GroupsTbl")
                sqlTable = ds.Tables(0)
                If sqlTable.Rows.Count > 0 Then
                    For Each rowitem As System.Data.DataRow In sqlTable.Rows
                        ' a is reset for each row, then set to the current length, which is the
                        ' index of the slot ReDim adds. With three rows: the first makes a
                        ' one-slot array and fills slot 0, the second resizes to indices 0 to 1
                        ' and fills slot 1, and the third fills slot 2.
                        a = 0

                        ' The array grows by one slot per row and stays Nothing when there are no
                        ' rows, so callers get Nothing rather than an empty array.
                        If thelist Is Nothing Then
                            ReDim Preserve thelist(0)
                        Else
                            a = thelist.Length
                            ReDim Preserve thelist(a)
                        End If
                        thelist(a) = FillGroupFromRow(rowitem)
                    Next
                End If
            Catch ex As OleDbException
                ' The method still returns thelist after an error. Fill fails before the loop
                ' begins, so this is normally Nothing, with the text stored in g_exceptionmessage.
                g_exceptionmessage = "GetGroups: " + ex.Message
            End Try
        End SyncLock
        Return thelist
    End Function
    ''' <summary>
    ''' Looks up a group by exact name. DelGroup and the name-list form of GetAllUsersInGroup depend
    ''' on it. name is ByRef but is not modified.
    ''' </summary>
    Public Function GetGroup(ByRef name As String) As GROUP_INFO
        Dim GetStr As String
        Dim dbGroup As GROUP_INFO
        Dim sqlTable As DataTable = Nothing
        GetStr = "SELECT * from GroupsTbl WHERE Name = @NAME"
        dbGroup = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = name
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "GroupsTbl")
                sqlTable = ds.Tables(0)
                ' Exact name match. Zero rows, several rows and a database error all return
                ' Nothing.
                If sqlTable.Rows.Count = 1 Then
                    dbGroup = FillGroupFromRow(sqlTable.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetGroup: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return dbGroup
    End Function

    ''' <summary>
    ''' Null columns leave the GROUP_INFO defaults in place.
    ''' </summary>
    Private Function FillGroupFromRow(ByRef row As DataRow) As GROUP_INFO
        ' Builds a new GROUP_INFO for each call. The row must contain GroupNumber, Name,
        ' Description and PhotoImage columns, as rows from SELECT * on GroupsTbl do. Missing
        ' columns throw instead of being skipped.
        Dim grp As GROUP_INFO

        grp = New GROUP_INFO

        If Not row("GroupNumber") Is DBNull.Value Then
            grp.Index = CInt(row("GroupNumber"))
        End If
        If Not row("Name") Is DBNull.Value Then
            grp.Name = CStr(row("Name"))
        End If
        If Not row("Description") Is DBNull.Value Then
            grp.Description = CStr(row("Description"))
        End If
        ' Only a stored Bitmap passes StoredDataBinder. Other types or unreadable bytes leave
        ' PhotoImage unset and still return the group.
        If Not row("PhotoImage") Is DBNull.Value Then
            ' The cast to Byte() sits outside the Try, so a PhotoImage value of another type
            ' throws out of this method rather than being skipped.
            Dim bytes As Byte() = CType(row("PhotoImage"), Byte())

            Dim stm As New MemoryStream(bytes, 0, bytes.Length)
            Dim pic As Image

            Try
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' Simple assembly style lets a stored type name resolve without an exact version
                ' match. StoredDataBinder then limits which types may load at all.
                bf.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple
                bf.Binder = New StoredDataBinder
                pic = CType(bf.Deserialize(stm), Image)
                grp.PhotoImage = pic
            Catch
                pic = Nothing
            End Try
        End If
        Return grp
    End Function
    ''' <summary>
    ''' Builds a GROUP_INFO from separate values and inserts it through the GROUP_INFO overload. It
    ''' returns that overload's result: rows affected, or -1. Because the arguments are ByRef, the
    ''' caller must pass assignable values or VB copies literals in.
    ''' </summary>
    Public Function AddGroup(ByRef inx As Integer, ByRef name As String, ByRef des As String, ByRef pic As String) As Integer
        ' grp is typed Object, so the member assignments below are late-bound and checked only at
        ' run time. The CType in the call turns it back into a GROUP_INFO.
        Dim grp As Object = New GROUP_INFO

        ' The name is stored upper-cased.
        grp.Name = name.ToUpper
        ' Example of the upper-casing above: "seniors" is stored as "SENIORS", while the
        ' description is stored exactly as given.
        grp.Description = des
        grp.Index = inx
        Return AddGroup(CType(grp, GROUP_INFO))
    End Function
    ''' <summary>
    ''' Inserts one GroupsTbl row from group, serializing PhotoImage when it is set. It returns
    ''' ExecuteNonQuery's row count, or -1 on an OleDbException. GroupNumber is taken from
    ''' group.Index as given; nothing here checks whether that number is already in use.
    ''' </summary>
    Public Function AddGroup(ByVal group As GROUP_INFO) As Integer
        ' When PhotoImage is Nothing, this one-byte array is what gets bound for the picture
        ' column.
        Dim Pic() As Byte = New Byte() {0}
        Dim CMD As OleDbCommand
        Dim STR As String
        Dim size_of_d As Integer

        size_of_d = 0
        STR = "Insert into GroupsTbl (Name,Description,GroupNumber,PhotoImage) VALUES (@P1,@P2,@P3,@P4) "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        ' Serialization runs before the lock is taken. A Serialize failure therefore throws to the
        ' caller before the connection is opened.
        If Not group.PhotoImage Is Nothing Then
            Dim OS As Stream
            Dim BF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            OS = New MemoryStream()
            BF.Serialize(OS, group.PhotoImage)
            ' GetBuffer returns the whole internal buffer, which can be longer than the data
            ' written. size_of_d takes the stream position, so the parameter is sized to the
            ' written bytes only. If 300 bytes were written, the buffer may hold 512, and a Size
            ' of 300 keeps the trailing 212 from being sent.
            Pic = CType(OS, MemoryStream).GetBuffer()
            size_of_d = OS.Position
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                ' Open throws if the connection is already open. The lock keeps threads of this
                ' process from overlapping here.
                DbConn.Open()
                ' The parameters are added in the same @P1 to @P4 order as in STR, because OLE DB
                ' fills placeholders by position, not by name.
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = group.Name
                CMD.Parameters.Add("@P2", OleDbType.VarChar, 200).Value = group.Description
                CMD.Parameters.Add("@P3", OleDbType.Integer).Value = group.Index
                CMD.Parameters.Add("@P4", OleDbType.Binary, size_of_d).Value = Pic
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                ' ExecuteNonQuery returns the number of rows affected, normally 1 for this insert;
                ' -1 below marks a failure.
                AddGroup = CMD.ExecuteNonQuery()
                ' On success the Try closes the connection. On an OleDbException the Catch closes
                ' it, so both paths leave the connection closed for the next method.
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "AddGroup(GroupsTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                AddGroup = -1
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Rewrites the row whose GroupNumber equals group.Index with group's name, description and
    ''' picture, serialized as in AddGroup. It returns rows affected, or -1 on an OleDbException.
    ''' </summary>
    Public Function ModGroup(ByVal group As GROUP_INFO) As Integer
        Dim Pic() As Byte = New Byte() {0}
        Dim CMD As OleDbCommand
        Dim STR As String
        Dim size_of_d As Integer

        size_of_d = 0
        ' Parameters bind by position, so @NUMBER must be added after @P1 to @P4. GroupNumber and
        ' the WHERE key both take group.Index, so this method cannot change a group's number. It
        ' finds the row with that number and rewrites the other columns.
        STR = "Update GroupsTbl Set Name = @P1, GroupNumber = @P2, Description = @P3, PhotoImage = @P4 WHERE GroupNumber = @NUMBER "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        If Not group.PhotoImage Is Nothing Then
            ' Without a picture, the one-byte placeholder above is bound, so any picture already
            ' stored for the group is overwritten.
            Dim OS As Stream
            Dim BF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            OS = New MemoryStream()
            BF.Serialize(OS, group.PhotoImage)
            Pic = CType(OS, MemoryStream).GetBuffer()
            size_of_d = OS.Position
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = group.Name
                CMD.Parameters.Add("@P2", OleDbType.Integer).Value = group.Index
                CMD.Parameters.Add("@P3", OleDbType.VarChar, 200).Value = group.Description
                CMD.Parameters.Add("@P4", OleDbType.Binary, size_of_d).Value = Pic
                CMD.Parameters.Add("@NUMBER", OleDbType.Integer).Value = group.Index
                CMD.Connection = DbConn
                ' 0 means no group had that number.
                ModGroup = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "ModGroup: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                ModGroup = -1
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' The name must match exactly one group through GetGroup; otherwise -1 is returned and nothing
    ''' is deleted.
    ''' </summary>
    Public Function DelGroup(ByVal name As String) As Integer
        Dim grp As GROUP_INFO

        grp = GetGroup(name)
        If grp Is Nothing Then
            Return -1
        End If
        Return DelGroup(grp)
    End Function
    ''' <summary>
    ''' Deletes by group.Index and returns the number of rows removed: 0 when no row had that
    ''' number, -1 on any exception. Only Index is read from group. Users' Groups bytes are not
    ''' changed here; RemoveGroupFromUsers rewrites those separately.
    ''' </summary>
    Public Function DelGroup(ByVal group As GROUP_INFO) As Integer
        Dim CMD As OleDbCommand
        Dim strd As String

        ' Deletes by GroupNumber, so every row sharing that number is removed.
        strd = "DELETE from GroupsTbl WHERE GroupNumber = @INDEX "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = strd
            Try
                DbConn.Open()
                CMD = New OleDbCommand(strd, DbConn)
                CMD.Parameters.Add("@INDEX", OleDbType.Integer).Value = group.Index
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                DelGroup = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As Exception
                g_exceptionmessage = "DelGroup(GroupsTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                DelGroup = -1
            End Try
        End SyncLock
    End Function


    ''' <summary>
    ''' Group names are resolved with exact GetGroup matches, and unknown names are skipped. The
    ''' resulting mask goes to the byte-array overload.
    ''' </summary>
    Public Function GetAllUsersInGroup(ByRef names As String()) As ArrayList
        ' Each GetGroup call below takes and releases the lock on its own, and the mask overload
        ' then takes it again for the user scan.
        Dim GP As GROUP_INFO
        ' New Byte(MAX_GROUP) creates MAX_GROUP + 1 elements, indices 0 to MAX_GROUP.
        Dim Mask As Byte() = New Byte(MAX_GROUP) {}
        Dim i As Integer

        For i = 0 To 49
            Mask(i) = 0
        Next
        ' Example: names {"A", "B"} resolving to groups 2 and 5 give a mask with 1 at slots 2 and
        ' 5 and 0 everywhere else.
        For Each g As String In names
            GP = GetGroup(g)
            If Not GP Is Nothing Then
                ' GP.Index is used directly as a position in Mask, which has slots 0 to MAX_GROUP.
                ' A group number outside that range throws here, outside any Try. The mask
                ' overload reads only slots 0 to 49.
                Mask(GP.Index) = 1
            End If
        Next
        Return GetAllUsersInGroup(Mask)
    End Function
    ''' <summary>
    ''' Reads every user's IndexID and Groups bytes and returns, as strings, the IndexID of each
    ''' user who shares a group with Mask. The list is empty when no user matches or when an
    ''' OleDbException occurs. The returned entries are IndexID keys, not names.
    ''' </summary>
    Public Function GetAllUsersInGroup(ByRef Mask As Byte()) As ArrayList
        Dim UserList As New ArrayList
        Dim SQL_Table As DataTable = Nothing
        Dim Str As String
        Dim a As Integer
        Dim ret As Integer
        Dim res As Byte
        Dim rowitem As System.Data.DataRow
        Dim CMD As OleDbCommand
        Dim UserGroups() As Byte
        Dim UNAME As String
        Str = "Select IndexID,Groups from UsersTbl"

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = Str
            Try
                res = 0

                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter

                ds = New DataSet
                CMD = New OleDbCommand(Str, DbConn)
                CMD.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = CMD
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                a = 0
                If SQL_Table.Rows.Count > 0 Then
                    For Each rowitem In SQL_Table.Rows
                        ' IndexID is read as text, which is the form AddUser stores when it
                        ' creates the key.
                        UNAME = CStr(rowitem("IndexID"))
                        ' A null IndexID or Groups column throws InvalidCastException here. Only
                        ' OleDbException is caught, so that exception leaves the method.
                        UserGroups = CType(rowitem("Groups"), Byte())
                        res = 0
                        For a = 0 To 49
                            ' A user is included when any of the first 50 bytes is nonzero in both
                            ' Mask and the user's Groups value. Both arrays need at least 50
                            ' elements; a shorter one throws out of the method.
                            If Not (Mask(a) And UserGroups(a)) = 0 Then
                                ' Example: Mask(3) = 1 and user byte 3 = 1 give 1, so the user is
                                ' included. The test is bitwise, so Mask byte 2 with user byte 1
                                ' gives 0 and does not match.
                                res = 1
                                Exit For
                            End If
                        Next
                        If res = 1 Then
                            ' IndexID values already collected are skipped, so each user appears
                            ' at most once.
                            If Not UserList.Contains(UNAME) Then
                                UserList.Add(UNAME)
                            End If
                        End If
                    Next
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "ModGroup: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                ret = -1
            End Try
        End SyncLock
        Return UserList
    End Function

    ''' <summary>
    ''' Rewrites every user's Groups bytes as the bitwise AND with Mask, one UPDATE per user, and
    ''' returns 0, or -1 on an OleDbException. It goes straight to the lock without the connection
    ''' check the other methods begin with, so DbConn must already hold a usable connection.
    ''' </summary>
    Public Function RemoveGroupFromUsers(ByRef Mask As Byte())
        Dim ret As Integer
        Dim UserGroups() As Byte
        Dim SQL_Table As DataTable = Nothing
        Dim Str As String
        Dim a As Integer
        Dim rowitem As System.Data.DataRow
        Dim CMD As OleDbCommand
        Str = "Select IndexID,Groups from UsersTbl"

        SyncLock MutxLockIt
            g_exceptionwarning = Str
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter

                ds = New DataSet
                CMD = New OleDbCommand(Str, DbConn)
                CMD.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = CMD
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                a = 0
                If SQL_Table.Rows.Count > 0 Then
                    For Each rowitem In SQL_Table.Rows
                        ' The byte array read from the row is changed in place and then written
                        ' back as the new Groups value.
                        UserGroups = CType(rowitem("Groups"), Byte())
                        For a = 0 To 49
                            ' This is a bitwise AND per byte. A user keeps a group byte only where
                            ' Mask is also nonzero, so Mask must be zero at the groups to drop and
                            ' nonzero at the groups to keep. For example, user byte 1 with Mask
                            ' byte 0 gives 0, and with Mask byte 1 gives 1.
                            UserGroups(a) = (Mask(a) And UserGroups(a))
                        Next
                        ' One UPDATE is sent per user, even when no byte changed. With 120 users,
                        ' this means 120 updates while the lock is held.
                        CMD = New OleDbCommand("Update UsersTbl Set Groups = @GROUPS WHERE IndexID = @INDEX", DbConn)
                        ' Size 50 sends at most 50 bytes, the same 50 slots the loop above
                        ' rewrote.
                        CMD.Parameters.Add("@GROUPS", OleDbType.Binary, 50).Value = UserGroups
                        CMD.Parameters.Add("@INDEX", OleDbType.VarChar, 50).Value = rowitem("IndexID")
                        ' Fill left the connection closed, so the first update opens it. Later
                        ' rows find it open and reuse it until the single Close after the loop.
                        If DbConn.State = ConnectionState.Closed Then DbConn.Open()
                        CMD.ExecuteNonQuery()
                    Next
                    DbConn.Close()
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "ModGroup: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                ret = -1
            End Try
        End SyncLock
        ' ret stays 0 unless an OleDbException set it to -1.
        Return ret
    End Function

#End Region

#Region "User Functions"
    ''' <summary>
    ''' The text is split by USER_NAME_INFO, and the search uses whichever parts it fills.
    ''' </summary>
    Public Function LookupUser(ByRef inputStr As String) As USER_INFO()
        ' SetName splits the text into name parts. Only the parts it fills produce clauses in the
        ' overload called below.
        Dim un As New USER_NAME_INFO
        un.SetName(inputStr)
        If un Is Nothing Then
            Return Nothing
        End If
        Return LookupUser(un.FirstName, un.MiddleName, un.LastName, un.Sufix)
    End Function
    Public Function LookupUser(ByRef Firstname As String, ByRef MiddleName As String, ByRef Lastname As String, ByRef Sufix As String) As USER_INFO()
        Dim GetStr As String
        Dim SQL_Table As DataTable = Nothing
        Dim a As Integer
        Dim usrlist As USER_INFO() = Nothing
        GetStr = "SELECT * from UsersTbl WHERE "
        ' If all four parts are empty, the statement ends at WHERE. The provider rejects it, and
        ' the method returns Nothing with the error recorded.
        If Not Lastname = "" Then
            GetStr = GetStr + "Lastname LIKE @LAST "
        End If
        If Not Firstname = "" Then
            ' The base text "SELECT * from UsersTbl WHERE " is 29 characters long. A longer string
            ' means the LastName clause was already added, so this clause needs "and" in front.
            If GetStr.Length > 29 Then
                GetStr = GetStr + "and "
            End If
            GetStr = GetStr + " FirstName LIKE @FIRST "
        End If
        If Not MiddleName = "" Then
            GetStr = GetStr + "and MiddleName LIKE @MIDDLE "
        End If
        If Not Sufix = "" Then
            GetStr = GetStr + "and Sufix LIKE @SUFIX "
        End If

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand
                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                ' Parameters are added in the same Last, First, Middle, Sufix order the clauses
                ' were appended, because OLE DB binds them by position. No wildcard is added here,
                ' so LIKE matches the whole value unless the caller includes % or _.
                If Not Lastname = "" Then
                    cmd.Parameters.Add("@LAST", OleDbType.VarChar, 50).Value = Lastname
                End If
                If Not Firstname = "" Then
                    cmd.Parameters.Add("@FIRST", OleDbType.VarChar, 50).Value = Firstname
                End If
                If Not MiddleName = "" Then
                    cmd.Parameters.Add("@MIDDLE", OleDbType.VarChar, 50).Value = MiddleName
                End If
                If Not Sufix = "" Then
                    cmd.Parameters.Add("@SUFIX", OleDbType.VarChar, 50).Value = Sufix
                End If
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                a = 0
                If SQL_Table.Rows.Count > 0 Then
                    ' Results keep the order the provider returns, since no ORDER BY is given, and
                    ' the array grows one slot per row as in GetAllGroups.
                    For Each rowitem As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If usrlist Is Nothing Then
                            ReDim Preserve usrlist(0)
                        Else
                            a = usrlist.Length
                            ReDim Preserve usrlist(a)
                        End If
                        usrlist(a) = FillUserFromRow(rowitem)
                    Next
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "LookupUser: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return usrlist
    End Function
    ''' <summary>
    ''' Looks up a user by nickname prefix. "Ace" matches both "Ace" and "Acer". If both exist the
    ''' count is 2, so the result is Nothing. inputStr is ByRef but only read.
    ''' </summary>
    Public Function LookupNickname(ByRef inputStr As String) As USER_INFO
        Dim GetStr As String
        Dim user As USER_INFO = Nothing
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from UsersTbl WHERE NickName LIKE @NAME "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand
                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = inputStr + "%"
                cmd.CommandTimeout = 30

                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                ' Prefix match on NickName. Only a single matching row gives a user.
                If SQL_Table.Rows.Count = 1 Then
                    user = FillUserFromRow(SQL_Table.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "LookupUser: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return user
    End Function
    ''' <summary>
    ''' Matches PlayerNumber exactly, with the value bound as text. "7" and "07" are therefore
    ''' different values. A number held by two users returns Nothing.
    ''' </summary>
    Public Function LookupPlayerNumber(ByRef inputStr As String) As USER_INFO
        Dim GetStr As String
        Dim user As USER_INFO = Nothing
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from UsersTbl WHERE PlayerNumber = @NAME "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand
                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = inputStr
                cmd.CommandTimeout = 30

                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                ' Exact PlayerNumber match. Zero or several rows give Nothing.
                If SQL_Table.Rows.Count = 1 Then
                    user = FillUserFromRow(SQL_Table.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "LookupUser: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return user
    End Function
    ''' <summary>
    ''' Looks up one user by IndexID, the key AddUser generates. The result is Nothing unless
    ''' exactly one row matches, and also on an OleDbException.
    ''' </summary>
    Public Function GetUserFromIndex(ByRef index As String) As USER_INFO
        Dim GetStr As String
        Dim dbUser As USER_INFO
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from UsersTbl WHERE IndexID = @INDEX"
        dbUser = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@INDEX", OleDbType.VarChar, 50).Value = index
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                If SQL_Table.Rows.Count = 1 Then
                    dbUser = FillUserFromRow(SQL_Table.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetUserFromIndex: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return dbUser
    End Function
    ''' <summary>
    ''' Looks up a user by exact e-mail address. It returns one user, or Nothing for zero or several
    ''' matches or on an OleDbException. name is ByRef but is not modified.
    ''' </summary>
    Public Function FindUserFromEmailAddress(ByRef name As String) As USER_INFO
        Dim GetStr As String
        Dim dbUser As USER_INFO
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from UsersTbl WHERE Email_Address = @NAME"
        dbUser = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = name
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                If SQL_Table.Rows.Count = 1 Then
                    dbUser = FillUserFromRow(SQL_Table.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetAllUsers: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return dbUser
    End Function
    Public Function FindUserFromCellPhone(ByRef name As String) As USER_INFO
        Dim GetStr As String
        Dim dbUser As USER_INFO
        Dim SQL_Table As DataTable = Nothing
        ' EMAIL_ADDRESS parses the input once, before the lock. Its User part, when present,
        ' becomes the phone value matched below.
        Dim e As New EMAIL_ADDRESS(name)
        Dim option_info As OPTION_INFO

        option_info = Nothing
        If option_info Is Nothing Then
            GetStr = "SELECT * from UsersTbl WHERE CellPhoneNumber = @NAME "
        Else
            GetStr = "SELECT * from UsersTbl WHERE CellPhoneNumber = @NAME AND CellProvider = @PRO"
        End If
        dbUser = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                ' When EMAIL_ADDRESS yields a User part, that part is matched instead of the whole
                ' input.
                If e.User Is Nothing Then
                    cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = name
                Else
                    cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = e.User
                End If
                If Not option_info Is Nothing Then
                    cmd.Parameters.Add("@PRO", OleDbType.VarChar, 50).Value = option_info.Type
                End If
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                ' A user is returned only for exactly one matching row; a number shared by several
                ' members gives Nothing.
                If SQL_Table.Rows.Count = 1 Then
                    dbUser = FillUserFromRow(SQL_Table.Rows(0))
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetAllUsers: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return dbUser
    End Function

    ''' <summary>
    ''' Loads every user, ordered by last name and then first name. It returns Nothing for an empty
    ''' table. Each row goes through FillUserFromRow, so every stored photo is deserialized;
    ''' GetAllUsersMini avoids that.
    ''' </summary>
    Public Function GetAllUsers() As USER_INFO()
        Dim Str As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        Dim userlist As USER_INFO() = Nothing
        a = 0

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        ' ASC is written only after FirstName, but LastName also sorts ascending because that is
        ' the SQL default.
        Str = "SELECT * from UsersTbl ORDER BY LastName, FirstName ASC"
        SyncLock MutxLockIt
            g_exceptionwarning = Str

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(Str, DbConn)
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)
                If SQL_Table.Rows.Count > 0 Then
                    For Each rowitem As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If userlist Is Nothing Then
                            ReDim Preserve userlist(0)
                        Else
                            a = userlist.Length
                            ReDim Preserve userlist(a)
                        End If
                        userlist(a) = FillUserFromRow(rowitem)
                    Next
                End If

            Catch ex As OleDbException
                g_exceptionmessage = "GetAllUsers: " + ex.Message
                ' The error dialog is shown while the lock is held, so other threads of this
                ' process wait until it is dismissed. Users collected before the error are still
                ' returned.
                MsgBox(g_exceptionmessage, vbOKOnly, "Errror")
            End Try
        End SyncLock
        Return userlist
    End Function
    ''' <summary>
    ''' Wrapper over the two-argument GetUser. It returns the filled record, or Nothing unless
    ''' exactly one user matches. name is ByRef, so the caller's variable comes back trimmed.
    ''' </summary>
    Public Function GetUser(ByRef name As String) As USER_INFO
        Dim ui As New USER_INFO
        ' Returns Nothing unless exactly one user matches.
        If Not GetUser(name, ui) Then
            GetUser = Nothing
        Else
            Return ui
        End If
    End Function
    ''' <summary>
    ''' Returns True only when exactly one row matched; otherwise it returns False and leaves ui
    ''' untouched. name is trimmed and, being ByRef, the trimmed value goes back into the caller's
    ''' variable.
    ''' </summary>
    Public Function GetUser(ByRef name As String, ByRef ui As USER_INFO) As Boolean
        Dim GetStr As String
        Dim SQL_Table As DataTable = Nothing
        Dim u_found As Boolean
        Dim uname As USER_NAME_INFO
        u_found = False
        uname = New USER_NAME_INFO
        name = Trim(name)
        uname.SetName(name)
        ' " AND" is placed before FirstName only when a LastName clause came first. A name split
        ' into first "Ann" and last "Lee" gives "SELECT * from UsersTbl WHERE LastName = @LAST AND
        ' FirstName = @FIRST". These are exact comparisons; LookupUser uses LIKE instead.
        GetStr = "SELECT * from UsersTbl WHERE"
        If Not uname.LastName = "" Then
            GetStr = GetStr + " LastName = @LAST"
        End If
        If Not uname.FirstName = "" Then
            GetStr = GetStr + If(uname.LastName = "", "", " AND") + " FirstName = @FIRST"
        End If
        If Not uname.MiddleName = "" Then
            GetStr = GetStr + " AND MiddleName = @MID"
        End If
        If Not uname.Sufix = "" Then
            GetStr = GetStr + " AND Sufix = @SUFIX"
        End If
        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                ' Parameters follow the clause order above, because OLE DB binds them by position.
                If Not uname.LastName = "" Then
                    cmd.Parameters.Add("@LAST", OleDbType.VarChar, 50).Value = uname.LastName
                End If
                If Not uname.FirstName = "" Then
                    cmd.Parameters.Add("@FIRST", OleDbType.VarChar, 50).Value = uname.FirstName
                End If
                If Not uname.MiddleName = "" Then
                    cmd.Parameters.Add("@MID", OleDbType.VarChar, 50).Value = uname.MiddleName
                End If
                If Not uname.Sufix = "" Then
                    cmd.Parameters.Add("@Sufix", OleDbType.VarChar, 50).Value = uname.Sufix
                End If
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")
                SQL_Table = ds.Tables(0)

                ' When zero or several rows match, GetUser keeps its default value False and ui is
                ' not touched.
                If SQL_Table.Rows.Count = 1 Then
                    FillUserFromRow(SQL_Table.Rows(0), ui)
                    GetUser = True
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetAllUsers: " + ex.Message
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' A lighter form of GetAllUsers for lists. It uses the same ordering and returns Nothing for
    ''' an empty table, but it skips photos, groups and addresses. On a database error it shows a
    ''' message box while the lock is held, as GetAllUsers does.
    ''' </summary>
    Public Function GetAllUsersMini() As USER_INFO()
        Dim Str As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        Dim userlist As USER_INFO() = Nothing
        a = 0

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        ' Only the name, e-mail and cell fields are loaded; every other USER_INFO field keeps its
        ' default. IndexID is not loaded, so these records cannot be used to find their row again.
        Str = "SELECT FirstName,MiddleName,Lastname,Sufix,Email_Address,CellPhoneNumber,CellProvider from UsersTbl ORDER BY LastName, FirstName ASC"
        SyncLock MutxLockIt
            g_exceptionwarning = Str

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(Str, DbConn)
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "UsersTbl")

                SQL_Table = ds.Tables(0)
                If SQL_Table.Rows.Count > 0 Then
                    For Each rowitem As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If userlist Is Nothing Then
                            ReDim Preserve userlist(0)
                        Else
                            a = userlist.Length
                            ReDim Preserve userlist(a)
                        End If
                        ' Each row gets a new USER_INFO, and only the selected columns are copied,
                        ' skipping DBNull in the same way FillUserFromRow does.
                        userlist(a) = New USER_INFO

                        If Not rowitem("FirstName") Is DBNull.Value Then
                            userlist(a).Name.FirstName = CStr(rowitem("FirstName"))
                        End If
                        If Not rowitem("MiddleName") Is DBNull.Value Then
                            userlist(a).Name.MiddleName = CStr(rowitem("MiddleName"))
                        End If
                        If Not rowitem("Lastname") Is DBNull.Value Then
                            userlist(a).Name.LastName = CStr(rowitem("Lastname"))
                        End If
                        If Not rowitem("Sufix") Is DBNull.Value Then
                            userlist(a).Name.Sufix = CStr(rowitem("Sufix"))
                        End If
                        If Not rowitem("Email_Address") Is DBNull.Value Then
                            userlist(a).Email_Address = CStr(rowitem("Email_Address"))
                        End If
                        If Not rowitem("CellPhoneNumber") Is DBNull.Value Then
                            userlist(a).CellPhoneNumber = CStr(rowitem("CellPhoneNumber"))
                        End If
                        If Not rowitem("CellProvider") Is DBNull.Value Then
                            userlist(a).CellProvider = CStr(rowitem("CellProvider"))
                        End If
                    Next
                End If
            Catch ex As OleDbException
                g_exceptionmessage = "GetAllUsers: " + ex.Message
                MsgBox(g_exceptionmessage, vbOKOnly, "Errror")
            End Try
        End SyncLock
        Return userlist
    End Function
    ''' <summary>
    ''' Creates a fresh USER_INFO and fills it from the row, so fields with no value in the row keep
    ''' their defaults instead of values left over from another record.
    ''' </summary>
    Private Function FillUserFromRow(ByRef row As DataRow) As USER_INFO
        Dim ui As New USER_INFO
        FillUserFromRow(row, ui)
        Return ui
    End Function
    ''' <summary>
    ''' A DBNull column leaves the matching field of ui untouched, so a reused ui keeps its earlier
    ''' values there. Every column read below must exist in row, which holds for rows from SELECT *
    ''' on UsersTbl.
    ''' </summary>
    Private Function FillUserFromRow(ByRef row As DataRow, ByRef ui As USER_INFO) As USER_INFO

        ' Each non-null column goes through CInt, CStr or CBool. A value that cannot convert
        ' throws InvalidCastException out to the caller and ends the whole read.
        If Not row("Status") Is DBNull.Value Then
            ui.Status = CInt(row("Status"))
        End If
        If Not row("Type") Is DBNull.Value Then
            ui.uType = CStr(row("Type"))
        End If
        If Not row("FirstName") Is DBNull.Value Then
            ui.Name.FirstName = CStr(row("FirstName"))
        End If
        If Not row("MiddleName") Is DBNull.Value Then
            ui.Name.MiddleName = CStr(row("MiddleName"))
        End If
        If Not row("Lastname") Is DBNull.Value Then
            ui.Name.LastName = CStr(row("Lastname"))
        End If
        If Not row("Sufix") Is DBNull.Value Then
            ui.Name.Sufix = CStr(row("Sufix"))
        End If
        If Not row("Address1") Is DBNull.Value Then
            ui.Address1 = CStr(row("Address1"))
        End If
        If Not row("Address2") Is DBNull.Value Then
            ui.Address2 = CStr(row("Address2"))
        End If
        If Not row("City") Is DBNull.Value Then
            ui.City = CStr(row("City"))
        End If
        If Not row("Gender") Is DBNull.Value Then
            ui.Gender = CInt(row("Gender"))
        End If
        If Not row("RegistrationID") Is DBNull.Value Then
            ui.RegistrationID = CStr(row("RegistrationID"))
        End If
        If Not row("Birthday") Is DBNull.Value Then
            ui.Birthday = CStr(row("Birthday"))
        End If
        If Not row("PlayerNumber") Is DBNull.Value Then
            ui.PlayerNumber = CStr(row("PlayerNumber"))
        End If
        If Not row("NickName") Is DBNull.Value Then
            ui.NickName = CStr(row("NickName"))
        End If
        If Not row("State") Is DBNull.Value Then
            ui.State = CStr(row("State"))
        End If
        If Not row("Zip") Is DBNull.Value Then
            ui.Zip = CStr(row("Zip"))
        End If
        If Not row("PhoneNumber") Is DBNull.Value Then
            ui.PhoneNumber = CStr(row("PhoneNumber"))
        End If
        ' The picture is read back through StoredDataBinder, so only a stored Bitmap resolves. Any
        ' other type or unreadable bytes leave PhotoImage unset instead of failing the whole row.
        If Not row("PhotoImage") Is DBNull.Value Then
            ' As in FillGroupFromRow, the cast to Byte() is outside the Try, so only
            ' deserialization failures are absorbed.
            Dim bytes As Byte() = CType(row("PhotoImage"), Byte())

            Dim stm As New MemoryStream(bytes, 0, bytes.Length)
            Dim pic As Image

            Try
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                bf.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple
                bf.Binder = New StoredDataBinder
                pic = CType(bf.Deserialize(stm), Image)
                ui.PhotoImage = pic
            Catch
                pic = Nothing
            End Try
        End If
        If Not row("Groups") Is DBNull.Value Then
            ' The array is taken as stored, so its length is whatever the column holds.
            ' GetAllUsersInGroup and RemoveGroupFromUsers need at least 50 bytes.
            ui.Groups = CType(row("Groups"), Byte())
        End If
        If Not row("Description") Is DBNull.Value Then
            ui.Description = CStr(row("Description"))
        End If
        If Not row("Email_Address") Is DBNull.Value Then
            ui.Email_Address = CStr(row("Email_Address"))
        End If
        If Not row("Text_Send") Is DBNull.Value Then
            ui.Text_Send = CBool(row("Text_Send"))
        End If
        If Not row("CellPhoneNumber") Is DBNull.Value Then
            ui.CellPhoneNumber = CStr(row("CellPhoneNumber"))
        End If
        If Not row("CellProvider") Is DBNull.Value Then
            ui.CellProvider = CStr(row("CellProvider"))
        End If
        If Not row("Contact1ID") Is DBNull.Value Then
            ui.Contact1ID = CStr(row("Contact1ID"))
        End If
        If Not row("Contact2ID") Is DBNull.Value Then
            ui.Contact2ID = CStr(row("Contact2ID"))
        End If
        If Not row("Contact3Name") Is DBNull.Value Then
            ui.Contact3Name = CStr(row("Contact3Name"))
        End If
        If Not row("Contact3Phone") Is DBNull.Value Then
            ui.Contact3Phone = CStr(row("Contact3Phone"))
        End If
        If Not row("IndexID") Is DBNull.Value Then
            ' IndexID is the key ModUser and DelUser match on. A record must pass through here,
            ' not through GetAllUsersMini, before it can be saved or deleted.
            ui.InxID = CStr(row("IndexID"))
        End If
        If Not row("Field1") Is DBNull.Value Then
            ui.Field1 = CStr(row("Field1"))
        End If
        If Not row("Field2") Is DBNull.Value Then
            ui.Field2 = CStr(row("Field2"))
        End If
        If Not row("Field3") Is DBNull.Value Then
            ui.Field3 = CStr(row("Field3"))
        End If
        If Not row("Field4") Is DBNull.Value Then
            ui.Field4 = CStr(row("Field4"))
        End If
        If Not row("Field5") Is DBNull.Value Then
            ui.Field5 = CStr(row("Field5"))
        End If

        Return ui
    End Function
    ''' <summary>
    ''' Inserts a new user with a newly generated IndexID. It returns rows affected, or -1 on an
    ''' OleDbException. USER_INFO is a reference type here, so the key written to user.InxID is
    ''' visible in the caller's object afterwards.
    ''' </summary>
    Public Function AddUser(ByVal user As USER_INFO) As Integer
        Dim Pic() As Byte = New Byte() {0}
        Dim CMD As OleDbCommand
        Dim STR As String
        Dim size_of_d As Integer

        size_of_d = 0
        ' The column list names 35 columns. The parameters below are added in that same order
        ' because OLE DB binds them by position.
        STR = "Insert into UsersTbl (Status,Type,FirstName,MiddleName,LastName,Sufix,Address1,City,State,Zip,PhoneNumber,PhotoImage,Groups,Description,Email_Send,Email_Address,Text_Send,CellPhoneNumber,Contact1ID,IndexID,NickName,PlayerNumber,Field1,Field2,Field3,Field4,Field5,CellProvider,Address2,Gender,RegistrationID,Birthday,Contact2ID,Contact3Name,Contact3Phone) VALUES (@P1,@P2,@P3,@P4,@P5,@P6,@P7,@P8,@P9,@P10,@P11,@P12,@P13,@P14,@P15,@P16,@P17,@P18,@P19,@P20,@P21,@P22,@P23,@P24,@P25,@P26,@P27,@P28,P29,P30,P31,P32,P33,P34,P35)"

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        ' The photo is serialized before the lock is taken. A Serialize failure therefore leaves
        ' the method before any key is assigned or any row is written.
        If Not user.PhotoImage Is Nothing Then
            Dim OS As Stream
            Dim BF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            OS = New MemoryStream()
            BF.Serialize(OS, user.PhotoImage)
            Pic = CType(OS, MemoryStream).GetBuffer()
            size_of_d = OS.Position
        End If
        SyncLock MutxLockIt
            ' The new key is the current tick count as text, a string of about 18 digits that fits
            ' the 50-character IndexID parameter. It is read inside the lock, so adds from threads
            ' of this process take it one at a time.
            user.InxID = Now.Ticks.ToString
            g_exceptionwarning = STR

            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                ' Status is inserted as the caller set it. Only ModUser forces its value.
                CMD.Parameters.Add("@P1", OleDbType.Integer).Value = user.Status
                CMD.Parameters.Add("@P2", OleDbType.VarChar).Value = user.uType
                CMD.Parameters.Add("@P3", OleDbType.VarChar, 20).Value = user.Name.FirstName
                CMD.Parameters.Add("@P4", OleDbType.VarChar, 20).Value = user.Name.MiddleName
                CMD.Parameters.Add("@P5", OleDbType.VarChar, 50).Value = user.Name.LastName
                CMD.Parameters.Add("@P6", OleDbType.VarChar, 50).Value = user.Name.Sufix
                CMD.Parameters.Add("@P7", OleDbType.VarChar, 50).Value = user.Address1
                CMD.Parameters.Add("@P8", OleDbType.VarChar, 50).Value = user.City
                CMD.Parameters.Add("@P9", OleDbType.VarChar, 50).Value = user.State
                CMD.Parameters.Add("@P10", OleDbType.VarChar, 50).Value = user.Zip
                CMD.Parameters.Add("@P11", OleDbType.VarChar, 50).Value = user.PhoneNumber
                CMD.Parameters.Add("@P12", OleDbType.Binary, size_of_d).Value = Pic
                ' Groups is bound as up to 50 bytes, and membership checks read bytes 0 to 49.
                CMD.Parameters.Add("@P13", OleDbType.Binary, 50).Value = user.Groups
                CMD.Parameters.Add("@P14", OleDbType.VarChar, 200).Value = user.Description
                CMD.Parameters.Add("@P15", OleDbType.Boolean).Value = user.Email_Send_OLD
                CMD.Parameters.Add("@P16", OleDbType.VarChar, 50).Value = user.Email_Address
                CMD.Parameters.Add("@P17", OleDbType.Boolean).Value = user.Text_Send
                CMD.Parameters.Add("@P18", OleDbType.VarChar, 50).Value = user.CellPhoneNumber
                CMD.Parameters.Add("@P19", OleDbType.VarChar, 50).Value = user.Contact1ID
                CMD.Parameters.Add("@P20", OleDbType.VarChar, 50).Value = user.InxID
                CMD.Parameters.Add("@P21", OleDbType.VarChar, 50).Value = user.NickName
                CMD.Parameters.Add("@P22", OleDbType.VarChar, 50).Value = user.PlayerNumber
                CMD.Parameters.Add("@P23", OleDbType.VarChar, 50).Value = user.Field1
                CMD.Parameters.Add("@P24", OleDbType.VarChar, 50).Value = user.Field2
                CMD.Parameters.Add("@P25", OleDbType.VarChar, 50).Value = user.Field3
                CMD.Parameters.Add("@P26", OleDbType.VarChar, 50).Value = user.Field4
                CMD.Parameters.Add("@P27", OleDbType.VarChar, 50).Value = user.Field5
                CMD.Parameters.Add("@P28", OleDbType.VarChar, 50).Value = user.CellProvider
                CMD.Parameters.Add("@P29", OleDbType.VarChar, 50).Value = user.Address2
                CMD.Parameters.Add("@P30", OleDbType.Integer).Value = user.Gender
                CMD.Parameters.Add("@P31", OleDbType.VarChar, 50).Value = user.RegistrationID
                CMD.Parameters.Add("@P32", OleDbType.VarChar, 50).Value = user.Birthday
                CMD.Parameters.Add("@P33", OleDbType.VarChar, 50).Value = user.Contact2ID
                CMD.Parameters.Add("@P34", OleDbType.VarChar, 50).Value = user.Contact3Name
                CMD.Parameters.Add("@P35", OleDbType.VarChar, 50).Value = user.Contact3Phone
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                AddUser = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "EntryNew(UsersTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                AddUser = -1
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Rewrites every stored column of the row whose IndexID equals user.InxID. It returns rows
    ''' affected: 0 when no row has that key, -1 on an OleDbException. user is a reference type, so
    ''' the Status change below is visible to the caller too.
    ''' </summary>
    Public Function ModUser(ByVal user As USER_INFO) As Integer
        Dim Pic() As Byte = New Byte() {0}
        Dim CMD As OleDbCommand
        Dim STR As String
        Dim size_of_d As Integer

        size_of_d = 0
        ' OLE DB binds parameters by position, not by name. The "?" placeholders take the
        ' Parameters collection in the order added, so each Add below must follow the order of
        ' this SET list, with IndexID added last for the WHERE.
        STR = "Update UsersTbl Set Status = ?, Type = ?, FirstName = ?, MiddleName = ?, LastName = ?, Sufix = ?, Address1 = ?, City = ?, State = ?, Zip = ?, PhoneNumber = ?, PhotoImage = ?, Groups = ?, Description = ?, Email_Send = ?, Email_Address = ?, Text_Send = ?, CellPhoneNumber = ?, Contact1ID = ?, NickName = ?, PlayerNumber = ?, Field1 = ?, Field2 = ?, Field3 = ?, Field4 = ?, Field5 = ?, CellProvider = ?, Address2 = ?, Gender = ?, RegistrationID = ?, Birthday = ?, Contact2ID = ?, Contact3Name = ?, Contact3Phone = ? WHERE IndexID = ? "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        ' Status is always set to MODUSER before saving, whatever the caller passed.
        user.Status = USER_STATUS.MODUSER

        If Not user.PhotoImage Is Nothing Then
            Dim OS As Stream
            Dim BF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            OS = New MemoryStream
            ' If serializing the picture fails, the one-byte placeholder is bound instead, so the
            ' stored picture is replaced.
            Try
                BF.Serialize(OS, user.PhotoImage)
                Pic = CType(OS, MemoryStream).GetBuffer()
                size_of_d = OS.Position
            Catch
            End Try
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@Status", OleDbType.Integer).Value = user.Status
                CMD.Parameters.Add("@Type", OleDbType.VarChar, 50).Value = user.uType
                CMD.Parameters.Add("@FirstName", OleDbType.VarChar, 50).Value = user.Name.FirstName
                CMD.Parameters.Add("@MiddleName", OleDbType.VarChar, 50).Value = user.Name.MiddleName
                CMD.Parameters.Add("@LastName", OleDbType.VarChar, 50).Value = user.Name.LastName
                CMD.Parameters.Add("@Sufix", OleDbType.VarChar, 50).Value = user.Name.Sufix
                CMD.Parameters.Add("@Address1", OleDbType.VarChar, 50).Value = user.Address1
                CMD.Parameters.Add("@City", OleDbType.VarChar, 50).Value = user.City
                CMD.Parameters.Add("@State", OleDbType.VarChar, 50).Value = user.State
                CMD.Parameters.Add("@Zip", OleDbType.VarChar, 50).Value = user.Zip
                CMD.Parameters.Add("@PhoneNumber", OleDbType.VarChar, 50).Value = user.PhoneNumber
                ' When the picture is absent or could not be serialized, size_of_d stays 0 and the
                ' one-byte placeholder is bound in its place.
                CMD.Parameters.Add("@PhotoImage", OleDbType.Binary, size_of_d).Value = Pic
                CMD.Parameters.Add("@Groups", OleDbType.Binary, 50).Value = user.Groups
                CMD.Parameters.Add("@Description", OleDbType.VarChar, 200).Value = user.Description
                CMD.Parameters.Add("@Email_Send", OleDbType.Boolean).Value = user.Email_Send_OLD
                CMD.Parameters.Add("@Email_Address", OleDbType.VarChar, 50).Value = user.Email_Address
                CMD.Parameters.Add("@Text_Send", OleDbType.Boolean).Value = user.Text_Send
                CMD.Parameters.Add("@CellPhoneNumber", OleDbType.VarChar, 50).Value = user.CellPhoneNumber
                CMD.Parameters.Add("@ContactInfo", OleDbType.VarChar, 50).Value = user.Contact1ID
                CMD.Parameters.Add("@NickName", OleDbType.VarChar, 50).Value = user.NickName
                CMD.Parameters.Add("@PlayerNumber", OleDbType.VarChar, 50).Value = user.PlayerNumber
                CMD.Parameters.Add("@Field1", OleDbType.VarChar, 50).Value = user.Field1
                CMD.Parameters.Add("@Field2", OleDbType.VarChar, 50).Value = user.Field2
                CMD.Parameters.Add("@Field3", OleDbType.VarChar, 50).Value = user.Field3
                CMD.Parameters.Add("@Field4", OleDbType.VarChar, 50).Value = user.Field4
                CMD.Parameters.Add("@Field5", OleDbType.VarChar, 50).Value = user.Field5
                CMD.Parameters.Add("@CellProvider", OleDbType.VarChar, 50).Value = user.CellProvider
                CMD.Parameters.Add("@Address2", OleDbType.VarChar, 50).Value = user.Address2
                CMD.Parameters.Add("@Gender", OleDbType.Integer).Value = user.Gender
                CMD.Parameters.Add("@RegistrationID", OleDbType.VarChar, 50).Value = user.RegistrationID
                CMD.Parameters.Add("@Birthday", OleDbType.VarChar, 50).Value = user.Birthday
                CMD.Parameters.Add("@Contact2ID", OleDbType.VarChar, 50).Value = user.Contact2ID
                CMD.Parameters.Add("@Contact3Name", OleDbType.VarChar, 50).Value = user.Contact3Name
                CMD.Parameters.Add("@Contact3Phone", OleDbType.VarChar, 50).Value = user.Contact3Phone
                ' IndexID appears only in the WHERE clause and never in the SET list, so a user's
                ' key does not change after AddUser creates it.
                CMD.Parameters.Add("@IndexID", OleDbType.VarChar, 50).Value = user.InxID
                CMD.Connection = DbConn
                ModUser = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "ModUser: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                ModUser = -1
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' GetUser parses the name and needs exactly one match; otherwise -1 is returned and nothing is
    ''' deleted.
    ''' </summary>
    Public Function DelUser(ByVal name As String) As Integer
        Dim user As USER_INFO

        user = GetUser(name)
        If user Is Nothing Then
            Return -1
        End If
        Return DelUser(user)
    End Function
    ''' <summary>
    ''' Deletes the row whose IndexID equals user.InxID. It returns rows removed, 0 when none
    ''' matched, or -1 on any exception. Only InxID is read from user.
    ''' </summary>
    Public Function DelUser(ByVal user As USER_INFO) As Integer
        Dim CMD As OleDbCommand
        Dim strd As String

        strd = "DELETE from UsersTbl WHERE IndexID = @INDEX "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = strd

            Try
                DbConn.Open()
                CMD = New OleDbCommand(strd, DbConn)
                ' The parameter name differs from "@INDEX" in the statement, but binding is by
                ' position, so the single value still fills it.
                CMD.Parameters.Add("@IndexID", OleDbType.VarChar, 50).Value = user.InxID
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                DelUser = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As Exception
                g_exceptionmessage = "DelUser(UserTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                DelUser = -1
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Users come first as "U-" plus last name, then groups as "G-" plus group name. Any failure is
    ''' swallowed, and the entries gathered so far are returned.
    ''' </summary>
    Public Function GetUserList() As ArrayList
        Dim thelist As New ArrayList

        Try
            Dim glist As GROUP_INFO()
            Dim G As GROUP_INFO
            Dim u As USER_INFO
            Dim ulist As USER_INFO()

            ' GetAllUsers shows a message box on a database error, so this call can show one too
            ' before continuing with the groups.
            ulist = GetAllUsers()

            If Not ulist Is Nothing AndAlso ulist.Length > 0 Then
                For Each u In ulist
                    thelist.Add("U-" + u.Name.LastName)
                Next
            End If
            glist = GetAllGroups()
            If Not glist Is Nothing AndAlso glist.Length > 0 Then
                For Each G In glist
                    thelist.Add("G-" + G.Name)
                Next
            End If
        Catch ex As Exception

        End Try
        Return thelist
    End Function

#End Region

#Region "Option Functions"
    ''' <summary>
    ''' Finds the single option row with this Category and the lower-cased Parm1. It returns Nothing
    ''' when zero or several rows match or on an OleDbException. Example: Parm1 "Red" is compared as
    ''' "red". Category is compared as given.
    ''' </summary>
    Public Function FindOption(ByRef Category As String, ByRef Parm1 As String) As OPTION_INFO
        Dim GetStr As String
        Dim option_info As OPTION_INFO
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from OptionsTbl WHERE Category = @CAT and Parm1 = @NAME"
        option_info = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@CAT", OleDbType.VarChar, 50).Value = Category
                ' The input is lower-cased before comparing. ToLower returns a new string, so the
                ' caller's Parm1 is not changed.
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = Parm1.ToLower()
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "OptionsTbl")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count = 1 Then
                    Dim du As System.Data.DataRow
                    option_info = New OPTION_INFO
                    du = SQL_Table.Rows(0)
                    ' Each column is cast straight from the row, so a null in any of them throws
                    ' InvalidCastException, which is not caught here.
                    option_info.Category = CType(du("Category"), String)
                    option_info.Type = CType(du("Type"), String)
                    option_info.Parm1 = CType(du("Parm1"), String)
                    option_info.Description = CType(du("Description"), String)
                End If

            Catch ex As OleDbException
                g_exceptionmessage = "GetAllOptions: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return option_info
    End Function
    ''' <summary>
    ''' Returns every option row in the category, in the order the provider gives them since no
    ''' ORDER BY is used. It returns Nothing when there are none. An OleDbException is recorded and
    ''' also yields Nothing, because Fill fails before the loop.
    ''' </summary>
    Public Function GetAllOptions(ByVal name As String) As OPTION_INFO()
        Dim GetStr As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from OptionsTbl Where Category = @NAME"
        Dim option_info As OPTION_INFO() = Nothing
        a = 0

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = name
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "OptionsTbl")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count > 0 Then
                    For Each du As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If option_info Is Nothing Then
                            ReDim Preserve option_info(0)
                        Else
                            a = option_info.Length
                            ReDim Preserve option_info(a)
                        End If
                        option_info(a) = New OPTION_INFO
                        ' Every listed column must be non-null, as in FindOption.
                        option_info(a).Category = CType(du("Category"), String)
                        option_info(a).Type = CType(du("Type"), String)
                        option_info(a).Parm1 = CType(du("Parm1"), String)
                        option_info(a).Description = CType(du("Description"), String)
                    Next
                End If


            Catch ex As OleDbException
                g_exceptionmessage = "GetOptions: " + ex.Message

            End Try
        End SyncLock
        Return option_info
    End Function
    ''' <summary>
    ''' Integer overload. GetOption("Sport", 3) looks for Parm1 "3". An Integer argument selects
    ''' this overload, and a String argument selects the Type-matching overload below. It returns
    ''' Nothing for zero or several matches or on an error.
    ''' </summary>
    Public Function GetOption(ByRef Category As String, ByRef index As Integer) As OPTION_INFO
        Dim GetStr As String
        Dim option_info As OPTION_INFO
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from OptionsTbl WHERE Category = @CAT and Parm1 = @P1"
        option_info = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@CAT", OleDbType.VarChar, 50).Value = Category
                ' The index is matched as text against Parm1, so 3 looks for "3".
                cmd.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = index.ToString()
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "OptionsTbl")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count = 1 Then
                    Dim du As System.Data.DataRow
                    option_info = New OPTION_INFO
                    du = SQL_Table.Rows(0)
                    option_info.Category = CType(du("Category"), String)
                    option_info.Type = CType(du("Type"), String)
                    option_info.Parm1 = CType(du("Parm1"), String)
                    option_info.Description = CType(du("Description"), String)
                End If


            Catch ex As OleDbException
                g_exceptionmessage = "GetAllOptions: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return option_info
    End Function
    ''' <summary>
    ''' Returns the single option with this Category and Type, or Nothing for zero or several
    ''' matches or on an OleDbException.
    ''' </summary>
    Public Function GetOption(ByRef Category As String, ByRef name As String) As OPTION_INFO
        Dim GetStr As String
        Dim option_info As OPTION_INFO
        Dim SQL_Table As DataTable = Nothing
        ' This overload matches on Type, not Parm1.
        GetStr = "SELECT * from OptionsTbl WHERE Category = @CAT and Type = @NAME"
        option_info = Nothing

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@CAT", OleDbType.VarChar, 50).Value = Category
                cmd.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = name
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "OptionsTbl")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count = 1 Then
                    Dim du As System.Data.DataRow
                    option_info = New OPTION_INFO
                    du = SQL_Table.Rows(0)
                    option_info.Category = CType(du("Category"), String)
                    option_info.Type = CType(du("Type"), String)
                    option_info.Parm1 = CType(du("Parm1"), String)
                    option_info.Description = CType(du("Description"), String)
                End If


            Catch ex As OleDbException
                g_exceptionmessage = "GetAllOptions: " + ex.Message
                Return Nothing
            End Try
        End SyncLock
        Return option_info
    End Function

    ''' <summary>
    ''' Inserts one option row exactly as given and returns rows affected, or -1 on an
    ''' OleDbException. Nothing here checks for an existing row with the same Category and Type, and
    ''' Parm1 is not lower-cased the way FindOption lower-cases its input.
    ''' </summary>
    Public Function AddOption(ByVal op As OPTION_INFO) As Integer
        Dim CMD As OleDbCommand
        Dim STR As String
        STR = "Insert into OptionsTbl (Category,Type,Parm1,Description) VALUES (@P1,@P2,@P3,@P4) "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = op.Category
                CMD.Parameters.Add("@P2", OleDbType.VarChar, 50).Value = op.Type
                CMD.Parameters.Add("@P3", OleDbType.VarChar, 50).Value = op.Parm1
                CMD.Parameters.Add("@P4", OleDbType.VarChar, 200).Value = op.Description
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                AddOption = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "AddOption(OptionsTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                AddOption = -1
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Example: ModOption("Alerts", "Email", op) with op.Type "Text" moves that row to Type "Text"
    ''' and rewrites its other fields. It returns rows changed: 0 when no row had that Category and
    ''' Type, -1 on an OleDbException.
    ''' </summary>
    Public Function ModOption(ByRef Category As String, ByRef OName As String, ByVal op As OPTION_INFO) As Integer
        Dim CMD As OleDbCommand
        Dim STR As String

        ' The row is found by its current Category and Type, and op may change both. @CAT and
        ' @NAME must be added after @P1 to @P4, because binding is by position.
        STR = "Update OptionsTbl Set Category = @P1, Type = @P2, Parm1 = @P3, Description = @P4 WHERE Category = @CAT and type = @NAME "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = op.Category
                CMD.Parameters.Add("@P2", OleDbType.VarChar, 50).Value = op.Type
                CMD.Parameters.Add("@P3", OleDbType.VarChar, 50).Value = op.Parm1
                CMD.Parameters.Add("@P4", OleDbType.VarChar, 200).Value = op.Description
                CMD.Parameters.Add("@CAT", OleDbType.VarChar, 50).Value = Category
                CMD.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = OName
                CMD.Connection = DbConn
                ModOption = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "ModOption: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                ModOption = -1
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the number of rows removed, 0 when none matched, or -1 on any exception, since this
    ''' Catch takes every exception type.
    ''' </summary>
    Public Function DelOption(ByVal Category As String, ByVal Name As String) As Integer
        Dim CMD As OleDbCommand
        Dim strd As String
        ' Deletes by Category and Type, the same key ModOption uses; every row with that pair is
        ' removed.
        strd = "DELETE from OptionsTbl WHERE Category = @CAT and type = @NAME "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = strd
            Try
                DbConn.Open()
                CMD = New OleDbCommand(strd, DbConn)
                CMD.Parameters.Add("@CAT", OleDbType.VarChar, 50).Value = Category
                CMD.Parameters.Add("@NAME", OleDbType.VarChar, 50).Value = Name
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                DelOption = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As Exception
                g_exceptionmessage = "DelOption(OptionsTbl): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                DelOption = -1
            End Try
        End SyncLock
    End Function

#End Region

#Region "MailMessage Functions"
    'This will check for new mail - WOULD NORMALY SEND THIS MESSAGE
    Public Function GetNewMailMessages() As MAILMESSAGE_DB()
        Dim GetStr As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        ' Only messages marked SENDMSG with direction SENDING are returned. The result is Nothing
        ' when none match or when there is no connection.
        GetStr = "SELECT * from MailMessage WHERE Status = @STAT and Direction = @DIR"
        Dim emaillist As MAILMESSAGE_DB() = Nothing
        a = 0
        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        ' CheckDataBase returns before creating a connection when m_Opt is Nothing, which leaves
        ' DbConn Nothing here.
        If DbConn Is Nothing Then
            Return Nothing
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                ' The enum values are bound as integers, the same form AddNewMailMessage stores
                ' for Stat and Dir.
                cmd.Parameters.Add("@STAT", OleDbType.Integer).Value = EMAIL_STATUS.SENDMSG
                cmd.Parameters.Add("@DIR", OleDbType.Integer).Value = EMAIL_DIRECTION.SENDING
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "MailMessage")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count > 0 Then
                    For Each du As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If emaillist Is Nothing Then
                            ReDim Preserve emaillist(0)
                        Else
                            a = emaillist.Length
                            ReDim Preserve emaillist(a)
                        End If
                        emaillist(a) = FillMailMessageFromRow(du)
                    Next
                End If

            Catch ex As OleDbException
                g_exceptionmessage = "GetNewMailMessages: " + ex.Message
            End Try
        End SyncLock
        Return emaillist
    End Function

    ''' <summary>
    ''' Returns the message with this IndexID, or Nothing when none exists, when no connection could
    ''' be built, or after an OleDbException, whose text is recorded.
    ''' </summary>
    Public Function GetMailMessage(ByRef indexid As String) As MAILMESSAGE_DB
        Dim GetStr As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from MailMessage WHERE IndexID = @NUMBER"
        Dim email As MAILMESSAGE_DB = Nothing
        a = 0
        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        If DbConn Is Nothing Then
            Return Nothing
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr
            Try

                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.Parameters.Add("@NUMBER", OleDbType.VarChar, 50).Value = indexid
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "MailMessage")
                SQL_Table = ds.Tables(0)

                ' If several rows share the IndexID, the first one is used.
                If SQL_Table.Rows.Count > 0 Then
                    email = FillMailMessageFromRow(SQL_Table.Rows(0))
                End If

            Catch ex As OleDbException
                g_exceptionmessage = "GetAllMailMessages: " + ex.Message
            End Try
        End SyncLock
        Return email
    End Function
    ''' <summary>
    ''' Returns every stored message in IndexID order, or Nothing when the table is empty, when no
    ''' connection exists, or after an error.
    ''' </summary>
    Public Function GetAllMailMessages() As MAILMESSAGE_DB()
        Dim GetStr As String
        Dim a As Integer
        Dim SQL_Table As DataTable = Nothing
        GetStr = "SELECT * from MailMessage ORDER BY IndexID ASC"
        Dim emaillist As MAILMESSAGE_DB() = Nothing
        a = 0
        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        If DbConn Is Nothing Then
            Return Nothing
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = GetStr

            Try
                Dim ds As DataSet
                Dim dataAdapter As OleDbDataAdapter
                Dim cmd As OleDbCommand

                ds = New DataSet
                cmd = New OleDbCommand(GetStr, DbConn)
                cmd.CommandTimeout = 30
                dataAdapter = New OleDbDataAdapter
                dataAdapter.SelectCommand = cmd
                dataAdapter.Fill(ds, "MailMessage")
                SQL_Table = ds.Tables(0)

                If SQL_Table.Rows.Count > 0 Then
                    For Each du As System.Data.DataRow In SQL_Table.Rows
                        a = 0
                        If emaillist Is Nothing Then
                            ReDim Preserve emaillist(0)
                        Else
                            a = emaillist.Length
                            ReDim Preserve emaillist(a)
                        End If
                        emaillist(a) = FillMailMessageFromRow(du)
                    Next
                End If

            Catch ex As OleDbException
                g_exceptionmessage = "GetAllMailMessages: " + ex.Message
            End Try
        End SyncLock
        Return emaillist

    End Function
    ''' <summary>
    ''' Null columns keep the MAILMESSAGE_DB defaults.
    ''' </summary>
    Private Function FillMailMessageFromRow(ByRef row As DataRow) As MAILMESSAGE_DB
        Dim mail As MAILMESSAGE_DB

        mail = New MAILMESSAGE_DB
        If Not row("IndexID") Is DBNull.Value Then
            mail.IndexID = CType(row("IndexID"), String)
        End If
        If Not row("Status") Is DBNull.Value Then
            ' CType keeps whatever integer is stored, even one that matches no named EMAIL_STATUS
            ' or EMAIL_DIRECTION value.
            mail.Stat = CType(row("Status"), EMAIL_STATUS)
        End If
        If Not row("Direction") Is DBNull.Value Then
            mail.Dir = CType(row("Direction"), EMAIL_DIRECTION)
        End If
        If Not row("RetryCnt") Is DBNull.Value Then
            mail.RetryCnt = CType(row("RetryCnt"), Integer)
        End If
        If Not row("FromAddr") Is DBNull.Value Then
            mail.FromAddr = CType(row("FromAddr"), String)
        End If
        If Not row("ToAddr") Is DBNull.Value Then
            mail.ToAddr = CType(row("ToAddr"), String)
        End If
        If Not row("EmailMessage") Is DBNull.Value Then
            ' The cast to Byte() is outside the Try, so a non-binary EmailMessage value throws out
            ' of this method.
            Dim bytes As Byte() = CType(row("EmailMessage"), Byte())
            Dim stm As New MemoryStream(bytes, 0, bytes.Length)

            ' The message body is set only if it deserializes as a String; otherwise RawEmail
            ' keeps its default.
            Try
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                bf.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple
                bf.Binder = New StoredDataBinder
                mail.RawEmail = CType(bf.Deserialize(stm), String)
            Catch
            End Try
        End If

        Return mail
    End Function
    ''' <summary>
    ''' Inserts one message row and returns rows affected, or -1 on any exception. The body is
    ''' serialized before the lock is taken. mailmsg's Stat may be changed to MSGERROR before the
    ''' insert when serialization fails.
    ''' </summary>
    Public Function AddNewMailMessage(ByVal mailmsg As MAILMESSAGE_DB) As Integer
        Dim Pic() As Byte = New Byte() {0}
        Dim CMD As OleDbCommand
        Dim STR As String
        Dim size_of_d As Integer

        size_of_d = 0
        Try
            STR = "Insert into MailMessage (IndexID,Status,Direction,EmailMessage,RetryCnt,FromAddr,ToAddr) VALUES (@P1,@P2,@P3,@P4,@P5,@P6,@P7) "

            If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
                DbConn = Nothing
            End If
            If DbConn Is Nothing Then
                CheckDataBase()
            End If
            Try
                If Not mailmsg.RawEmail Is Nothing Then
                    Dim OS As Stream
                    Dim BF As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

                    OS = New MemoryStream
                    BF.Serialize(OS, mailmsg.RawEmail)
                    Pic = CType(OS, MemoryStream).GetBuffer()
                    size_of_d = OS.Position
                End If
            Catch ex As Exception
                ' A body that cannot be serialized still produces a row. It is marked MSGERROR and
                ' holds the one-byte placeholder instead of the body.
                mailmsg.Stat = EMAIL_STATUS.MSGERROR
            End Try

            ' The outer Try also catches exceptions raised outside the inner one, such as from
            ' SyncLock itself. It records them with the shorter "AddMailMessage: " prefix.
            SyncLock MutxLockIt
                g_exceptionwarning = STR
                Try
                    DbConn.Open()
                    CMD = New OleDbCommand(STR, DbConn)
                    ' IndexID comes from the caller; unlike AddUser, nothing here generates it.
                    CMD.Parameters.Add("@P1", OleDbType.VarChar, 50).Value = mailmsg.IndexID
                    CMD.Parameters.Add("@P2", OleDbType.Integer).Value = mailmsg.Stat
                    CMD.Parameters.Add("@P3", OleDbType.Integer).Value = mailmsg.Dir
                    CMD.Parameters.Add("@P4", OleDbType.Binary, size_of_d).Value = Pic
                    CMD.Parameters.Add("@P5", OleDbType.Integer).Value = mailmsg.RetryCnt
                    CMD.Parameters.Add("@P6", OleDbType.VarChar, 50).Value = mailmsg.FromAddr
                    CMD.Parameters.Add("@P7", OleDbType.VarChar, 50).Value = mailmsg.ToAddr
                    CMD.Connection = DbConn
                    CMD.CommandTimeout = 30
                    AddNewMailMessage = CMD.ExecuteNonQuery()
                    DbConn.Close()
                Catch ex As Exception
                    g_exceptionmessage = "AddMailMessage(GroupsTbl): " + ex.Message
                    If DbConn.State <> ConnectionState.Closed Then
                        DbConn.Close()
                    End If
                    AddNewMailMessage = -1
                End Try
            End SyncLock
        Catch ex As Exception
            g_exceptionmessage = "AddMailMessage: " + ex.Message
            If DbConn.State <> ConnectionState.Closed Then
                DbConn.Close()
            End If
            AddNewMailMessage = -1

        End Try
    End Function
    ''' <summary>
    ''' Returns rows changed: 0 when no message has this IndexID, -1 on an OleDbException.
    ''' </summary>
    Public Function UpdateMailMessage(ByVal mailmsg As MAILMESSAGE_DB) As Integer
        Dim CMD As OleDbCommand
        Dim STR As String
        ' Only status, direction and retry count change; the body and addresses written by
        ' AddNewMailMessage stay as they were. Parameters are added in the placeholder order @P2,
        ' @P3, @P4, @NUMBER, because binding is by position.
        STR = "Update MailMessage Set Status = @P2, Direction = @P3, RetryCnt = @P4 WHERE IndexID = @NUMBER "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If

        SyncLock MutxLockIt
            g_exceptionwarning = STR
            Try
                DbConn.Open()
                CMD = New OleDbCommand(STR, DbConn)
                CMD.Parameters.Add("@P2", OleDbType.Integer).Value = mailmsg.Stat
                CMD.Parameters.Add("@P3", OleDbType.Integer).Value = mailmsg.Dir
                CMD.Parameters.Add("@P4", OleDbType.Integer).Value = mailmsg.RetryCnt
                CMD.Parameters.Add("@NUMBER", OleDbType.VarChar, 50).Value = mailmsg.IndexID
                CMD.Connection = DbConn
                UpdateMailMessage = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As OleDbException
                g_exceptionmessage = "ModMailMessage: " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                UpdateMailMessage = -1
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Deletes the stored messages older than DayCnt days. IndexID is the time the message was
    ''' made (MAILMESSAGE_DB.New), so it compares as text in time order.
    ''' </summary>
    Public Function DelAlertMessageFromDate(ByRef DayCnt As Integer) As Integer
        ' Returns rows removed, or -1 on any exception.
        Dim CMD As OleDbCommand
        Dim strd As String
        strd = "DELETE from MailMessage WHERE IndexID < @INDEX "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = strd
            Try
                DbConn.Open()
                CMD = New OleDbCommand(strd, DbConn)
                ' "D19" pads the tick count with leading zeros to 19 digits. DayCnt 30 puts the
                ' cutoff thirty days before now. DayCnt 0 puts it at now. A negative DayCnt moves
                ' it into the future, so more rows fall below it.
                CMD.Parameters.Add("@INDEX", OleDbType.VarChar, 50).Value = Now.AddDays(-DayCnt).Ticks.ToString("D19")
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                DelAlertMessageFromDate = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As Exception
                g_exceptionmessage = "DelAlertMessageFromDate(): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                DelAlertMessageFromDate = -1
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Deletes the message whose IndexID equals index exactly. It returns rows removed, 0 when none
    ''' matched, or -1 on any exception.
    ''' </summary>
    Public Function DelMailMessage(ByVal index As String) As Integer
        Dim CMD As OleDbCommand
        Dim strd As String
        strd = "DELETE from MailMessage WHERE IndexID = @INDEX "

        If Not DbConn Is Nothing AndAlso DbConn.ConnectionString = "" Then
            DbConn = Nothing
        End If
        If DbConn Is Nothing Then
            CheckDataBase()
        End If
        SyncLock MutxLockIt
            g_exceptionwarning = strd
            Try
                DbConn.Open()
                CMD = New OleDbCommand(strd, DbConn)
                CMD.Parameters.Add("@INDEX", OleDbType.VarChar, 50).Value = index
                CMD.Connection = DbConn
                CMD.CommandTimeout = 30
                DelMailMessage = CMD.ExecuteNonQuery()
                DbConn.Close()
            Catch ex As Exception
                g_exceptionmessage = "DelMailMessage(): " + ex.Message
                If DbConn.State <> ConnectionState.Closed Then
                    DbConn.Close()
                End If
                DelMailMessage = -1
            End Try
        End SyncLock
    End Function
#Region "Mod Function"
#End Region
#End Region

    ' Only lets stored pictures and message text be read back from the database.
    Private Class StoredDataBinder
        Inherits SerializationBinder
        ''' <summary>
        ''' BinaryFormatter calls this for each type name it must resolve while reading the stored
        ''' bytes, before any object of that type is created.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Only the type's full name is compared and assemblyName is ignored, so a Bitmap or
            ' String recorded under any assembly name binds to the local type. Every other name
            ' throws, and the callers' Catch blocks treat that as no data.
            If typeName = GetType(Bitmap).FullName Then
                Return GetType(Bitmap)
            End If
            If typeName = GetType(String).FullName Then
                Return GetType(String)
            End If
            ' The message names the rejected type, but callers catch without a variable, so the
            ' text is not kept.
            Throw New SerializationException("Type not allowed: " + typeName)
        End Function
    End Class

End Class
