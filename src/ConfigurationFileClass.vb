' Reads and rewrites an INI-style text file made of bracketed section headers, each followed by
' lines of data. Callers set the filename and section header first. ReadSection reads one section
' straight from the file. ReadWholeConfigurationFile instead loads all data lines into
' AllConfigurationData, and ReadSectionFromArray then extracts one section from that array.
' WriteSection rewrites the file so the chosen section's body becomes ConfigurationData, or
' appends the section if it is absent.
Imports System.IO
Imports System.Net.Mime.MediaTypeNames
Imports System.Text

Public Class ConfigurationFileClass

    Dim ConfigurationFilename As String = ""
    Dim SectionHeader As String = ""
    Dim AllConfigurationData(-1) As String
    Dim ConfigurationData(-1) As String
    Dim SectionHeaderFound As Boolean = False


    Public Sub New()
    End Sub

    Public Sub SetConfigurationFilename(ByVal inFilename As String)

            ConfigurationFilename = inFilename

    End Sub
    Public Sub SetSectionHeader(inSectionHeader As String)
        ' The header is stored bracketed and uppercased, so "colors" becomes "[COLORS]". Reads
        ' also uppercase each file line before comparing, so the match ignores case.
        SectionHeader = "[" & UCase(inSectionHeader) & "]"
    End Sub
    Public Sub SetConfigurationData(inConfigurationData As String())
        ConfigurationData = inConfigurationData
    End Sub
    Public Function GetSectionHeaderFound() As Boolean
        Return SectionHeaderFound
    End Function
    Public Function GetAllConfigurationData() As String()
        Return AllConfigurationData
    End Function
    Public Function GetConfigurationData() As String()
        Return ConfigurationData
    End Function
    Public Sub ReadWholeConfigurationFile()

        Dim sr As StreamReader = New StreamReader(ConfigurationFilename, Encoding.Default)
        Dim inline As String = ""

        SectionHeaderFound = False

        ReDim AllConfigurationData(-1)

        ' Each line is trimmed before testing. Lines starting with ";" or a tab count as comments
        ' and are skipped, and empty lines are dropped too.
        While Not sr.EndOfStream : inline = Trim(sr.ReadLine())

            If Left(inline, 1) = ";" Or Left(inline, 1) = " " Or Left(inline, 1) = Chr(TAB) Then

            ElseIf Len(inline) > 0 Then

                ' The array grows by one slot per kept line, so it ends with exactly as many
                ' elements as kept lines, and stays empty for a file with none.
                ReDim Preserve AllConfigurationData(UBound(AllConfigurationData) + 1)
                AllConfigurationData(UBound(AllConfigurationData)) = inline

            End If

        End While

        sr.Close()

    End Sub
    Public Sub ReadSection()

        Dim sr As StreamReader = New StreamReader(ConfigurationFilename, Encoding.Default)
        Dim inline As String = ""


        SectionHeaderFound = False

        ' This loop stops right after the header line, leaving the reader positioned at the first
        ' line of that section's body.
        While Not sr.EndOfStream : inline = Trim(sr.ReadLine())

            If UCase(inline) = UCase(SectionHeader) Then
                SectionHeaderFound = True
                Exit While
            End If

        End While

        If SectionHeaderFound = True Then

            ' ConfigurationData is cleared only when the header exists; otherwise it keeps
            ' whatever it held before.
            ReDim ConfigurationData(-1)

            While Not sr.EndOfStream : inline = Trim(sr.ReadLine())

                ' A section ends at the next line starting with "[" or at end of file. Comment and
                ' blank lines inside it are not kept.
                If Left(inline, 1) = "[" Then

                    Exit While

                ElseIf Left(inline, 1) <> "[" And Left(inline, 1) <> ";" AndAlso Len(inline) > 0 Then

                    ReDim Preserve ConfigurationData(UBound(ConfigurationData) + 1)
                    ConfigurationData(UBound(ConfigurationData)) = inline

                End If

            End While

        End If

        sr.Close()

    End Sub
    ''' <summary>
    ''' AllConfigurationData must already be loaded by ReadWholeConfigurationFile. Comments and
    ''' blanks were filtered during that load, so every line up to the next header is copied.
    ''' </summary>
    Public Sub ReadSectionFromArray()
        Dim loopc As Integer = 0

        ' Unlike ReadSection, this clears ConfigurationData even when the header is not found.
        ReDim ConfigurationData(-1)

        SectionHeaderFound = False

        For loopc = 0 To UBound(AllConfigurationData)

            If UCase(AllConfigurationData(loopc)) = UCase(SectionHeader) Then

                SectionHeaderFound = True


                For innerloop = loopc + 1 To UBound(AllConfigurationData)

                    If Left(AllConfigurationData(innerloop), 1) = "[" Then
                        Exit For
                    Else
                        ReDim Preserve ConfigurationData(UBound(ConfigurationData) + 1)
                        ConfigurationData(UBound(ConfigurationData)) = AllConfigurationData(innerloop)
                    End If

                Next

                ' Only the first matching header is used; any later duplicate section is ignored.
                Exit Sub

            End If

        Next

    End Sub
    Public Sub WriteSection()
        Dim inline As String = ""

        ' This is a local variable, so writing never changes the value returned by
        ' GetSectionHeaderFound.
        Dim SectionHeaderFound = False

        Dim filename As String = Path.GetTempFileName()

        Dim sr As New StreamReader(ConfigurationFilename, Encoding.Default)
        Dim sw As New StreamWriter(filename, False, Encoding.Default)


        ' Every line up to and including the header is copied trimmed to the temp file. Any
        ' comments before the section therefore survive.
        While Not sr.EndOfStream : inline = Trim(sr.ReadLine())
            sw.WriteLine(inline)

            If UCase(inline) = UCase(SectionHeader) Then
                SectionHeaderFound = True
                Exit While
            End If
        End While


        If SectionHeaderFound = True Then
            Dim NextSectionFound As Boolean = False

            ' The old section body is read and discarded. If a following header ends the skip,
            ' that header line is left held in inline.
            While Not sr.EndOfStream : inline = Trim(sr.ReadLine())
                If Left(inline, 1) = "[" Then
                    NextSectionFound = True
                    Exit While
                End If
            End While

            AddConfigurationData(sw)

            If NextSectionFound Then
                ' The following header was consumed by the skip loop, so it must be written here,
                ' after the new body, to keep the sections in order.
                Call sw.WriteLine(inline)
            End If

            While Not sr.EndOfStream : inline = Trim(sr.ReadLine())
                Call sw.WriteLine(inline)
            End While

        Else

            ' When no header matched, the whole file has already been copied, so the new section
            ' is appended at the end.
            Call sw.WriteLine(SectionHeader)
            AddConfigurationData(sw)

        End If

        sr.Close()
        sw.Close()

        ' The temp file replaces the original in one step. Passing Nothing means no backup copy is
        ' kept.
        File.Replace(filename, ConfigurationFilename, Nothing)

    End Sub
    Private Sub AddConfigurationData(ByVal OutFileStream As StreamWriter)
        ' An empty ConfigurationData has an upper bound of -1, so nothing is written.
        Dim loopc As Integer = LBound(ConfigurationData)
        While loopc <= UBound(ConfigurationData)

            OutFileStream.WriteLine(ConfigurationData(loopc))
            loopc = loopc + 1

        End While

    End Sub

End Class
