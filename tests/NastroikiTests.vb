''' <summary>
''' Checks that SaveGame and LoadGame carry the counts and the sound level through FilR, using
''' temporary files. It also checks DlinaStr and the deal.
''' </summary>
<Collection("Igra")>
Public Class NastroikiTests
    <Fact>
    Public Sub SaveGameThenLoadGameKeepsCountsAndSound()
        Dim put = IO.Path.GetTempFileName()
        FilR = New IniFile(put)
        POBED = 4 : IGR = 9 : Zvuk = 0.25
        SaveGame()
        POBED = 0 : IGR = 0 : Zvuk = 1
        LoadGame()
        Assert.Equal(4, POBED)
        Assert.Equal(9, IGR)
        Assert.Equal(0.25F, Zvuk)

        ' A level off the five steps and a count that is not a number load as their defaults.
        FilR.WriteInteger("Mafia", "z", 30)
        FilR.WriteString("Mafia", "v", "x")
        LoadGame()
        Assert.Equal(0.75F, Zvuk)
        Assert.Equal(0, POBED)
        Assert.Equal(9, IGR)
        IO.File.Delete(put)
    End Sub

    <Fact>
    Public Sub LoadGameWithoutFileGivesDefaults()
        ' A fresh random name makes sure no file exists, so every value falls back to its default.
        FilR = New IniFile(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() + ".ini"))
        POBED = 4 : IGR = 9 : Zvuk = 0
        LoadGame()
        Assert.Equal(0, POBED)
        Assert.Equal(0, IGR)
        Assert.Equal(0.75F, Zvuk)
    End Sub

    <Fact>
    Public Sub DlinaStrPadsWithZeros()
        Assert.Equal("001", DlinaStr(3, 1))
        ' A number longer than the width is kept whole.
        Assert.Equal("201", DlinaStr(1, 201))
    End Sub

    <Fact>
    Public Sub GameNewPorovnuDealsTwelveEach()
        GameNewPorovnu()
        ' Dealt deck entries are marked -3. KolodaNew refills the deck, and the values at those
        ' marked places then match both hands exactly.
        Dim sdano = Enumerable.Range(0, 36).Where(Function(n) Koloda(n) = -3).ToList()
        Assert.Equal(24, sdano.Count)
        KolodaNew()
        Dim ruki As New List(Of Single)
        For i = 0 To 11
            ruki.Add(KM(i, 0))
            ruki.Add(KV(i, 0))
        Next
        Assert.Equal(sdano.Select(Function(n) Koloda(n)).OrderBy(Function(v) v), ruki.OrderBy(Function(v) v))
    End Sub
End Class
