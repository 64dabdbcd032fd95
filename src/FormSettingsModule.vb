''' <summary>
''' Packs a form's X, Y, height and width into one string separated by the US character, and unpacks
''' it again, so window placement can be stored as a single value.
''' </summary>
Module FormSettingsModule

    Structure FormSettingsStructure
        Dim FormX As Integer
        Dim FormY As Integer
        Dim FormHeight As Integer
        Dim FormWidth As Integer
    End Structure

    Public Function GetFormSettings(inSettings As String) As FormSettingsStructure


        Dim tempStr() As String = Nothing

        ' An empty or Nothing string yields all zeros.
        If Len(inSettings) = 0 Then
            GetFormSettings.FormX = 0
            GetFormSettings.FormY = 0
            GetFormSettings.FormHeight = 0
            GetFormSettings.FormWidth = 0
        Else
            ' For example, "10", "20", "300" and "400" joined by US give X 10, Y 20, height 300
            ' and width 400. Height comes before width.
            tempStr = Split(inSettings, Chr(US))

            GetFormSettings.FormX = CInt(tempStr(0))
            GetFormSettings.FormY = CInt(tempStr(1))
            GetFormSettings.FormHeight = CInt(tempStr(2))
            GetFormSettings.FormWidth = CInt(tempStr(3))
        End If


    End Function

    Public Function SetFormSettings(inFormX As Integer, inFormY As Integer, inFormHeight As Integer, inFormWidth As Integer) As String


        ' The field order must match the order in which GetFormSettings reads the fields back.
        SetFormSettings = inFormX & Chr(US) & inFormY & Chr(US) & inFormHeight & Chr(US) & inFormWidth

    End Function

End Module
