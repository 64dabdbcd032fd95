''' <summary>
''' Gathers error details through setter calls, then ProcessErrorMessage builds them into one report
''' stamped with the UTC time. The report can be appended to a text file, shown in a message box,
''' and can end the program. The setters only store fields, so they must all be called before
''' ProcessErrorMessage for the report to be complete.
''' </summary>
Public Class ErrorDisplayClass
    Dim ApplicationNameAndVersion As String = "" 'Application Name and Version used in debug and display messages
    Dim OriginatingCode As String = "" 'Subroutine and line of code originating error, used in debug message
    Dim ErrorMessage As String = ""
    Dim ErrorValues As String
    Dim DebugString As String = ""

    Public Sub SetApplicationNameAndVersion(inApplicationNameAndVersion As String)
        ApplicationNameAndVersion = inApplicationNameAndVersion
    End Sub

    Public Sub SetErrorMessage(inErrorMessage As String)
        ErrorMessage = inErrorMessage
    End Sub

    Public Sub SetErrorValues(inErrorValues As String)
        ErrorValues = inErrorValues
    End Sub

    Public Sub SetOriginatingCode(inOriginatingCode As String)
        OriginatingCode = inOriginatingCode
    End Sub

    Public Sub SetDebugString(inDebugString As String)
        DebugString = inDebugString
    End Sub

    Public Sub ProcessErrorMessage(Optional FatalError As Boolean = True, Optional OutFilename As String = "", Optional DisplayMessage As Boolean = True)
        'Passing in an OutFilename appends the message to a Text file at that location
        Dim fullString As String = ""
        fullString = ApplicationNameAndVersion & " - PROCESSING ERROR at " & Format(Now.ToUniversalTime, FULLDATETIMESTAMP) & " UTC " & vbNewLine
        fullString = fullString & "Error " & ErrorMessage & vbNewLine
        fullString = fullString & OriginatingCode & vbNewLine

        Dim tempArray As String()
        If Len(ErrorValues) > 0 Then
            ' ErrorValues is read as alternating name|value pieces taken two at a time, so
            ' "Count|3|Name|x" adds the lines "Count= 3" and "Name= x".
            tempArray = Split(ErrorValues, "|")
            For i As Integer = 0 To UBound(tempArray) Step 2
                fullString = fullString & tempArray(i) & "= " & tempArray(i + 1) & vbNewLine
            Next
        End If

        If Len(OutFilename) > 0 Then
            ' AppendText creates the file if it is missing and adds the report after any earlier
            ' reports.
            Dim objWriter As System.IO.StreamWriter = System.IO.File.AppendText(OutFilename)
            objWriter.WriteLine(fullString)
            objWriter.Close()
        End If

        If DisplayMessage Then
            MsgBox(fullString, vbExclamation, ApplicationNameAndVersion)
        End If

        ' End stops the whole application at once. FatalError defaults to True, so the file write
        ' and the message box must come before this.
        If FatalError Then
            End
        End If

    End Sub


End Class
