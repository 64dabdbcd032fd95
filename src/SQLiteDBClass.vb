' Wraps the System.Data.SQLite calls made against one database file (open, reader, non-query,
' scalar, commit and adapter fill) so that an SQLiteException is logged and turned into an update
' of the caller's ByRef retry counter instead of propagating. Every wrapper reads the shared
' DatabaseFilename field, so SetDatabaseFilename must run before SQLiteDatabaseOpen. Each failure
' goes through ProcessSQLiteException, which writes diagnostics and then pauses. The wrapper then
' increments the counter and ends the program when the counter reaches SQLITERETRYCTR, so a caller
' can repeat a call until success sets the counter.
Imports System.Data.SQLite
Imports System.IO

Public Class SQLiteDBClass

    ''' <summary>
    ''' Used only when writing the diagnostics in ProcessSQLiteException itself throws, so the error
    ''' details still reach the user.
    ''' </summary>
    Private ErrorDisplay As New ErrorDisplayClass
    ''' <summary>
    ''' Empty until SetDatabaseFilename is called. Open builds its connection string from it, and
    ''' the other wrappers use it only in log text.
    ''' </summary>
    Private DatabaseFilename As String = ""
    Public Sub SetDatabaseFilename(ByVal inFilename As String)
        DatabaseFilename = inFilename

    End Sub
    Public Sub New()
        ' Stamps the application name and version onto the error display once, so any later error
        ' report carries it.
        ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)
        Return
    End Sub

    ''' <summary>
    ''' Logs one SQLite failure and always ends with about a one-second pause, which spaces out the
    ''' repeated attempts that the retry rule below counts in seconds.
    ''' </summary>
    Public Sub ProcessSQLiteException(ByVal inProcedure As String, ByVal inDatabaseFilename As String, ByVal sqlex As SQLiteException)
        ' The suffix makes every log line name both the calling wrapper and the fact that it was
        ' an SQLite error.
        inProcedure &= " - SQLiteError "

        Try
            WriteToDebugOutputFile(inProcedure & " SQLiteError = " & sqlex.ErrorCode & " " & sqlex.Message & " @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            ' Separates a database file that was deleted or moved from one that exists but cannot
            ' be used.
            If Not File.Exists(inDatabaseFilename) Then
                WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' no longer exists", False)
            End If
            ' Codes 5, 6, 8, 11 and 14 write a specific line and leave through Exit Try, which
            ' skips the repeat at the end. Codes 7, 9, 10 and any unlisted code fall through.
            Select Case sqlex.ErrorCode
                Case Is = 11 'the database file is currently corrupted, unavailable etc.
                    WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' is currently unavailable/corrupted.", False)
                    Exit Try
                Case Is = 14 'the database file could not be opened.  Consider deleting the dbcache file and restarting the program ...
                    WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' can not be opened.", False)
                    Exit Try
                Case Is = 8 'Attempt to write to file that is read-only
                    WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' is currently read-only @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                    Exit Try
                Case Is = 6
                    WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' is currently locked @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                    Exit Try
                Case Is = 5
                    WriteToDebugOutputFile(inProcedure & "Database '" & inDatabaseFilename & "' is currently busy @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                    Exit Try
                Case Is = 7

                Case Is = 9

                Case Is = 10

            End Select
            ' Reached only by codes without an Exit Try, so for those codes the full error line
            ' appears twice in the debug file.
            WriteToDebugOutputFile(inProcedure & " SQLiteError = " & sqlex.ErrorCode & " " & sqlex.Message & " @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
        Catch ex As Exception
            ' Builds pipe-separated name|value pairs for the error display, for example
            ' "sqlex.ErrorCode|5|sqlex.Message|...".
            Dim inValues As String = ""
            inValues = "sqlex.ErrorCode|" & sqlex.ErrorCode
            inValues &= "|sqlex.Message|" & sqlex.Message
            ErrorDisplay.SetErrorMessage(sqlex.Message)
            ErrorDisplay.SetErrorValues(inValues)
            ErrorDisplay.SetOriginatingCode("ProcessSQLiteException")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
        ' DoEvents on both sides of the sleep keeps the UI painting before and after the blocking
        ' one-second wait.
        Application.DoEvents()
        Sleep(1000)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Retry counter rule for all wrappers here: success sets RetryCtr to SQLITERETRYCTR (30),
    ''' failure adds 1, and reaching it on failure ends the program. From 0, that allows 30 failed
    ''' attempts, about 30 seconds.
    ''' </summary>
    Public Sub SQLiteDatabaseOpen(ByVal ProcedureName As String, ByRef RetryCtr As Integer, ByRef Con As SQLiteConnection)

        Try
            ' FailIfMissing=True makes Open throw for an absent file instead of silently creating
            ' a new empty database.
            Con.ConnectionString = "DataSource=" & DatabaseFilename & "; FailIfMissing=True"
            Con.Open()
            ' Any counter above zero on success is logged as a recovery, which includes success
            ' after earlier failed attempts.
            If RetryCtr > 0 Then
                WriteToDebugOutputFile(DatabaseFilename & " found and can be opened @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ProcessSQLiteException(ProcedureName & " - Open", DatabaseFilename, ex)

            ' Counts only failed attempts. The caller sees the connection still closed and decides
            ' whether to call again.
            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Database '" & DatabaseFilename & "' not available")
                End
            End If
        End Try

    End Sub
    ''' <summary>
    ''' On success Reader is replaced through ByRef. On failure it keeps whatever value the caller
    ''' passed in, so the caller must check RetryCtr before reading.
    ''' </summary>
    Public Sub SQLiteDatabaseReader(ByVal ProcedureName As String,
                                    ByVal cmd As SQLiteCommand,
                                    ByRef RetryCtr As Integer,
                                    ByRef Reader As SQLiteDataReader)

        Try
            Reader = cmd.ExecuteReader

            If RetryCtr > 0 Then
                WriteToDebugOutputFile(DatabaseFilename & " found and can now extract data @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ProcessSQLiteException(ProcedureName & " - Reader", DatabaseFilename, ex)

            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Database '" & DatabaseFilename & "' not available")
                End
            End If
        End Try

    End Sub
    Public Sub SQLiteDatabaseExecuteNonQuery(ByVal ProcedureName As String, ByRef RetryCtr As Integer, ByVal cmd As SQLiteCommand)

        Try
            ' Rows-affected count is discarded; only success or failure is reported, through
            ' RetryCtr.
            cmd.ExecuteNonQuery()

            If RetryCtr > 0 Then
                WriteToDebugOutputFile(DatabaseFilename & " found and can now extract data @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ProcessSQLiteException(ProcedureName & " - ExecuteNonQuery", DatabaseFilename, ex)

            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Database '" & DatabaseFilename & "' not available")
                End
            End If
        End Try

    End Sub
    Public Sub SQLiteDatabaseCommit(ByVal ProcedureName As String, ByRef RetryCtr As Integer, Trans As SQLiteTransaction)

        Try
            ' On failure the transaction is left as it was, with no rollback here, so the caller
            ' can try Commit again.
            Trans.Commit()
            If RetryCtr > 0 Then
                WriteToDebugOutputFile("Can now commit data to '" & DatabaseFilename & ". @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ProcessSQLiteException(ProcedureName & " - Commit", DatabaseFilename, ex)

            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Unable to commit data to '" & DatabaseFilename & "'.")
                End
            End If
        End Try

    End Sub
    Public Sub SQLiteDatabaseExecuteScalar(ByVal ProcedureName As String,
                                           ByRef RetryCtr As Integer,
                                           ByVal cmd As SQLiteCommand,
                                           ByRef outValue As String)

        Try
            ' DBNull becomes an empty string, and other results are converted with CStr. For
            ' example, a COUNT of 3 comes back as "3".
            Dim TempResultObject As Object = cmd.ExecuteScalar
            If TempResultObject Is DBNull.Value Then
                outValue = ""
            Else
                outValue = CStr(TempResultObject)
            End If

            ' Recovery logging here is gated by DebugSQLiteErrors and serialized with the
            ' debug-file lock, so concurrent threads do not interleave writes.
            If RetryCtr > 0 AndAlso DebugSQLiteErrors Then
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                    WriteToDebugOutputFile(DatabaseFilename & " found and can now extract data @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                End SyncLock
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ' Error code 1 is handled apart from the others. The command text is written to the
            ' bad-data file, the counter is set as on success, and the method returns without the
            ' pause, leaving outValue unchanged.
            If ex.ErrorCode = 1 Then
                SyncLock SyncLocks.WriteToBadDataFileDatalock
                    WriteToBadDataOutputFile("SQLite Error in " & cmd.CommandText, False)
                End SyncLock
                RetryCtr = SQLITERETRYCTR
                Exit Sub
            End If
            ProcessSQLiteException(ProcedureName & " - ExecuteScalar", DatabaseFilename, ex)

            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Database '" & DatabaseFilename & "' not available")
                End
            End If
        End Try

    End Sub
    Public Sub SQLiteDatabaseAdapterFill(ByVal ProcedureName As String,
                                         ByRef RetryCtr As Integer,
                                         ByVal Adapter As SQLiteDataAdapter,
                                         ByRef DTable As DataTable)

        Try
            ' Fill adds rows to the table it is given, so a reused DTable keeps its earlier rows
            ' unless the caller clears it.
            Adapter.Fill(DTable)
            ' Marks the filled rows as Unchanged, so later change tracking reports only edits made
            ' after loading.
            DTable.AcceptChanges()

            If RetryCtr > 0 AndAlso DebugSQLiteErrors Then
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                    WriteToDebugOutputFile(DatabaseFilename & " found and can now extract data @ " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                End SyncLock
            End If
            RetryCtr = SQLITERETRYCTR

        Catch ex As SQLiteException
            ProcessSQLiteException(ProcedureName & " - AdapterFill", DatabaseFilename, ex)

            RetryCtr += 1
            If RetryCtr = SQLITERETRYCTR Then
                MsgBox("SQLite FATAL Error - Database '" & DatabaseFilename & "' not available")
                End
            End If
        End Try

    End Sub

End Class
