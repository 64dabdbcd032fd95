Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's own code from where MainForm_Load goes on after the expiry check, on a window
''' thread of its own, without ever showing MainForm.
''' </summary>
Friend Module BehindTheExpiryCheck

    ''' <summary>
    ''' A version 51 system table with three stations, which LoadMainWindow writes as system.conf in
    ''' the log folder. The version matches the default Version of DumphfdlSquitter, the "DB = 51"
    ''' in PCHFDLSquitter and the version line in MultiPSKSquitter.
    ''' </summary>
    Friend Const DUMPHFDLSYSTEMTABLE As String =
        "version = 51;" & vbLf & "stations = (" & vbLf &
        "    {" & vbLf & "        id = 1;" & vbLf & "        name = ""Shannon, Ireland"";" & vbLf & "        frequencies = ( 2998.0, 5547.0, 8942.0, 11384.0 );" & vbLf & "    }," & vbLf &
        "    {" & vbLf & "        id = 2;" & vbLf & "        name = ""Reykjavik, Iceland"";" & vbLf & "        frequencies = ( 3900.0, 5720.0, 8977.0, 11184.0 );" & vbLf & "    }," & vbLf &
        "    {" & vbLf & "        id = 3;" & vbLf & "        name = ""Riverhead, New York"";" & vbLf & "        frequencies = ( 5652.0, 8843.0, 10081.0, 11387.0 );" & vbLf & "        lat = 40.9;" & vbLf & "    }" & vbLf & ");" & vbLf

    ''' <summary>
    ''' Set by LoadMainWindow to a new random folder under the temp path, so each load starts with
    ''' no log files from earlier tests; LogFile reads from it.
    ''' </summary>
    Friend LogFolder As String = ""

    Friend ReadOnly Property Settings As HFDLActiveFrequencies.My.MySettings
        Get
            ' The program's own default settings object, so values the tests set here are the ones
            ' the loaded MainForm reads.
            Return HFDLActiveFrequencies.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' GetConsumingEnumerable blocks while this is empty, so the window thread waits here for work
    ''' for as long as the process lives.
    ''' </summary>
    Private ReadOnly WindowThreadWork As New Concurrent.BlockingCollection(Of Action)
    Private WindowThread As Thread

    ''' <summary>
    ''' Runs Body on the one window thread of the tests, which has a Windows Forms synchronization
    ''' context as the program's UI thread has, so that the listener's progress reports reach the form.
    ''' </summary>
    Friend Sub OnWindowThread(Body As Action)
        ' The thread is created on the first call and reused after that. Test parallelization is
        ' disabled for the assembly, so calls arrive one at a time.
        If WindowThread Is Nothing Then
            WindowThread = New Thread(Sub()
                                          ' Installed before any work runs, so forms and the
                                          ' background worker created inside Body capture this
                                          ' context, and their progress reports are posted back to
                                          ' this thread.
                                          SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                          For Each Work In WindowThreadWork.GetConsumingEnumerable()
                                              Work()
                                          Next
                                      End Sub) With {.IsBackground = True}
            ' The apartment state can only be set before Start. Windows Forms controls and dialogs
            ' need STA.
            WindowThread.SetApartmentState(ApartmentState.STA)
            WindowThread.Start()
        End If
        ' The exception is captured on the window thread and rethrown on the caller's thread, so a
        ' failing assertion inside Body fails the calling test.
        Dim Failure As ExceptionDispatchInfo = Nothing
        Using Done As New ManualResetEventSlim()
            WindowThreadWork.Add(Sub()
                                     Try
                                         Body()
                                     Catch ex As Exception
                                         Failure = ExceptionDispatchInfo.Capture(ex)
                                     Finally
                                         Done.Set()
                                     End Try
                                 End Sub)
            ' The caller blocks until Body finishes. Calling OnWindowThread from inside Body would
            ' wait forever, because the only consumer thread is still busy running the outer Body.
            Done.Wait()
        End Using
        ' ExceptionDispatchInfo keeps the original stack trace instead of starting a new one here.
        If Failure IsNot Nothing Then Failure.Throw()
    End Sub

    Friend Function Invoke(Target As Object, Name As String, ParamArray Arguments() As Object) As Object
        ' These flags find private instance methods such as CheckMidnightRollover. If the name is
        ' not found, Method is Nothing and the call below throws NullReferenceException.
        Dim Method = Target.GetType().GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Try
            Return Method.Invoke(Target, Arguments)
        Catch ex As TargetInvocationException
            ' Unwraps the reflection wrapper so tests see the program's own exception type. The
            ' Return after it is never reached, because Throw always throws.
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    Friend Function GetField(Target As Object, Name As String) As Object
        ' Only non-public instance fields are searched. A public or unknown name makes GetField
        ' return Nothing, and GetValue then throws.
        Return Target.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Target)
    End Function

    ''' <summary>
    ''' A fresh install with the three settings the main window needs (input port, log folder and
    ''' system table), then the steps MainForm_Load takes after the expiry check.
    ''' </summary>
    Friend Function LoadMainWindow(Optional Format As String = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT) As MainForm
        Settings.Reset()
        ' A random folder name keeps each load's logs and system table apart from those of earlier
        ' loads.
        LogFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(LogFolder, "system.conf"), DUMPHFDLSYSTEMTABLE)
        ' Binding to port 0 lets the system choose a free port. The client is closed at End Using,
        ' which frees that port for the program's listener.
        Using FreePort As New UdpClient(0)
            Settings.InputPortNumber = CType(FreePort.Client.LocalEndPoint, Net.IPEndPoint).Port
        End Using
        Settings.WriteToLogOutputFolderName = LogFolder
        Settings.HFDLSystemTableFilename = Path.Combine(LogFolder, "system.conf")
        Settings.DisplayDataGridFormat = Format
        ' Zero makes CheckMidnightRollover take its start-up branch, which builds every log
        ' filename inside the new LogFolder.
        CurrentLogFileDay = 0
        ApplicationStatus = ApplicationStatusEnum.APPLICATIONSTATUSNOTHING
        LogBadDataDumpHFDL = False
        LogBadDataPCHFDL = False
        LogBadDataMultiPSK = False

        ' Clearing the default instance discards the previous window, so the next line builds a
        ' new MainForm with empty tables.
        HFDLActiveFrequencies.My.MyProject.Forms.MainForm = Nothing
        Dim Window = HFDLActiveFrequencies.My.MyProject.Forms.MainForm
        Invoke(Window, "InitialiseSettings")
        Invoke(Window, "InitialiseHFDLActiveFrequenciesConfigurationSettings")
        AutoStart = CommandLineAutoStartModule.GetCommandLineAutoStartValue()
        Invoke(Window, "ReadHFDLActiveFrequenciesConfigurationFile")
        If DisplayGroundStationLocalTimes Then
            LoadGroundStationTimeZones(Path.Combine(HFDLActiveFrequencies.My.MyProject.Application.Info.DirectoryPath, HFDLGROUNDSTATIONSTIMEZONEFILENAMETEXT))
            CalculateGroundStationsLocalTimes()
        End If
        ' Runs after CurrentLogFileDay was reset to zero, so the debug and bad data headers go to
        ' today's files in LogFolder.
        Invoke(Window, "CheckMidnightRollover")
        LoadHFDLSystemTable(Settings.HFDLSystemTableFilename)
        NUMBEROFCOLUMNS = 24
        Window.LoadMainForm()
        If AutoStart Then
            Invoke(Window, "StartApplication")
        End If
        Return Window
    End Function

    ''' <summary>Start, as the menu does, and waits until the listener holds the input port.</summary>
    Friend Sub StartListening(Window As MainForm)
        Window.StartToolStripMenuItem.PerformClick()
        ' Waits until the system reports a UDP listener on the input port, so a Send made after
        ' this reaches the program. The assertion fails if that takes more than ten seconds.
        Assert.True(WaitFor(Function() IPGlobalProperties.GetIPGlobalProperties().GetActiveUdpListeners().Any(Function(EndPoint) EndPoint.Port = Settings.InputPortNumber)))
    End Sub

    ''' <summary>Cancels the listener as ExitApplication does, and stops the form's timers.</summary>
    Friend Sub StopListening(Window As MainForm)
        ReadHFDLActiveFrequenciesDataBackgroundWorker.CancelAsync()
        ' The result is not checked, so a worker that is still busy after ten seconds does not
        ' fail the test.
        WaitFor(Function() Not ReadHFDLActiveFrequenciesDataBackgroundWorker.IsBusy)
        Window.RefreshActiveFrequencyDisplayTimer.Enabled = False
        Window.MidnightRolloverTimer.Enabled = False
    End Sub

    ''' <summary>One datagram to the input port, as a decoder sends it.</summary>
    Friend Sub Send(Message As String)
        Using Sender As New UdpClient()
            ' ASCII encoding turns any non-ASCII character into "?", so test messages should be
            ' plain ASCII.
            Dim Bytes = Text.Encoding.ASCII.GetBytes(Message)
            Sender.Send(Bytes, Bytes.Length, "127.0.0.1", Settings.InputPortNumber)
        End Using
    End Sub

    ''' <summary>Pumps the window thread's messages until Condition holds or ten seconds pass.</summary>
    Friend Function WaitFor(Condition As Func(Of Boolean)) As Boolean
        Dim Until = Now.AddSeconds(10)
        Do
            ' Pumping messages lets the progress reports and timer ticks posted to this thread
            ' run, so WaitFor must be called on the window thread.
            Application.DoEvents()
            ' Condition is checked under the same lock that the display refresh holds, so it never
            ' reads the tables halfway through a refresh. Returning from inside the block releases
            ' the lock.
            SyncLock SyncLocks.DatatableDataLock
                If Condition() Then Return True
            End SyncLock
            Thread.Sleep(20)
        Loop While Now < Until
        Return False
    End Function

    ''' <summary>
    ''' Loads the main window, starts listening as the Start menu does, runs Body and stops the listener.
    ''' </summary>
    Friend Sub WhileListening(Body As Action(Of MainForm), Optional Format As String = DISPLAYDATAGRIDFORMATBYGROUNDSTATIONTEXT)
        OnWindowThread(Sub()
                           Dim Window = LoadMainWindow(Format)
                           StartListening(Window)
                           Try
                               Body(Window)
                           Finally
                               ' Runs even when Body fails, so the worker is cancelled and the
                               ' timers are stopped before the next test loads a window.
                               StopListening(Window)
                           End Try
                       End Sub)
    End Sub

    ''' <summary>The ini file beside the program, as ReadHFDLActiveFrequenciesConfigurationFile finds it.</summary>
    Friend ReadOnly Property IniFile As String
        Get
            Return Path.Combine(HFDLActiveFrequencies.My.MyProject.Application.Info.DirectoryPath, HFDLACTIVEFREQUENCIESINI)
        End Get
    End Property

    Friend Function DatabaseRecords(Station As String, Frequency As String) As DataTable
        Dim Database As New SQLiteDBHFDLActiveFrequenciesClass
        Database.SetHFDLActiveDatabaseFilename(HFDLActiveFrequenciesDatabaseFilename)
        Return Database.ReadFrequencyDataIntoDataTable(Station, Frequency)
    End Function

    Friend Function StationRow(Name As String) As DataRow
        ' Returns the first matching row. If no row has that name, the empty result makes the (0)
        ' index throw.
        Return DisplayDataTableByGroundStation.Select("GroundStationName = '" & Name & "'")(0)
    End Function

    Friend Function LogFile(Prefix As String) As String
        Dim Name = Path.Combine(LogFolder, Prefix & "_" & Format(Now.ToUniversalTime(), "yyyyMMdd") & ".txt")
        ' An empty string stands for a file that has not been created yet, so tests can check the
        ' contents without testing for the file first.
        Return If(File.Exists(Name), File.ReadAllText(Name), "")
    End Function

    ''' <summary>A squitter from Station, then Reykjavik's frequencies unless ReykjavikFrequencies is empty.</summary>
    Friend Function DumphfdlSquitter(Optional Version As Integer = 51, Optional ShannonFrequencies As String = "8942.0, 11384.0", Optional Station As String = "Shannon", Optional MinutesAgo As Integer = 0, Optional ReykjavikFrequencies As String = "5720.0") As String
        ' MinutesAgo moves the timestamp back. For example, 20 dates the squitter twenty minutes
        ' before now, which lets timeout checks be exercised. An empty ReykjavikFrequencies leaves
        ' out the whole Reykjavik block.
        Return "[" & Format(Now.ToUniversalTime().AddMinutes(-MinutesAgo), "yyyy-MM-dd HH:mm:ss") & " UTC] [8942.0 kHz] [10.2 Hz] [300 bps] [S]" & vbLf &
               "Uplink SPDU:" & vbLf & " Squitter: average for last 15 minutes" & vbLf & " System table version: " & Version & vbLf &
               " Ground station status:" & vbLf & "  ID: " & Station & vbLf & "   freqs line" & vbLf & "   Frequencies in use: " & ShannonFrequencies & " kHz" & vbLf &
               If(ReykjavikFrequencies = "", "", "  ID: Reykjavik" & vbLf & "   freqs line" & vbLf & "   Frequencies in use: " & ReykjavikFrequencies & " kHz" & vbLf) & " end" & vbLf
    End Function

    Friend Function PCHFDLSquitter(Optional MinutesAgo As Integer = 0) As String
        ' Uses CRLF line endings. Each station line ends with a bracketed count that matches the
        ' number of frequencies listed before it: 2 for Shannon and 1 for Riverhead.
        Return "AVALHEADER,PC-HFDL" & vbCrLf & Format(Now.ToUniversalTime().AddMinutes(-MinutesAgo), "ddd MMM dd HH:mm:ss") & " UTC  DB = 51  GND Shannon" & vbCrLf &
               "Shannon-Active freqs (Hz) 8942 KHz 11384 KHz  [ 2]" & vbCrLf & "Riverhead-Active freqs (Hz) 8843 KHz  [ 1]" & vbCrLf
    End Function

    Friend Function MultiPSKSquitter() As String
        Dim UTC = Now.ToUniversalTime()
        ' The header fields are separated by US characters, and a GS character separates the
        ' header from the squitter body. The body date uses the invariant culture, so its format
        ' does not depend on the machine's locale.
        Return String.Join(ChrW(US), "AVALMUFHeader", "MultiPSK V5", Format(UTC, "yyyyMMddHHmmss"), "AB12", "USER", "8", "HFDL", "0008942000", "dd/MM/yy", "English") & ChrW(GS) &
               "Squitter Protocol Data Unit " & UTC.ToString("dd/MM/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & vbCrLf & "System table version: 51" & vbCrLf &
               Format(UTC, "HH:mm:ss") & " UTC Reykjavik (Iceland) 5720.0 kHz 8977.0 kHz" & vbCrLf
    End Function

End Module
