<Collection("Igra")>
Public Class MenuTests
    Private ReadOnly Game As Game1

    Public Sub New(ByVal igra As IgraFixture)
        Game = igra.Game
    End Sub

    Private Sub Klik(ByVal x As Single, ByVal y As Single)
        tM = New Vector2(x, y)
        Game.Klik()
    End Sub

    <Fact>
    Public Sub NewGameFromMenuDealsBothHands()
        Scene = 3
        Klik(100, 200)
        Assert.Equal(7, Scene)
        For i = 0 To 11
            Assert.True(KM(i, 0) > -1)
            Assert.True(KV(i, 0) > -1)
        Next
    End Sub

    <Fact>
    Public Sub RulesScreenAndBack()
        Scene = 3
        Klik(10, 10)
        Assert.Equal(3, Scene)
        Klik(100, 270)
        Assert.Equal(30, Scene)
        Klik(540, 110)
        Assert.Equal(3, Scene)
    End Sub

    <Fact>
    Public Sub PauseBackToGameAndToMenu()
        Scene = 7
        Game.Escape()
        Assert.Equal(27, Scene)
        Game.Escape()
        Assert.Equal(7, Scene)
        Game.Escape()
        Klik(490, 45)
        Assert.Equal(7, Scene)
        Game.Escape()
        Klik(490, 115)
        Assert.Equal(3, Scene)
    End Sub

    <Fact>
    Public Sub SoundButtonStepsAQuarterAndIsSaved()
        Scene = 27
        Zvuk = 1
        For Each level In {0.75F, 0.5F, 0.25F, 0F, 1.0F}
            Klik(700, 200)
            Assert.Equal(level, Zvuk)
            Assert.Equal(level, Audio.SoundEffect.MasterVolume)
        Next
        FilR = New IniFile(IO.Path.GetTempFileName())
        SaveGame()
        Assert.Equal(100, FilR.GetInteger("Mafia", "z", -1))
    End Sub
End Class
