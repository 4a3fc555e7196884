''' <summary>
''' Runs the game window: it sets an 800 by 480 back buffer, loads the textures, fonts and sounds
''' into shared module fields, starts the looping music, and turns each frame's input into calls on
''' the scene-driven game logic. Update stores the cursor in tM and the frame time in fps, then
''' calls Klik and Escape only on the frame the button or key goes down. Klik and Escape act on the
''' shared Scene number: 3 is the menu, 7 play, 10 the revealed round, 27 pause, 30 rules, and 18
''' and 21 the end of a won or lost game. Draw wraps the shared DrawGame in one sprite batch.
''' </summary>
Public Class Game1
    Inherits Game

    Public Sub New()
        graphics = New GraphicsDeviceManager(Me)
        graphics.PreferredBackBufferWidth = 800
        graphics.PreferredBackBufferHeight = 480
        Content.RootDirectory = "Content"
        IsMouseVisible = True
    End Sub

    Protected Overrides Sub LoadContent()
        spriteBatch = New SpriteBatch(GraphicsDevice)
        MenuT = Content.Load(Of Texture2D)("Menu")
        PoleT = Content.Load(Of Texture2D)("Pole")
        KarT = Content.Load(Of Texture2D)("Kar")
        FonsT = Content.Load(Of Texture2D)("Fons")
        sFs = Content.Load(Of SpriteFont)("sFs")
        sFb = Content.Load(Of SpriteFont)("sFb")
        KartaS = Content.Load(Of SoundEffect)("Karta")
        TapS = Content.Load(Of SoundEffect)("Tap")
        EndS = Content.Load(Of SoundEffect)("End")
        HahS = Content.Load(Of SoundEffect)("Hah")
        MonS = Content.Load(Of SoundEffect)("Mon")
        StarS = Content.Load(Of SoundEffect)("Star")
        CopS = Content.Load(Of SoundEffect)("Cop")
        MuzS = Content.Load(Of SoundEffect)("Muz")
        ' The level is set before the music instance is created and played, so the looping music
        ' starts at that level too.
        SoundEffect.MasterVolume = Zvuk
        MuzM = MuzS.CreateInstance()
        MuzM.IsLooped = True
        MuzM.Play()
    End Sub

    Protected Overrides Sub Draw(ByVal gameTime As GameTime)
        GraphicsDevice.Clear(Color.Black)
        spriteBatch.Begin()
        DrawGame()
        spriteBatch.End()
        MyBase.Draw(gameTime)
    End Sub

    Private EscNaj As Boolean = False

    Protected Overrides Sub Update(ByVal gameTime As GameTime)
        ' This is the length of the last frame in milliseconds, not a frame rate. CarM moves the
        ' car 0.75 px for each millisecond, so its 1050 px run lasts about 1400 ms.
        fps = CSng(gameTime.ElapsedGameTime.TotalMilliseconds)
        Dim mysh = Mouse.GetState()
        tM = New Vector2(mysh.X, mysh.Y)
        ' A press acts once, on the frame the button or key goes down.
        If mysh.LeftButton = ButtonState.Pressed Then
            If Not Naj Then Klik()
            Naj = True
        Else
            Naj = False
        End If
        Dim esc = Keyboard.GetState().IsKeyDown(Keys.Escape)
        If esc And Not EscNaj Then Escape()
        EscNaj = esc
        MyBase.Update(gameTime)
    End Sub

    Private Function Knopka(ByVal x As Single, ByVal y As Single, ByVal w As Integer, ByVal h As Integer) As Boolean
        ' Returns true when the cursor stored in tM lies in the w by h box whose corner is at x,
        ' y. Every button test in Klik goes through this check.
        Return New Rectangle(CInt(x), CInt(y), w, h).Contains(tM)
    End Function

    Public Sub Escape()
        Select Case Scene
            Case 3
                Me.Exit()
            Case 7
                Scene = 27
            Case 27
                Scene = 7
        End Select
    End Sub

    ''' <summary>
    ''' A click at tM on what the current scene draws there.
    ''' </summary>
    Public Sub Klik()
        Select Case Scene
            Case 3
                If Knopka(84, 185, 270, 60) Then
                    TapS.Play()
                    GameNewPorovnu()
                    Scene = 7
                    StarS.Play()
                ElseIf Knopka(84, 255, 270, 60) Then
                    TapS.Play()
                    Scene = 30
                ElseIf Knopka(84, 325, 270, 60) Then
                    TapS.Play()
                    OpenWWW()
                ElseIf Knopka(84, 395, 270, 60) Then
                    TapS.Play()
                    Me.Exit()
                End If
            Case 7
                ' A held, free hand card goes into the next empty slot; a card in a slot goes home.
                For i = 0 To 11
                    If Knopka(KM(i, 3), KM(i, 4), 55, 80) Then
                        Dim slot = NomerBoyM()
                        If KM(i, 2) > -1 Then
                            ' Column 2 links a card and its slot in both directions, so both ends
                            ' are cleared to -3, and the card returns to the home spot stored in
                            ' columns 5 and 6.
                            BM(KM(i, 2), 2) = -3
                            KM(i, 2) = -3
                            KM(i, 3) = KM(i, 5)
                            KM(i, 4) = KM(i, 6)
                        ElseIf KM(i, 0) > -1 And KM(i, 1) < 1 And slot > -1 Then
                            KM(i, 2) = slot
                            BM(slot, 2) = i
                            KM(i, 3) = BM(slot, 0)
                            KM(i, 4) = BM(slot, 1)
                            KartaS.Play()
                        End If
                        ' Stops at the first card hit, so the same click does not also press the
                        ' round button.
                        Return
                    End If
                Next
                If Knopka(621, 273, 108, 108) Then
                    ' Scene 8 then advances over later frames to scene 10, and by then tA has
                    ' fallen to 0.
                    tA = 255
                    Scene = 8
                End If
            Case 10
                If Knopka(621, 273, 108, 108) Then
                    SrokMinus()
                    ProverkaUrovny()
                    ' A result of 1 or -1 shows the car scene first, and the end of the car's run
                    ' calls KonecRaunda. A result of 0 ends the round at once.
                    Select Case CarM.VicL
                        Case 1
                            Scene = 12
                            CopS.Play()
                        Case -1
                            Scene = 15
                            CopS.Play()
                        Case Else
                            KonecRaunda()
                    End Select
                End If
            Case 18, 21
                If Knopka(621, 273, 108, 108) Then Scene = 3
            Case 27
                If Knopka(480, 35, 270, 60) Then
                    TapS.Play()
                    Scene = 7
                ElseIf Knopka(480, 105, 270, 60) Then
                    TapS.Play()
                    Scene = 3
                ElseIf Knopka(688, 183, 80, 105) Then
                    TapS.Play()
                    ' The level drops by a quarter and wraps to full: 0.25 gives 0, then 0 gives
                    ' 1.
                    Zvuk = If(Zvuk > 0, Zvuk - 0.25F, 1)
                    SoundEffect.MasterVolume = Zvuk
                End If
            Case 30
                If Knopka(534, 99, 270, 60) Then
                    TapS.Play()
                    Scene = 3
                End If
        End Select
    End Sub
End Class
