' Draws every scene of a two-sided card game with XNA's SpriteBatch and settles each round, all
' through module-level state shared with the rest of the program. DrawGame dispatches on Scene.
' The board scenes call DrawPole, which draws the field and also recomputes each side's played
' points and card counts on every frame, so ProverkaUrovny and KonecRaunda depend on a DrawPole
' pass over the current slots. BM and BV hold four slots per side: columns 0 and 1 are a position,
' and column 2 is a card index, or a negative value when the slot is empty. KM and KV hold twelve
' cards per side, and column 0 is a code where a negative value means removed. Scene 8 makes the
' opponent's choice and rolls values, scene 9 fades a cover off the opponent's cards, and scene 10
' marks the cards that ProverkaUrovny's rules set to -3.
Imports Microsoft.Xna.Framework

Module LogicGame
    ''' <summary>
    ''' Scenes with an empty Case, such as 4 to 6, draw nothing here, because a Visual Basic Case
    ''' does not fall through to the next one.
    ''' </summary>
    Sub DrawGame()
        'отрисовка всей игры
        Select Case Scene
            Case 3
                ' The menu draws a full-screen background, then four 270x60 button images cut from
                ' the lower rows of MenuT, stacked at x 84; 85 * 3 = 255 is the second button's y.
                spriteBatch.Draw(MenuT, Vector2.Zero, New Rectangle(0, 0, 800, 480), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(84, 185), New Rectangle(0, 490, 270, 60), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(84, 85 * 3), New Rectangle(321, 490, 270, 60), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(84, 325), New Rectangle(0, 570, 270, 60), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(84, 395), New Rectangle(321, 570, 270, 60), Color.White)
                spriteBatch.DrawString(sFs, assemblyVersion, New Vector2(741, 453), Color.FromNonPremultiplied(250, 250, 250, 127))
                spriteBatch.DrawString(sFb, "Won:" & POBED.ToString, New Vector2(705, 9), Color.FromNonPremultiplied(250, 250, 250, 127))
                ' IGR counts every finished game and POBED counts only the wins (see KonecRaunda),
                ' so their difference is the number of games lost.
                spriteBatch.DrawString(sFb, "Lost:" & (IGR - POBED).ToString, New Vector2(705, 1 * 27), Color.FromNonPremultiplied(250, 250, 250, 127))
            Case 4
            Case 5
            Case 6
            Case 7
                DrawPole()
            Case 8
                DrawPole()
                ' Scene 8 lasts a single frame. The opponent fills its slots, each slotted card
                ' with code 14 gets a fresh roll, and the scene moves straight on to 9, so none of
                ' this repeats.
                HodVraga()
                For i = 0 To 3
                    If BM(i, 2) > -1 Then
                        If KM(BM(i, 2), 0) = 14 Then
                            ' A player card keeps its roll in column 7, while an opponent card
                            ' keeps it in column 3. DrawPole adds these same columns to the
                            ' points, and DrawKart and DrawKartV print them on the badge.
                            KM(BM(i, 2), 7) = Rnd.Next(1, 10)
                            If KM(BM(i, 2), 7) > 9 Then
                                KM(BM(i, 2), 7) = 3
                            End If
                        End If
                    End If
                    If BV(i, 2) > -1 Then
                        If KV(BV(i, 2), 0) = 14 Then
                            KV(BV(i, 2), 3) = Rnd.Next(1, 10)
                            If KV(BV(i, 2), 3) > 9 Then
                                KV(BV(i, 2), 3) = 3
                            End If
                        End If
                    End If
                Next
                Scene = 9
                EndS.Play()
            Case 9
                DrawPole()
                ' tA is the alpha of the cover that DrawPole lays over the opponent's slotted
                ' cards in scenes 8 and 9. It drops by 0.75 * fps each frame, and once it is under
                ' 1 it is pinned to 0 before scene 10 takes over.
                tA = tA - (0.75F * fps)
                If tA < 1 Then
                    tA = 0
                    Scene = 10
                End If
            Case 10
                DrawPole()
                ' RisDirki reads pointM and pointV, so DrawPole must run first in the same frame
                ' to refresh them.
                RisDirki()
            Case 11
            Case 12
                DrawPole()
                ' The name is fully qualified because inside this module the bare name CarM binds
                ' to the private CarM function below.
                Mafia_Desktop.CarM.DrawCarR()
            Case 13
            Case 14
            Case 15
                DrawPole()
                Mafia_Desktop.CarM.DrawCarL()
            Case 16
            Case 17
            Case 18
                DrawPole()
                ' KonecRaunda sets scene 18 when the player wins.
                spriteBatch.Draw(KarT, New Vector2(627, 112), New Rectangle(427, 225, 155, 85), Color.White)
            Case 19
            Case 20
            Case 21
                DrawPole()
                ' KonecRaunda sets scene 21 when the player loses.
                spriteBatch.Draw(KarT, New Vector2(81, 5), New Rectangle(416, 186, 183, 39), Color.White)
            Case 22
            Case 23
            Case 24
            Case 25
            Case 26
            Case 27
                'FonPauz
                spriteBatch.Draw(FonsT, Vector2.Zero, New Rectangle(0, 0, 800, 480), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(480, 35), New Rectangle(0, 490, 270, 60), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(480, 105), New Rectangle(321, 570, 270, 60), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(688, 183), New Rectangle(640, 520, 80, 105), Color.White)
                spriteBatch.DrawString(sFb, ZvukStr(), New Vector2(714, 261), Color.FromNonPremultiplied(99, 50, 50, 210))
            Case 28
            Case 29
            Case 30
                ' Uses a second background, taken from the lower half of FonsT (y 480), with one
                ' button.
                spriteBatch.Draw(FonsT, Vector2.Zero, New Rectangle(0, 480, 800, 480), Color.White)
                spriteBatch.Draw(MenuT, New Vector2(534, 99), New Rectangle(321, 570, 270, 60), Color.White)
        End Select
    End Sub

    Private Function ZvukStr() As String
        ' Gives a fixed four-character label for the five exact volume steps. Any other Zvuk
        ' value, including one between the steps, shows ---.
        Select Case Zvuk
            Case 1
                ZvukStr = "100%"
            Case 0.75
                ZvukStr = "075%"
            Case 0.5
                ZvukStr = "050%"
            Case 0.25
                ZvukStr = "025%"
            Case 0
                ZvukStr = "000%"
            Case Else
                ZvukStr = "---"
        End Select
    End Function
    Private Sub RisDirki()
        ' Puts the same 55x80 overlay on the slotted cards that lose under ProverkaUrovny's rules.
        ' The lower side's cards are always marked, and the higher side's are marked too when the
        ' lower side holds code 13. Example: pointM 7, pointV 4, and an opponent slot holds code
        ' 13, so every occupied slot on both sides gets the overlay.
        If pointM > pointV Then
            For i = 0 To 3
                If BV(i, 2) > -1 Then
                    spriteBatch.Draw(KarT, New Vector2(BV(i, 0), BV(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
                End If
            Next
            If VzrivatV() Then
                For i = 0 To 3
                    If BM(i, 2) > -1 Then
                        spriteBatch.Draw(KarT, New Vector2(BM(i, 0), BM(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
                    End If
                Next
            End If
            Return
        End If
        If pointM < pointV Then
            For i = 0 To 3
                If BM(i, 2) > -1 Then
                    spriteBatch.Draw(KarT, New Vector2(BM(i, 0), BM(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
                End If
            Next
            If VzrivatM() Then
                For i = 0 To 3
                    If BV(i, 2) > -1 Then
                        spriteBatch.Draw(KarT, New Vector2(BV(i, 0), BV(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
                    End If
                Next
            End If
            Return
        End If

        ' When the points are equal and both are zero, nothing is marked, matching
        ' ProverkaUrovny's ZeroBoy-only path. Any other tie marks both sides, as UbitVse removes
        ' both.
        If pointM = 0 And pointV = 0 Then
            Return
        End If

        For i = 0 To 3
            If BM(i, 2) > -1 Then
                spriteBatch.Draw(KarT, New Vector2(BM(i, 0), BM(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
            End If
            If BV(i, 2) > -1 Then
                spriteBatch.Draw(KarT, New Vector2(BV(i, 0), BV(i, 1)), New Rectangle(350, 200, 55, 80), Color.White)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each of these six checks scans one side's four slots and returns True as soon as a slotted
    ''' card has the given code: 13 for the Vzrivat pair, 0 for Mir and 12 for Car. Empty slots
    ''' (negative index) are skipped, so a side with no slotted cards gives False.
    ''' </summary>
    Private Function VzrivatM() As Boolean
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                If KM(BM(i, 2), 0) = 13 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function VzrivatV() As Boolean
        For i = 0 To 3
            If BV(i, 2) > -1 Then
                If KV(BV(i, 2), 0) = 13 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function MirM() As Boolean
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                If KM(BM(i, 2), 0) = 0 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function MirV() As Boolean
        For i = 0 To 3
            If BV(i, 2) > -1 Then
                If KV(BV(i, 2), 0) = 0 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function CarM() As Boolean
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                If KM(BM(i, 2), 0) = 12 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Private Function CarV() As Boolean
        For i = 0 To 3
            If BV(i, 2) > -1 Then
                If KV(BV(i, 2), 0) = 12 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Sub ProverkaUrovny()
        ' Settles the shown round from the totals DrawPole left in pointM, pointV, kartBM and
        ' kartBV. VicL starts at 0 and becomes 1 or -1 only when Boy moves up or down.
        Mafia_Desktop.CarM.VicL = 0
        ' When a side played nothing, no card is removed. The side that did play gains a step only
        ' if its points are above zero, and with both sides empty nothing changes. Example: kartBM
        ' 2, pointM 5 and kartBV 0 give Boy + 1.
        If kartBM = 0 Or kartBV = 0 Then
            If kartBM = 0 And kartBV = 0 Then
            ElseIf kartBM > 0 Then
                If pointM > 0 Then
                    Boy = Boy + 1
                    Mafia_Desktop.CarM.VicL = 1
                End If
            ElseIf kartBV > 0 Then
                If pointV > 0 Then
                    Boy = Boy - 1
                    Mafia_Desktop.CarM.VicL = -1
                End If
            End If
            ZeroBoy()
            Return
        End If

        ' Both sides played but scored 0, for instance with only codes 0, 12 or 13. The slots are
        ' emptied and nothing else happens.
        If pointM = 0 And pointV = 0 Then
            ZeroBoy()
            Return
        End If

        ' The higher points win. The loser's slotted cards are set to -3, or both sides' cards are
        ' if the loser holds code 13. Otherwise the winner's slotted cards with codes 1 to 13 get
        ' column 1 set to 0 if the winner holds code 12, else 5 if the loser holds code 0, else 3.
        ' Example: pointM 8 and pointV 6, the opponent holds code 0 and the player has no 12, so
        ' UbitV(5) runs and Boy + 1.
        If pointM > pointV Then
            If VzrivatV() Then
                UbitVse()
            Else
                If CarM() Then
                    UbitV(0)
                ElseIf MirV() Then
                    UbitV(5)
                Else
                    UbitV(3)
                End If
                Boy = Boy + 1
                Mafia_Desktop.CarM.VicL = 1
            End If
        ElseIf pointM < pointV Then
            If VzrivatM() Then
                UbitVse()
            Else
                If CarV() Then
                    UbitM(0)
                ElseIf MirM() Then
                    UbitM(5)
                Else
                    UbitM(3)
                End If
                Boy = Boy - 1
                Mafia_Desktop.CarM.VicL = -1
            End If
        Else
            ' A nonzero tie removes both sides' slotted cards and leaves Boy as it is.
            UbitVse()
        End If
        ' ZeroBoy runs last because the removal helpers above find the cards through BM and BV,
        ' which it clears.
        ZeroBoy()
    End Sub

    ''' <summary>
    ''' Ends a round: the player wins past 10 or when the opponent holds no card, loses below 0 or
    ''' with no card left; else the next round starts.
    ''' </summary>
    Sub KonecRaunda()
        ' KartIgrokov runs before the tests, which read Boy and the OstatokM and OstatokV counts
        ' last set by DrawPole. DrawPole keeps Boy within -1 to 11, so reaching 11 or -1 ends the
        ' game. The winning test comes first, so when both tests hold the game counts as won.
        KartIgrokov()
        If Boy > 10 Or OstatokV = 0 Then
            Scene = 18
            POBED += 1
            IGR += 1
            MonS.Play()
        ElseIf Boy < 0 Or OstatokM = 0 Then
            Scene = 21
            IGR += 1
            HahS.Play()
        Else
            Scene = 7
        End If
    End Sub

    ''' <summary>
    ''' Sets every slotted player card's code to -3 and gives the opponent's slotted cards with
    ''' codes 1 to 13 the value srok in column 1. Codes 0 and 14 and removed cards are left alone. A
    ''' card with column 1 above zero is counted in TurmaV and is never picked by ViborKartVraga.
    ''' </summary>
    Private Sub UbitM(ByVal srok As Integer)
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                KM(BM(i, 2), 0) = -3
            End If
            If BV(i, 2) > -1 Then
                If KV(BV(i, 2), 0) > 0 And KV(BV(i, 2), 0) < 14 Then
                    KV(BV(i, 2), 1) = srok
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the code of every slotted card on both sides to -3, which DrawPole then leaves out of
    ''' OstatokM and OstatokV.
    ''' </summary>
    Private Sub UbitVse()
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                KM(BM(i, 2), 0) = -3
            End If

            If BV(i, 2) > -1 Then
                KV(BV(i, 2), 0) = -3
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of UbitM: the opponent's slotted cards become -3, and the player's slotted cards with
    ''' codes 1 to 13 get srok in column 1, which DrawKart shows as that many dots.
    ''' </summary>
    Private Sub UbitV(ByVal srok As Integer)
        For i = 0 To 3
            If BV(i, 2) > -1 Then
                KV(BV(i, 2), 0) = -3
            End If
            If BM(i, 2) > -1 Then
                If KM(BM(i, 2), 0) > 0 And KM(BM(i, 2), 0) < 14 Then
                    KM(BM(i, 2), 1) = srok
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties all four slots on both sides. Each slotted card's column 2 is set to -3 first, while
    ''' BM and BV still hold its index. A player card also has its drawing position (columns 3 and
    ''' 4) reset to its home position (columns 5 and 6). Opponent cards need no reset because
    ''' DrawKartV draws them at slot coordinates.
    ''' </summary>
    Private Sub ZeroBoy()
        For i = 0 To 3
            If BM(i, 2) > -1 Then
                KM(BM(i, 2), 2) = -3
                KM(BM(i, 2), 3) = KM(BM(i, 2), 5)
                KM(BM(i, 2), 4) = KM(BM(i, 2), 6)
            End If
            If BV(i, 2) > -1 Then
                KV(BV(i, 2), 2) = -3
            End If
            BM(i, 2) = -3
            BV(i, 2) = -3
        Next
    End Sub

    Private Sub DrawPole()
        ' Draws the board and, as a side effect on every call, recomputes pointM, pointV, kartBM,
        ' kartBV, OstatokM, OstatokV, TurmaM and TurmaV and clamps Boy. Other routines read these
        ' values afterwards.
        spriteBatch.Draw(PoleT, Vector2.Zero, New Rectangle(0, 0, 800, 480), Color.White)
        spriteBatch.Draw(PoleT, New Vector2(700, 0), New Rectangle(100, 500, 110, 40), Color.FromNonPremultiplied(255, 255, 255, 174))
        ' The 108-pixel button at the lower right has three looks: one for scene 7, one for scenes
        ' 10, 18 and 21, and a dimmed, half-transparent one for every other board scene.
        If Scene = 7 Then
            spriteBatch.Draw(PoleT, New Vector2(84 * 7 + 33, 85 * 3 + 18), New Rectangle(240, 485, 108, 108), Color.White)
        ElseIf Scene = 10 Or Scene = 18 Or Scene = 21 Then
            spriteBatch.Draw(PoleT, New Vector2(84 * 7 + 33, 85 * 3 + 18), New Rectangle(480, 485, 108, 108), Color.White)
        Else
            spriteBatch.Draw(PoleT, New Vector2(84 * 7 + 33, 85 * 3 + 18), New Rectangle(360, 485, 108, 108), Color.FromNonPremultiplied(180, 180, 180, 127))
        End If
        'Block locik
        pointM = 0
        pointV = 0
        kartBM = 0
        kartBV = 0
        ' The totals start from zero on every call. A slotted card with code 1 to 9 adds its own
        ' code, code 14 adds its stored roll, and any other code adds nothing but still counts
        ' toward kartBM or kartBV. Example: player slots with codes 3, 14 (roll 6) and 12 give
        ' pointM 9 and kartBM 3.
        For i = 0 To 3
            spriteBatch.Draw(KarT, New Vector2(BM(i, 0), BM(i, 1)), New Rectangle(210, 200, 55, 80), Color.LightBlue)
            If BM(i, 2) > -1 Then
                'opred chislo M   3        
                If KM(BM(i, 2), 0) > 0 And KM(BM(i, 2), 0) < 10 Then
                    pointM = pointM + CInt(KM(BM(i, 2), 0))
                ElseIf KM(BM(i, 2), 0) = 14 Then
                    pointM = pointM + CInt(KM(BM(i, 2), 7))
                End If
                kartBM = kartBM + 1
            End If
            If BV(i, 2) > -1 Then
                'opred chislo v
                If KV(BV(i, 2), 0) > 0 And KV(BV(i, 2), 0) < 10 Then
                    pointV = pointV + CInt(KV(BV(i, 2), 0))
                ElseIf KV(BV(i, 2), 0) = 14 Then
                    pointV = pointV + CInt(KV(BV(i, 2), 3))
                End If
                kartBV = kartBV + 1
            End If
            spriteBatch.Draw(KarT, New Vector2(BV(i, 0), BM(i, 1)), New Rectangle(210, 200, 55, 80), Color.LightCoral)
            If BV(i, 2) > -1 Then
                'nautri
                DrawKartV(BV(i, 2), BV(i, 0), BV(i, 1))

                If Scene = 8 Or Scene = 9 Then
                    ' Clamped because CByte raises an OverflowException on a negative value. The
                    ' cover's alpha follows tA as scene 9 lowers it.
                    If tA < 0 Then
                        tA = 0
                    End If
                    spriteBatch.Draw(KarT, New Vector2(BV(i, 0), BM(i, 1)), New Rectangle(0, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, CByte(tA)))
                End If
            End If
        Next

        ' Draws placeholders at the home positions of all twelve player cards, before the cards
        ' themselves so the cards land on top.
        For i = 0 To 11
            spriteBatch.Draw(KarT, New Vector2(KM(i, 5), KM(i, 6)), New Rectangle(210, 200, 55, 80), Color.White)
        Next

        ' Cards with a negative code (removed) are left out of the Ostatok counts, and TurmaM and
        ' TurmaV count the remaining cards whose column 1 is above zero. DrawKart(i) runs before
        ' the count because it can reset a player card's column 1 to 0.
        OstatokM = 0
        OstatokV = 0
        TurmaM = 0
        TurmaV = 0
        'DrawKart
        For i = 0 To 11
            DrawKart(i)
            If KM(i, 0) > -1 Then
                OstatokM = OstatokM + 1
                If KM(i, 1) > 0 Then
                    TurmaM = TurmaM + 1
                End If
            End If
            If KV(i, 0) > -1 Then
                OstatokV = OstatokV + 1
                If KV(i, 1) > 0 Then
                    TurmaV = TurmaV + 1
                End If
            End If
        Next

        spriteBatch.DrawString(sFb, OstatokM.ToString + "/" + TurmaM.ToString, New Vector2(297, 3), Color.FromNonPremultiplied(250, 250, 250, 127))
        spriteBatch.DrawString(sFb, OstatokV.ToString + "/" + TurmaV.ToString, New Vector2(550, 3), Color.FromNonPremultiplied(250, 250, 250, 127))

        'boy dotron
        If Boy < -1 Then
            Boy = -1
        End If
        ' Boy is kept within -1 to 11, one step past each end, so KonecRaunda still sees 11 or -1.
        If Boy > 11 Then
            Boy = 11
        End If

        ' Eleven markers are drawn. Those below Boy use one style, those above use another, and
        ' the one equal to Boy is larger and raised. Example: Boy 3 gives markers 0 to 2 in the
        ' first style, 3 large and 4 to 10 in the second; Boy -1 or 11 shows no large marker.
        For i = 0 To 10
            If i < Boy Then
                spriteBatch.Draw(PoleT, New Vector2(i * 70.0F + 30, 409), New Rectangle(0, 489, 31, 31), Color.White)
            ElseIf i > Boy Then
                spriteBatch.Draw(PoleT, New Vector2(i * 70.0F + 30, 409), New Rectangle(40, 489, 31, 31), Color.White)
            ElseIf i = Boy Then
                spriteBatch.Draw(PoleT, New Vector2(i * 70.0F + 16, 381), New Rectangle(0, 530, 63, 63), Color.White)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws opponent card nom at (x, y): a half-transparent shadow offset by 5 pixels, then the
    ''' face for its code from the top row of KarT, each code 70 pixels further right. Negative
    ''' codes get a face of their own, and a code with no Case draws nothing. Once Scene is past 7,
    ''' code 14 adds a badge with its roll from column 3.
    ''' </summary>
    Private Sub DrawKartV(ByVal nom As Integer, ByVal x As Single, ByVal y As Single)
        'ego nom 0-11 x,y  pravogo poli
        Select Case KV(nom, 0)
            Case Is < 0
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(770, 0, 55, 80), Color.White)
            Case 0
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(0, 0, 55, 80), Color.White)
            Case 1
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(70, 0, 55, 80), Color.White)
            Case 2
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(140, 0, 55, 80), Color.White)
            Case 5
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(210, 0, 55, 80), Color.White)
            Case 6
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(280, 0, 55, 80), Color.White)
            Case 7
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(350, 0, 55, 80), Color.White)
            Case 9
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(420, 0, 55, 80), Color.White)
            Case 12
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(490, 0, 55, 80), Color.White)
            Case 13
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(560, 0, 55, 80), Color.White)
            Case 14
                spriteBatch.Draw(KarT, New Vector2(x + 5, y + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(x, y), New Rectangle(630, 0, 55, 80), Color.White)
                If Scene > 7 Then
                    spriteBatch.Draw(KarT, New Vector2(x + 38, y + 1), New Rectangle(780, 210, 18, 18), Color.White)
                    spriteBatch.DrawString(sFb, KV(nom, 3).ToString, New Vector2(x + 41, y - 1.5F), Color.FromNonPremultiplied(210, 0, 0, 180))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws player card nom at its current position (columns 3 and 4), using the second row of
    ''' KarT (y 95).
    ''' </summary>
    Private Sub DrawKart(ByVal nom As Integer)
        'nulevye  nom 0-11
        If KM(nom, 1) > 0 Then
            ' A card with column 1 above zero and code 1 to 9 or 13 is drawn only with a separate
            ' face and one 6-pixel dot per unit, 7 pixels apart. For any other code, column 1 is
            ' reset to 0 here and the card is drawn normally. Example: code 12 with column 1 = 5
            ' becomes column 1 = 0.
            If (KM(nom, 0) > 0 And KM(nom, 0) < 10) Or KM(nom, 0) = 13 Then
                'vmeste
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(700, 95, 55, 80), Color.White)
                For i = 1 To KM(nom, 1)
                    spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 9 + i * 7, KM(nom, 4) + 7), New Rectangle(770, 210, 6, 6), Color.White)
                Next
                Return
            Else
                KM(nom, 1) = 0
            End If
        End If

        Select Case KM(nom, 0)
            ' A removed card (negative code) gets a faded grey face.
            Case Is < 0
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(770, 95, 55, 80), Color.FromNonPremultiplied(210, 210, 210, 210))
            Case 0
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(0, 95, 55, 80), Color.White)
            Case 1
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(70, 95, 55, 80), Color.White)
            Case 2
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(140, 95, 55, 80), Color.White)
            Case 5
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(210, 95, 55, 80), Color.White)
            Case 6
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(280, 95, 55, 80), Color.White)
            Case 7
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(350, 95, 55, 80), Color.White)
            Case 9
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(420, 95, 55, 80), Color.White)
            Case 12
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(490, 95, 55, 80), Color.White)
            Case 13
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(560, 95, 55, 80), Color.White)
            Case 14
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 5, KM(nom, 4) + 5), New Rectangle(280, 200, 55, 80), Color.FromNonPremultiplied(255, 255, 255, 99))
                spriteBatch.Draw(KarT, New Vector2(KM(nom, 3), KM(nom, 4)), New Rectangle(630, 95, 55, 80), Color.White)
                ' The roll badge shows only after scene 7 and only for a card in a slot (column 2
                ' not negative), and it reads column 7.
                If Scene > 7 And KM(nom, 2) > -1 Then
                    spriteBatch.Draw(KarT, New Vector2(KM(nom, 3) + 1, KM(nom, 4) + 1), New Rectangle(780, 210, 18, 18), Color.White)
                    spriteBatch.DrawString(sFb, KM(nom, 7).ToString, New Vector2(KM(nom, 3) + 3.5F, KM(nom, 4) - 1.5F), Color.FromNonPremultiplied(210, 0, 0, 180))
                End If
        End Select
    End Sub

    Private Sub HodVraga()
        ' Restarts slot filling at slot 0, then calls ViborKartVraga once per requested card, with
        ' a draw of 5 remapped to 2 and 6 to 3. If Rnd is a System.Random, whose upper bound is
        ' exclusive, draws of 1 to 6 become 1 to 4 cards, with 2 and 3 twice as likely as 1 and 4.
        nomerViboraV = 0
        Dim kskart As Integer = Rnd.Next(1, 7)
        If kskart = 5 Then
            kskart = 2
        End If
        If kskart = 6 Then
            kskart = 3
        End If
        If kskart = 7 Then
            kskart = 4
        End If
        For i = 1 To kskart
            ViborKartVraga()
        Next
    End Sub
    Private Sub ViborKartVraga()
        ' Fills the next slot with the lowest-index opponent card that is not already slotted
        ' (column 2 negative), not removed (code 0 or above) and has column 1 below 1, and links
        ' card and slot both ways. If no card qualifies, nothing is filled, so the opponent may
        ' play fewer cards than HodVraga asked for.
        For i = 0 To 11
            If KV(i, 2) < 0 Then
                If KV(i, 0) > -1 And KV(i, 1) < 1 Then
                    KV(i, 2) = nomerViboraV
                    BV(nomerViboraV, 2) = i
                    nomerViboraV = nomerViboraV + 1
                    Return
                End If
            End If
        Next
    End Sub

End Module
