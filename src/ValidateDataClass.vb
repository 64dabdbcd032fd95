''' <summary>
''' Checks whether text fields fit the expected formats for aircraft and message identifiers, and
''' returns True or False. The length-fixed checks combine a length test with one of the regex
''' character-class helpers below. FlightIdIsValid, RegistrationIsValid and SequenceNoIsValid catch
''' exceptions and report them through the ErrorDisplay object that New builds and tags with the
''' application name. After reporting, they return their fallback result.
''' </summary>
Public Class ValidateDataClass

    ''' <summary>
    ''' Shared by the catch blocks, so New must run before any validator reports an error.
    ''' </summary>
    Dim ErrorDisplay As ErrorDisplayClass
    Sub New()
        ErrorDisplay = New ErrorDisplayClass
        ErrorDisplay.SetApplicationNameAndVersion(APPLICATIONNAMEANDVERSION)
    End Sub

    Public Function ModeSIsValid(inModeS As String) As Boolean

        ' Needs exactly six uppercase hex digits. For example, "4CA1F2" passes, while "4ca1f2" and
        ' "4CA1F" fail. "\z" anchors at the true end of the string, so a trailing newline also
        ' fails.
        If Len(inModeS) = 6 And System.Text.RegularExpressions.Regex.IsMatch(inModeS, "^[A-F0-9]*\z") Then
            ModeSIsValid = True
        Else
            ModeSIsValid = False
        End If

    End Function

    Public Function FlightIdIsValid(inFlightId As String) As Boolean

        Try

            ' A six-character ID made of uppercase letters, digits or spaces returns True, so a
            ' padded "BA12  " passes. Any other content falls through to the final Return False.
            If Len(inFlightId) <> 6 Then Return False
            If IsUpperCaseAlphaNumericSpace(inFlightId) Then Return True

        Catch ex As Exception
            Dim strValues As String = ""
            strValues = "inFlightId" & "|" & inFlightId
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(strValues)
            ErrorDisplay.SetOriginatingCode("FlightIdIsValid")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

        Return False

    End Function

    Public Function RegistrationIsValid(inRegistration As String) As Boolean
        Dim x As Char
        Try

            ' Hyphens are skipped, and every other character must fall in 0-9 or A-Z. An empty
            ' string never enters the loop and so returns True. For example, "G-ABCD" passes and
            ' "g-abcd" fails.
            For i = 1 To Len(inRegistration)
                x = Mid(inRegistration, i, 1)
                If x <> "-" Then
                    If x < "0" Or x > "Z" Then Return False
                    ' Rejects the characters that sort between "9" and "A", which the range test
                    ' above lets through.
                    If x > "9" And x < "A" Then Return False
                End If
            Next i

        Catch ex As Exception
            Dim strValues As String = ""
            strValues = "inRegistration" & "|" & inRegistration
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(strValues)
            ErrorDisplay.SetOriginatingCode("RegistrationIsValid")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

        Return True

    End Function

    Public Function IsAlphaNumeric(inString As String) As Boolean

        ' The "*" lets an empty string match, so these regex helpers return True for "".
        If System.Text.RegularExpressions.Regex.IsMatch(inString, "^[A-Za-z0-9]*$") Then
            IsAlphaNumeric = True
        Else
            IsAlphaNumeric = False
        End If

    End Function

    Public Function IsUpperCaseAlphaNumeric(inString As String) As Boolean

        If System.Text.RegularExpressions.Regex.IsMatch(inString, "^[A-Z0-9]*$") Then
            IsUpperCaseAlphaNumeric = True
        Else
            IsUpperCaseAlphaNumeric = False
        End If

    End Function

    Public Function IsUpperCaseAlphaNumericSpace(inString As String) As Boolean

        If System.Text.RegularExpressions.Regex.IsMatch(inString, "^[A-Z0-9 ]*$") Then
            IsUpperCaseAlphaNumericSpace = True
        Else
            IsUpperCaseAlphaNumericSpace = False
        End If

    End Function

    Public Function IsUpperCaseAlphaNumericAcars(inString As String) As Boolean

        Dim iascii As Int16 = 0
        For i = 1 To Len(inString)
            ' Accepts character codes 32 through 128. Return 0 converts to False at the first code
            ' outside that range.
            iascii = Asc(Mid(inString, i, 1))
            If iascii < 32 Or iascii > 128 Then
                Return 0
            End If
        Next i

            IsUpperCaseAlphaNumericAcars = True

    End Function

    Public Function IsUpperCaseAlpha(inString As String) As Boolean

        If System.Text.RegularExpressions.Regex.IsMatch(inString, "^[A-Z]*$") Then
            IsUpperCaseAlpha = True
        Else
            IsUpperCaseAlpha = False
        End If

    End Function

    Public Function IsDoubleNumeric(inString As String) As Boolean

        Dim TmpX As Double = 0.0

        ' Both IsNumeric and Double.TryParse must accept the text. The parsed value is discarded.
        If IsNumeric(inString) Then
            If Double.TryParse(inString, TmpX) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If


    End Function

    Public Function SequenceNoIsValid(inSequenceNo As String) As Boolean

        Try

            ' Needs exactly four uppercase letters or digits, such as "M12A".
            If Len(inSequenceNo) <> 4 Then Return False
            If IsUpperCaseAlphaNumeric(inSequenceNo) Then Return True

        Catch ex As Exception
            Dim strValues As String = ""
            strValues = "inSequenceNo" & "|" & inSequenceNo
            ErrorDisplay.SetErrorMessage(ex.Message)
            ErrorDisplay.SetErrorValues(strValues)
            ErrorDisplay.SetOriginatingCode("SequenceNoIsValid")
            ErrorDisplay.ProcessErrorMessage(True, "", True)
        End Try

        Return False

    End Function

End Class
