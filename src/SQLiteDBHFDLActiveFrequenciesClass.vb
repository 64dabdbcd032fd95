' Keeps a SQLite table of HFDL ground-station frequencies, with when and by what each one was
' activated and deactivated. A caller must set the file name first, because every method opens its
' own connection through the shared SQLiteDBClass helper using that name. Creating the database
' deletes any existing file and rebuilds the table and its indexes. Rows are inserted open, with
' null deactivation fields, and are later closed by UpdateDeActivatedDate, purged while still open
' by DeleteIncompleteActiveFrequencies, or read back newest first. Each method opens a connection,
' runs its statements through retry loops, disposes the command and connection, and sends any
' failure to ErrorDisplayClass.
Option Explicit On
Option Strict On
Imports System.Data.SQLite

Public Class SQLiteDBHFDLActiveFrequenciesClass
    ''' <summary>
    ''' Shared by every method for opening, executing, committing and filling. It receives the file
    ''' name only through SetHFDLActiveDatabaseFilename.
    ''' </summary>
    Dim SQLiteDB As New SQLiteDBClass
    Dim ErrorDisplay As New ErrorDisplayClass
    ''' <summary>
    ''' Used directly only by CreateHFDLActiveFrequenciesDB, to delete and create the file, and in
    ''' its error details. It stays empty until the setter is called.
    ''' </summary>
    Dim DatabaseFilename As String = ""


    ''' <summary>
    ''' The constructor only tags later error reports with the application name and version
    ''' constant.
    ''' </summary>
    Public Sub New()
        ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)
    End Sub
    ''' <summary>
    ''' Stores the name here and in the helper so that both stay in step. Call this before
    ''' CreateHFDLActiveFrequenciesDB or any query.
    ''' </summary>
    Public Sub SetHFDLActiveDatabaseFilename(inFilename As String)
        DatabaseFilename = inFilename
        SQLiteDB.SetDatabaseFilename(inFilename)
    End Sub
    ''' <summary>
    ''' Every stored activation history is lost when the old file is deleted. A failed delete or
    ''' create is reported but does not stop the steps that follow.
    ''' </summary>
    Public Sub CreateHFDLActiveFrequenciesDB() 'Creates the active frequencies table and its indexes

        Dim sqlconnection1 As New SQLiteConnection   'sqlconnection1 the database connection object
        Dim cmd As New SQLiteCommand  'Create a SQLite command object
        Dim SQLq As String = ""     'Strings to hold the SQL quesry
        Dim i As Integer = 0

        Try
            ' The delete is attempted only when the file is present, so a first run goes straight
            ' to creating it.
            If System.IO.File.Exists(DatabaseFilename) = True Then
                Try
                    System.IO.File.Delete(DatabaseFilename)
                Catch ex As Exception
                    Dim ErrorValues As String = ""
                    ErrorValues = "DatabaseFilename|" & DatabaseFilename
                    ErrorDisplay.SetErrorMessage(ex.Message)
                    ErrorDisplay.SetErrorValues(ErrorValues)

                    ErrorDisplay.SetOriginatingCode("CreateHFDLActiveFrequenciesDB - Delete")
                    ErrorDisplay.ProcessErrorMessage(True, "", True)
                End Try
            End If

            Try
                ' CreateFile leaves an empty database file, which the connection opened below
                ' fills with the schema.
                SQLiteConnection.CreateFile(DatabaseFilename)
            Catch ex As Exception
                Dim ErrorValues As String = ""
                ErrorValues = "DatabaseFilename|" & DatabaseFilename
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorValues)

                ErrorDisplay.SetOriginatingCode("CreateHFDLActiveFrequenciesDB - Unable to Create DB")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try

            Try
                Using New SQLiteCommand
                    i = 0
                    ' i is never changed inside this loop, so it ends only when SQLiteDatabaseOpen
                    ' sets i to SQLITERETRYCTR or more or throws. The same holds for every such
                    ' loop in this class.
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseOpen("CreateHFDLActiveFrequenciesDB", i, sqlconnection1)
                    Loop
                    ' Both deactivation columns stay null while a frequency is active. That null
                    ' value is what the delete and update methods test for.
                    SQLq = "CREATE TABLE ActiveFrequencies("
                    SQLq &= "GroundStationName Text, Frequency Integer, " &
                    "ActivatedAt DateTime, ActivatedBy Text, " &
                    "DeActivatedAt DateTime, DeActivatedBy Text)"
                    Try
                        ' A failure merely attaching the connection or SQL is treated as fatal:
                        ' after the message box, End terminates the whole process.
                        cmd.Connection = sqlconnection1
                        cmd.CommandText = SQLq
                    Catch ex As Exception
                        MsgBox("SQLite FATAL Error " & ex.Message)
                        End
                    End Try
                    ' i must be reset before every loop. If the previous loop left i at
                    ' SQLITERETRYCTR, the condition would already be false, and the statement
                    ' would silently never run.
                    i = 0
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                    i = 0
                    ' The five indexes are built one statement each by reusing the same command
                    ' object and swapping only CommandText.
                    cmd.CommandText = "CREATE INDEX ActiveFrequenciesGroundStationName On ActiveFrequencies(GroundStationName)"
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                    i = 0
                    cmd.CommandText = "CREATE INDEX ActiveFrequenciesActivatedAt On ActiveFrequencies(ActivatedAt)"
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                    i = 0
                    cmd.CommandText = "CREATE INDEX ActiveFrequenciesActivatedBy On ActiveFrequencies(ActivatedBy)"
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                    i = 0
                    cmd.CommandText = "CREATE INDEX ActiveFrequenciesDeActivatedAt On ActiveFrequencies(DeActivatedAt)"
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                    i = 0
                    cmd.CommandText = "CREATE INDEX ActiveFrequenciesDeActivatedBy On ActiveFrequencies(DeActivatedBy)"
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseExecuteNonQuery("CreateHFDLActiveFrequenciesDB", i, cmd)
                    Loop
                End Using
                ' Each cleanup step sits in its own Try, so that an exception while disposing the
                ' command cannot skip closing and disposing the connection.
                Try
                    cmd.Dispose()
                Catch ex As Exception

                End Try
                Try
                    sqlconnection1.Close()
                Catch ex As Exception

                End Try
                Try
                    sqlconnection1.Dispose()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The inner handler's origin label ends in 1, which separates its failures from
                ' those of the outer handler.
                Dim ErrorValues As String = ""
                ErrorValues = "DatabaseFilename|" & DatabaseFilename
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorValues)

                ErrorDisplay.SetOriginatingCode("CreateHFDLActiveFrequenciesDB1")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try
        Catch ex As Exception
            Dim ErrorValues As String = ""
            ErrorValues = "DatabaseFilename|" & DatabaseFilename
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)

            ErrorDisplay.SetOriginatingCode("CreateHFDLActiveFrequenciesDB")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every activation that was never closed, treating both NULL and an empty string as
    ''' open. This is the same rule UpdateDeActivatedDate uses to choose which rows to close.
    ''' </summary>
    Public Sub DeleteIncompleteActiveFrequencies()
        Dim sqlconnection1 As New SQLiteConnection   'sqlconnection1 the database connection object
        Dim cmd As New SQLiteCommand  'Create a SQLite command object
        Dim SQLq As String = ""     'Strings to hold the SQL quesry
        Dim i As Integer

        Try
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseOpen("DeleteIncompleteActiveFrequencies", i, sqlconnection1)
            Loop

            SQLq = "DELETE FROM ActiveFrequencies WHERE DeActivatedAt = '' OR DeActivatedAt IS NULL"
            Try
                cmd.Connection = sqlconnection1
                cmd.CommandText = SQLq
            Catch ex As Exception
                MsgBox("SQLite FATAL Error " & ex.Message)
                End
            End Try
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseExecuteNonQuery("DeleteIncompleteActiveFrequencies", i, cmd)
            Loop
            Try
                cmd.Dispose()
            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Close()

            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Dispose()

            Catch ex As Exception

            End Try


        Catch ex As Exception
            ' No inputs exist here, so the error details are left empty.
            Dim ErrorValues As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)

            ErrorDisplay.SetOriginatingCode("DeleteIncompleteActiveFrequencies")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts each array element as an open row inside one transaction, with a single commit after
    ''' the loop. If an exception leaves the loop before the commit, the Using block disposes the
    ''' transaction uncommitted, and the rows from this call are discarded. An empty array runs no
    ''' inserts and commits an empty transaction.
    ''' </summary>
    Public Sub InsertActivatedData(indata() As ActiveFrequencyDataStructure)

        Dim sqlconnection1 As New SQLiteConnection   'sqlconnection1 the database connection object
        Dim cmd As New SQLiteCommand  'Create a SQLite command object
        Dim i As Integer = 0
        Dim InsertActiveFrequency As SQLiteTransaction
        Dim ProcessBeginTime As Date = Nothing
        Dim ProcessEndTime As Date = Nothing
        Dim ProcessTime As TimeSpan = System.TimeSpan.Zero

        Try

            ProcessBeginTime = Now
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseOpen("InsertActivatedData", i, sqlconnection1)
            Loop

            ' The named placeholders are bound per row below. Prepare runs once, before the
            ' transaction starts, and the same command is reused for every row.
            cmd.CommandText = "INSERT INTO ActiveFrequencies("
            cmd.CommandText &= "GroundStationName, Frequency, ActivatedAt, ActivatedBy, DeactivatedAt, DeActivatedBy) "
            cmd.CommandText &= "VALUES(@GroundStationName, @Frequency, @ActivatedAt, @ActivatedBy, @DeActivatedAt, @DeActivatedBy)"
            cmd.Connection = sqlconnection1
            cmd.Prepare()
            ' The transaction can only begin after the open loop has produced a live connection.
            InsertActiveFrequency = sqlconnection1.BeginTransaction()
            Try
                Using InsertActiveFrequency
                    cmd.Transaction = InsertActiveFrequency
                    For FrequencyCount As Integer = 0 To indata.Length - 1
                        ' AddWithValue appends, so the parameters must be cleared on each pass.
                        ' Otherwise the second row would carry two of every parameter name.
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@GroundStationName", indata(FrequencyCount).GroundStationName)
                        cmd.Parameters.AddWithValue("@Frequency", indata(FrequencyCount).Frequency)
                        cmd.Parameters.AddWithValue("@ActivatedAt", indata(FrequencyCount).ActivatedAt)
                        cmd.Parameters.AddWithValue("@ActivatedBy", indata(FrequencyCount).ActivatedBy)
                        ' DBNull in both deactivation fields marks the row as currently active for
                        ' the update and delete methods.
                        cmd.Parameters.AddWithValue("@DeActivatedAt", DBNull.Value)
                        cmd.Parameters.AddWithValue("@DeActivatedBy", DBNull.Value)

                        Try
                            cmd.Connection = sqlconnection1
                        Catch ex As Exception
                            MsgBox("SQLite FATAL Error " & ex.Message)
                            End
                        End Try

                        ' Each row gets its own fresh retry count.
                        i = 0
                        Do While i < SQLITERETRYCTR
                            SQLiteDB.SQLiteDatabaseExecuteNonQuery("InsertActivatedData-Insert Data", i, cmd)
                        Loop
                    Next FrequencyCount
                    ' The commit has its own retry loop, because a failed commit would lose every
                    ' row inserted above.
                    i = 0
                    Do While i < SQLITERETRYCTR
                        SQLiteDB.SQLiteDatabaseCommit("InsertActivatedData", i, InsertActiveFrequency)
                    Loop
                End Using
                Try
                    InsertActiveFrequency.Dispose()
                Catch ex As Exception

                End Try

                Try
                    cmd.Dispose()
                Catch ex As Exception

                End Try
                Try
                    sqlconnection1.Close()

                Catch ex As Exception

                End Try
                Try
                    sqlconnection1.Dispose()

                Catch ex As Exception

                End Try

                ' The measured time spans everything from opening the connection to disposing it.
                ProcessEndTime = Now
                ProcessTime = ProcessEndTime - ProcessBeginTime

                ' The label is padded to DEBUGPADDINGLENGTH and the milliseconds are right-aligned
                ' in 10 characters, with start and end times in UTC. For 3 rows the label reads
                ' "InsertActivatedData 3 rows process time".
                If DebugOtherEventsProcessTime = True Then
                    SyncLock SyncLocks.WriteToDebugDataFileDatalock
                        WriteToDebugOutputFile(("InsertActivatedData " & indata.Length & " rows process time").PadRight(DEBUGPADDINGLENGTH) & ProcessTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms" & " from " & Format(ProcessBeginTime.ToUniversalTime, FULLDATETIMESTAMP) & " to " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                    End SyncLock
                End If
            Catch ex As Exception
                ' The command and the connection are released before the error is shown, so the
                ' database file is not held while the message waits.
                cmd.Dispose()
                sqlconnection1.Dispose()
                Dim ErrorValues As String = ""
                ErrorDisplay.SetErrorMessage(ex.Message)
                ErrorDisplay.SetErrorValues(ErrorValues)

                ErrorDisplay.SetOriginatingCode("InsertActivatedData - Frequency")
                ErrorDisplay.ProcessErrorMessage(True, "", True)
            End Try


        Catch ex As Exception
            ' This outer handler catches failures before the transaction exists, such as in
            ' opening or Prepare.
            Dim ErrorValues As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)

            ErrorDisplay.SetOriginatingCode("InsertActivatedData")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes every open row whose Frequency matches, stamping it with the given time and source.
    ''' The ground station is not part of the match, so open rows for that frequency at any station
    ''' are all closed.
    ''' </summary>
    Public Sub UpdateDeActivatedDate(inFrequency As String, inCurrentDateTime As Date, inDeActivatedBy As String)
        Dim sqlconnection1 As New SQLiteConnection   'sqlconnection1 the database connection object
        Dim cmd As New SQLiteCommand  'Create a SQLite command object
        Dim i As Integer = 0
        Dim ProcessBeginTime As Date = Nothing
        Dim ProcessEndTime As Date = Nothing
        Dim ProcessTime As TimeSpan = System.TimeSpan.Zero

        Try
            ProcessBeginTime = Now
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseOpen("UpdateDeActivatedDate", i, sqlconnection1)
            Loop


            cmd.CommandType = CommandType.Text
            cmd.CommandText = "UPDATE ActiveFrequencies SET DeActivatedAt = @DeActivatedAt, DeActivatedBy = @DeActivatedBy "
            ' A row counts as open when DeActivatedAt is NULL or has zero length. This matches the
            ' test in DeleteIncompleteActiveFrequencies.
            cmd.CommandText &= "WHERE (DeActivatedAt Is NULL Or LENGTH(DeActivatedAt) = 0) And Frequency = @Frequency"
            ' The time and source are bound with explicit DbType values, while the frequency is
            ' bound from the string argument through AddWithValue.
            cmd.Parameters.Add("@DeActivatedAt", DbType.DateTime).Value = inCurrentDateTime
            cmd.Parameters.Add("@DeActivatedBy", DbType.String).Value = inDeActivatedBy
            cmd.Parameters.AddWithValue("@Frequency", inFrequency)
            Try
                cmd.Connection = sqlconnection1
            Catch ex As Exception
                MsgBox("SQLite FATAL Error " & ex.Message)
                End
            End Try

            ' A single UPDATE statement closes all matching rows at once, so no transaction is
            ' needed here.
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseExecuteNonQuery("UpdateDeActivatedDate-Update Data", i, cmd)
            Loop

            Try
                cmd.Dispose()
            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Close()
            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Dispose()
            Catch ex As Exception

            End Try

            ' The same timing output as in InsertActivatedData, but without a row count.
            ProcessEndTime = Now
            ProcessTime = ProcessEndTime - ProcessBeginTime

            If DebugOtherEventsProcessTime = True Then
                SyncLock SyncLocks.WriteToDebugDataFileDatalock
                    WriteToDebugOutputFile(("UpdateDeActivatedDate process time").PadRight(DEBUGPADDINGLENGTH) & ProcessTime.TotalMilliseconds.ToString(DEBUGTIMEFORMAT).PadLeft(10) & "ms" & " from " & Format(ProcessBeginTime.ToUniversalTime, FULLDATETIMESTAMP) & " To " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC", False)
                End SyncLock
            End If

        Catch ex As Exception
            ' The details are pipe-separated name|value pairs built from the inputs, for example
            ' "inFrequency|<value>|inCurrentDateTime|<value>|inDeActivatedBy|<value>". The date is
            ' converted to text in the current culture format.
            Dim ErrorValues As String = ""
            ErrorValues = "inFrequency|" & inFrequency
            ErrorValues &= "|inCurrentDateTime|" & inCurrentDateTime
            ErrorValues &= "|inDeActivatedBy|" & inDeActivatedBy
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)

            ErrorDisplay.SetOriginatingCode("UpdateDeActivatedDate")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Returns every activation record for one station and frequency, newest ActivatedAt first. The
    ''' table is created before the Try and returned after it, so the caller always gets a
    ''' DataTable. After a failure it holds whatever rows were filled, possibly none.
    ''' </summary>
    Public Function ReadFrequencyDataIntoDataTable(inGroundStationName As String,
                                                   inFrequency As String) As DataTable

        Dim sqlconnection1 As New SQLiteConnection   'sqlconnection1 the database connection object
        Dim cmd As New SQLiteCommand  'Create a SQLite command object
        Dim sqliteDataAdapter1 As New SQLiteDataAdapter
        Dim SQLq As String = ""
        Dim i As Integer = 0
        Dim FileHoldingDataTable As New DataTable

        Try
            ' SELECT * returns the columns in table order: station, frequency, then the activation
            ' and deactivation pairs.
            SQLq = "SELECT * FROM ActiveFrequencies WHERE GroundStationName = @GroundStationName And Frequency = @Frequency"
            SQLq &= " ORDER BY ActivatedAt DESC"

            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseOpen("ReadFrequencyDataIntoDataTable", i, sqlconnection1)
            Loop
            Try
                cmd.Connection = sqlconnection1
                cmd.CommandText = SQLq
                cmd.Parameters.AddWithValue("@GroundStationName", inGroundStationName)
                cmd.Parameters.AddWithValue("@Frequency", inFrequency)
                ' The adapter runs this command when it fills the table, so both parameters must
                ' be bound before the fill.
                sqliteDataAdapter1.SelectCommand = cmd
            Catch ex As Exception
                MsgBox("SQLite FATAL Error " & ex.Message)
                End
            End Try

            ' The fill is retried like the other statements, writing its rows into
            ' FileHoldingDataTable.
            i = 0
            Do While i < SQLITERETRYCTR
                SQLiteDB.SQLiteDatabaseAdapterFill("ReadFrequencyDataIntoDataTable", i, sqliteDataAdapter1, FileHoldingDataTable)
            Loop

            Try
                ' Cleanup goes from the adapter to the command to the connection, each step
                ' guarded so that later steps still run.
                sqliteDataAdapter1.Dispose()
            Catch ex As Exception

            End Try
            Try
                cmd.Dispose()
            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Close()
            Catch ex As Exception

            End Try
            Try
                sqlconnection1.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Dim ErrorValues As String = ""
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValues)

            ErrorDisplay.SetOriginatingCode("ReadFrequencyDataIntoDataTable")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try
        Return FileHoldingDataTable
    End Function

End Class
