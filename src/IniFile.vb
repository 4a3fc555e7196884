''' <summary>
''' A plain INI text file of [section] headers and key=value lines. Writing one key keeps the
''' others; a missing file, section or key, or a value that is not a number, gives the default.
''' </summary>
Public Class IniFile
    Private ReadOnly Put As String

    Public Sub New(ByVal path As String)
        Put = path
    End Sub

    Private Function Chitat() As IniParser.Model.IniData
        If IO.File.Exists(Put) Then Return New IniParser.FileIniDataParser().ReadFile(Put)
        Return New IniParser.Model.IniData()
    End Function

    Public Sub WriteString(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim data = Chitat()
        data.Sections.AddSection(section)
        data(section)(key) = value
        Call New IniParser.FileIniDataParser().WriteFile(Put, data)
    End Sub

    Public Sub WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer)
        WriteString(section, key, value.ToString())
    End Sub

    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal def As Integer) As Integer
        Dim keys = Chitat()(section)
        Dim value As Integer
        If keys IsNot Nothing AndAlso Integer.TryParse(keys(key), value) Then Return value
        Return def
    End Function
End Class
