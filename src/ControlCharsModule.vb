' Holds byte constants for control and separator characters, some joining strings, and two
' string-cleaning helpers. Both helpers catch exceptions and report them to ErrorDisplay by
' setting the message, the failing input and the routine name, then calling ProcessErrorMessage.
Imports System.IO
Imports System.Text.RegularExpressions

Module ControlCharsModule

    'Control Characters
    Public Const NUL As Byte = 0 'nul
    Public Const ACK As Byte = 6 'ack
    Public Const TAB As Byte = 9 'tab
    Public Const FF As Byte = 12 'form feed
    Public Const DLE As Byte = 16 'data link escape
    Public Const NAK As Byte = 21 'nak (Telex Code)
    Public Const FS As Byte = 28 'FS File Separator
    Public Const GS As Byte = 29 'GS Group Separator
    Public Const RS As Byte = 30 'RS Record Separator
    Public Const US As Byte = 31 'US Unit Separator
    Public Const OSLASH As Byte = 216 'Øslash Charcter

    'Text joined into strings
    Public Const COMMA As String = ","
    Public Const CRLF As String = vbCrLf
    Public Const DOT As String = "."

    Public Function RemoveAllNonPrintableCharacters(ByVal instring As String) As String

        Try

            ' Everything outside printable ASCII, space through tilde, is removed. So tabs, line
            ' breaks and accented letters all vanish: "a" & vbTab & "é b" becomes "a b".
            Return Text.RegularExpressions.Regex.Replace(instring, "[^\u0020-\u007E]", String.Empty)


        Catch ex As Exception
            Dim ErrorValuesString As String = ""

            ErrorValuesString = "instring" & "|" & instring

            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValuesString)
            ErrorDisplay.SetOriginatingCode("RemoveAllNonPrintableCharacters")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try

        ' Reached only after an exception has been reported, so callers get Nothing rather than a
        ' string.
        Return Nothing
    End Function
    ''' <summary>
    ''' Each character listed by Path.GetInvalidFileNameChars is swapped for the first character of
    ''' ReplacementString. On Windows, "a/b:c" becomes "a_b_c".
    ''' </summary>
    Public Function MakeSafeFileName(ByVal inputFileName As String,
                                     Optional ByVal ReplacementString As String = "_") As String
        Dim invalidFilenameChars As Char() = Path.GetInvalidFileNameChars()
        Dim StringIndex As Integer = 0
        Dim SafeFileNameChars() As Char


        ' One output slot per input character keeps the result the same length as the input. An
        ' empty input gives an empty string.
        ReDim SafeFileNameChars(inputFileName.Length - 1)

        Try
            For Each c As Char In inputFileName
                ' Replace invalid characters with the replacement character.
                If Array.IndexOf(invalidFilenameChars, c) = -1 Then
                    SafeFileNameChars(StringIndex) = c
                Else
                    SafeFileNameChars(StringIndex) = CChar(ReplacementString)
                End If
                StringIndex += 1
            Next

        Catch ex As Exception
            Dim ErrorValuesString As String = ""

            ErrorValuesString = "inputFileName" & "|" & inputFileName

            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(ErrorValuesString)
            ErrorDisplay.SetOriginatingCode("MakeSafeFileName")
            ErrorDisplay.ProcessErrorMessage(True, "", True)

        End Try


        Return New String(SafeFileNameChars)
    End Function

End Module
