''' <summary>
''' Loads a table in each of the two layouts with LoadHFDLSystemTable and checks the module-level
''' SystemTable strings, the version number and GroundStationArray. TableFile writes each text to a
''' new temporary file. Each station becomes an "id,Name,Country,kHz…" string: "SHANNON - IRELAND"
''' gives "Shannon,Ireland", and "Frequency 2998000 Hz" gives 2998. The version is set to 0 before
''' each load, so the 51 checked afterwards comes from the file. The second load replaces the first,
''' which leaves only Shannon and Riverhead.
''' </summary>
Public Class SystemTableTests

    Private Const PCHFDLSYSTEMTABLE As String =
        "Version 51" & vbCrLf & vbCrLf &
        "Ground Station ID 1" & vbCrLf & "SHANNON - IRELAND" & vbCrLf & "Latitude 52.7 N" & vbCrLf & "Longitude 8.9 W" & vbCrLf & "Slots 13" & vbCrLf & "Status active" & vbCrLf &
        "Frequency 2998000 Hz" & vbCrLf & "Frequency 5547000 Hz" & vbCrLf & "Frequency 8942000 Hz" & vbCrLf & "Frequency 11384000 Hz" & vbCrLf & vbCrLf &
        "Ground Station ID 3" & vbCrLf & "RIVERHEAD - NEW YORK" & vbCrLf & "Latitude 40.9 N" & vbCrLf & "Longitude 72.6 W" & vbCrLf & "Slots 13" & vbCrLf & "Status active" & vbCrLf &
        "Frequency 5652000 Hz" & vbCrLf & "Frequency 8843000 Hz" & vbCrLf

    Private Shared Function TableFile(Text As String) As String
        Dim Name = Path.GetTempFileName()
        File.WriteAllText(Name, Text)
        Return Name
    End Function

    <Fact>
    Public Sub LoadsDumphfdlAndPCHFDLTables()
        SystemTableVersionNumber = 0
        LoadHFDLSystemTable(TableFile(DUMPHFDLSYSTEMTABLE))
        Assert.Equal("1,Shannon,Ireland,2998,5547,8942,11384|2,Reykjavik,Iceland,3900,5720,8977,11184|3,Riverhead,New York,5652,8843,10081,11387", String.Join("|", SystemTable))
        Assert.Equal(51, SystemTableVersionNumber)
        Assert.Equal({1, 2, 3}, GroundStationArray.Select(Function(Station) Station.GroundStationId))
        Assert.Equal({"Shannon", "Reykjavik", "Riverhead"}, GroundStationArray.Select(Function(Station) Station.GroundStationName))

        SystemTableVersionNumber = 0
        LoadHFDLSystemTable(TableFile(PCHFDLSYSTEMTABLE))
        Assert.Equal("1,Shannon,Ireland,2998,5547,8942,11384|3,Riverhead,New York,5652,8843", String.Join("|", SystemTable))
        Assert.Equal(51, SystemTableVersionNumber)
        Assert.Equal({"Shannon", "Riverhead"}, GroundStationArray.Select(Function(Station) Station.GroundStationName))
    End Sub

End Class
