Imports System
Imports System.Reflection

Module FormSettingsModule

    Structure FormSettingsStructure
        Dim FormX As Integer
        Dim FormY As Integer
        Dim FormHeight As Integer
        Dim FormWidth As Integer
    End Structure

    ''' <summary>
    ''' Packs the bounds as "X|Y|Height|Width", e.g. 100, 50, 300, 400 gives "100|50|300|400", the
    ''' form GetFormSettings reads back.
    ''' </summary>
    Public Function SetFormSettings(inFormX As Integer, inFormY As Integer, inFormHeight As Integer, inFormWidth As Integer) As String
        Dim ReturnString = inFormX.ToString & "|" & inFormY.ToString & "|" & inFormHeight.ToString & "|" & inFormWidth.ToString

        Return ReturnString
    End Function
    Public Function GetFormSettings(inString As String) As FormSettingsStructure
        Dim ReturnStructure As New FormSettingsStructure

        Dim SplitArray As String() = Nothing
        SplitArray = Split(inString, "|")

        ' Anything but exactly four fields, including an empty string, yields all zeros. Callers
        ' treat a zero X as "nothing saved".
        If UBound(SplitArray) <> 3 Then
            Return ReturnStructure
        End If

        ' A field that is not a whole number makes CInt throw.
        ReturnStructure.FormX = CInt(SplitArray(0))
        ReturnStructure.FormY = CInt(SplitArray(1))
        ReturnStructure.FormHeight = CInt(SplitArray(2))
        ReturnStructure.FormWidth = CInt(SplitArray(3))

        Return ReturnStructure

    End Function

End Module
