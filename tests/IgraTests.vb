''' <summary>
''' Checks the game rules through Game1's real handlers and the shared module state. Each click sets
''' tM and calls Klik directly, so Update's press-once filter is skipped and every call counts. Stol
''' deals a new game and then fixes which cards lie in the slots. ZhdatSceny runs whole frames for
''' the scenes that advance on their own.
''' </summary>
<Collection("Igra")>
Public Class IgraTests
    Private ReadOnly Game As Game1

    Public Sub New(ByVal igra As IgraFixture)
        Game = igra.Game
    End Sub

    Private Sub Klik(ByVal x As Single, ByVal y As Single)
        tM = New Vector2(x, y)
        Game.Klik()
    End Sub

    Private Sub KlikKarta(ByVal i As Integer)
        ' The 5 px offset puts the click inside the card's 55 by 80 box at its current spot.
        Klik(KM(i, 3) + 5, KM(i, 4) + 5)
    End Sub

    ''' <summary>Frames of the running game until the scene changes; at most 300.</summary>
    Private Sub ZhdatSceny(ByVal scena As Integer)
        ' After 300 frames it gives up without failing, and the caller's Assert reports the scene
        ' that was reached.
        For n = 1 To 300
            If Scene = scena Then Return
            Game.RunOneFrame()
        Next
    End Sub

    ''' <summary>A new deal with the given cards in the slots, drawn once in scene 10 so that DrawPole sums them.</summary>
    Private Sub Stol(ByVal moi As Single(), ByVal vraga As Single())
        GameNewPorovnu()
        For i = 0 To moi.Length - 1
            ' Card i takes slot i on both sides, so n cards fill slots 0 to n-1, and column 0 gets
            ' the given code.
            KM(i, 0) = moi(i) : KM(i, 2) = i : BM(i, 2) = i
        Next
        For i = 0 To vraga.Length - 1
            KV(i, 0) = vraga(i) : KV(i, 2) = i : BV(i, 2) = i
        Next
        Scene = 10
        spriteBatch.Begin()
        DrawGame()
        spriteBatch.End()
    End Sub

    <Fact>
    Public Sub CardGoesIntoSlotAndBackAndAFullRowRefuses()
        GameNewPorovnu()
        Scene = 7
        KlikKarta(0)
        Assert.Equal(0.0F, KM(0, 2))
        Assert.Equal(0.0F, BM(0, 2))
        Assert.Equal(New Vector2(BM(0, 0), BM(0, 1)), New Vector2(KM(0, 3), KM(0, 4)))
        ' Cards 1 to 3 fill the remaining slots, and card 4 is refused because the row holds four
        ' cards.
        For i = 1 To 4
            KlikKarta(i)
        Next
        Assert.Equal(-3.0F, KM(4, 2))
        KlikKarta(0)
        Assert.Equal(-3.0F, KM(0, 2))
        Assert.Equal(-3.0F, BM(0, 2))
        ' Card 0 returns to its home spot, which is (26, 55) after a deal.
        Assert.Equal(New Vector2(26, 55), New Vector2(KM(0, 3), KM(0, 4)))
    End Sub

    <Fact>
    Public Sub JailTermAgesUntilTheCardPlaysAgain()
        GameNewPorovnu()
        Scene = 7
        ' With a term of 2, one SrokMinus leaves 1, and the card is still refused. A second call
        ' brings the term to 0, and the card can play again.
        KM(5, 1) = 2
        SrokMinus()
        Assert.Equal(1.0F, KM(5, 1))
        KlikKarta(5)
        Assert.Equal(-3.0F, KM(5, 2))
        SrokMinus()
        Assert.Equal(0.0F, KM(5, 1))
        KlikKarta(5)
        Assert.Equal(0.0F, KM(5, 2))
    End Sub

    <Fact>
    Public Sub RoundButtonRunsOpponentAndRevealToScene10()
        GameNewPorovnu()
        Scene = 7
        KlikKarta(0)
        ' The point (650, 300) lies inside the round button, 621 to 729 across and 273 to 381
        ' down.
        Klik(650, 300)
        Assert.Equal(8, Scene)
        ZhdatSceny(10)
        Assert.Equal(10, Scene)
        Assert.Equal(0.0F, tA)
        Assert.InRange(kartBV, 1, 4)
        ' The opponent's cards sit in slots 0 up to kartBV - 1, in order.
        For i = 0 To kartBV - 1
            Assert.Equal(CSng(i), KV(BV(i, 2), 2))
        Next
    End Sub

    <Fact>
    Public Sub ResolvedRoundMovesBoyToTheCar()
        ' A 9 against a 1 wins the round, so Boy goes up from 5 to 6. The reverse loses, so Boy
        ' goes down from 6 to 5, and the losing 9 is removed.
        Stol({9}, {1})
        Klik(650, 300)
        Assert.Equal(12, Scene)
        Assert.Equal(6, Boy)
        Stol({1}, {9})
        Boy = 6
        Klik(650, 300)
        Assert.Equal(15, Scene)
        Assert.Equal(5, Boy)
        Assert.Equal(-3.0F, KM(0, 0))
        ' With no cards played, VicL is 0, and KonecRaunda returns straight to play.
        Stol({}, {})
        Klik(650, 300)
        Assert.Equal(7, Scene)
    End Sub

    <Fact>
    Public Sub CarRunEndsInTheNextRound()
        ' When the car's run ends, CarPut is reset to 0 and the next round begins.
        Stol({9}, {1})
        Klik(650, 300)
        ZhdatSceny(7)
        Assert.Equal(7, Scene)
        Assert.Equal(0.0F, CarPut)
    End Sub

    <Fact>
    Public Sub WonAndLostGamesCount()
        POBED = 2 : IGR = 5
        Stol({}, {})
        ' With every opponent card removed, the round ends the game as won: scene 18, with POBED
        ' and IGR each up by one.
        For i = 0 To 11
            KV(i, 0) = -3
        Next
        Klik(650, 300)
        Assert.Equal(18, Scene)
        Assert.Equal(3, POBED)
        Assert.Equal(6, IGR)
        Klik(650, 300)
        Assert.Equal(3, Scene)
        Stol({}, {})
        ' With Boy at -1, the game ends as lost in scene 21, and only IGR goes up.
        Boy = -1
        Klik(650, 300)
        Assert.Equal(21, Scene)
        Assert.Equal(3, POBED)
        Assert.Equal(7, IGR)
    End Sub

    <Fact>
    Public Sub ProverkaUrovnyRules()
        ' The loser's cards are removed, the winner's jailed for 3.
        Stol({9, 2}, {1})
        ProverkaUrovny()
        Assert.Equal(-3.0F, KV(0, 0))
        Assert.Equal({3.0F, 3.0F}, {KM(0, 1), KM(1, 1)})
        Assert.Equal(1, CarM.VicL)
        Assert.Equal(-3.0F, BM(0, 2))
        ' No term when the winner played code 12; 5 when the loser played code 0.
        Stol({9, 12}, {1})
        ProverkaUrovny()
        Assert.Equal(0.0F, KM(0, 1))
        ' The total is 9 against 0 + 1 = 1. Because the loser played code 0, the winner's term is
        ' 5 instead of 3.
        Stol({9}, {0, 1})
        ProverkaUrovny()
        Assert.Equal(5.0F, KM(0, 1))
        ' Code 13 from the loser, or equal non-zero totals, remove every played card; Boy stays.
        For Each vraga In {New Single() {13, 1}, New Single() {9}}
            Stol({9}, vraga)
            ProverkaUrovny()
            Assert.Equal({-3.0F, -3.0F}, {KM(0, 0), KV(0, 0)})
            Assert.Equal(5, Boy)
            Assert.Equal(0, CarM.VicL)
        Next
        ' Only one side played: nothing is removed, and a step only for points above 0.
        Stol({9}, {})
        ProverkaUrovny()
        Assert.Equal({9.0F, 0.0F}, {KM(0, 0), KM(0, 1)})
        Assert.Equal(6, Boy)
        ' A lone code 0 scores 0 points, so Boy stays at 5 and nobody wins.
        Stol({}, {0})
        ProverkaUrovny()
        Assert.Equal(5, Boy)
        Assert.Equal(0, CarM.VicL)
    End Sub

    <Fact>
    Public Sub NewGameFromMenuDealsBothHands()
        Scene = 3
        ' The point (100, 200) lies in the first menu button, which deals a new game.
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
        ' The point (10, 10) hits no button, so the scene stays the same.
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
        ' In the pause scene, (490, 45) resumes play and (490, 115) opens the menu.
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
            ' The point (700, 200) lies in the sound button, 688 to 768 across and 183 to 288
            ' down.
            Klik(700, 200)
            Assert.Equal(level, Zvuk)
            Assert.Equal(level, Audio.SoundEffect.MasterVolume)
        Next
        FilR = New IniFile(IO.Path.GetTempFileName())
        SaveGame()
        ' Full volume is stored as 100 under the key z.
        Assert.Equal(100, FilR.GetInteger("Mafia", "z", -1))
    End Sub
End Class
