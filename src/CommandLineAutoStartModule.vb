Module CommandLineAutoStartModule

    ''' <summary>
    ''' True when one of the command line arguments is AUTOSTARTTEXT, so the listener starts as soon
    ''' as the main window has loaded.
    ''' </summary>
    Public Function GetCommandLineAutoStartValue() As Boolean

        For Each Argument As String In My.Application.CommandLineArgs
            If Argument = AUTOSTARTTEXT Then
                Return True
            End If
        Next

        Return False

    End Function

End Module
