' Main reads the stored win count, game count and sound level, runs Game1, then writes them back
' once the game window closes. ResursGame holds the global state that the rest of the game shares:
' graphics objects, sounds, textures, fonts, the deck, both hands and both discard piles.
' GameNewPorovnu resets every slot, refills the 36-card deck and deals 12 random cards to each
' side. Each dealt card is marked -3 in Koloda so it cannot be dealt twice. SrokMinus and
' KartIgrokov then update and count the hands during play.
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Graphics

#If WINDOWS Or LINUX Then
''' <summary>
''' The main class.
''' </summary>
Module Program
    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    <STAThread>
    Sub Main(args As String())
        ' LoadGame runs before Game1 is created, so POBED, IGR and Zvuk already hold their stored
        ' values when the game starts.
        LoadGame()
        Using game = New Game1()
            game.Run()
        End Using
        SaveGame()
    End Sub
End Module
#End If

Module ResursGame
    ''' <summary>
    ''' The settings file sits in the current user's application data folder and is shared by
    ''' LoadGame and SaveGame.
    ''' </summary>
    Public FilR As New IniFile(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\date.ini")

    Public assemblyVersion As String = "v." + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() + "." + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString()

    Public WithEvents graphics As GraphicsDeviceManager
    Public WithEvents spriteBatch As SpriteBatch

    Public Rnd As Random = New Random

    Public fps As Single
    Public Scene As Integer = 3
    Public fullS As Integer = 0
    Public tM As Vector2        'тачка курсора в уме
    Public Naj As Boolean = False

    Public KartaS As SoundEffect    'звуки
    Public TapS As SoundEffect
    Public EndS As SoundEffect
    Public HahS As SoundEffect
    Public MonS As SoundEffect
    Public StarS As SoundEffect
    Public CopS As SoundEffect
    Public MuzS As SoundEffect
    Public MuzM As SoundEffectInstance

    Public MenuT As Texture2D       'текстуры
    Public PoleT As Texture2D
    Public KarT As Texture2D
    Public FonsT As Texture2D

    Public sFs As SpriteFont
    Public sFb As SpriteFont

    ''' <summary>
    ''' Each of the 36 entries holds a card value, and -3 marks a card already dealt.
    ''' </summary>
    Public Koloda(35) As Single     'Колода
    ''' <summary>
    ''' Each of the 12 rows is a hand slot. Column 0 holds the card value, or -3 when empty, and
    ''' column 1 holds the countdown that SrokMinus lowers. Columns 3-4 hold the slot position, 5-6
    ''' the target position and 7 a speed. KV uses only columns 0-4.
    ''' </summary>
    Public KM(11, 7) As Single      'Моя
    Public KV(11, 4) As Single      'Врага
    ''' <summary>
    ''' There are four rows per pile: columns 0-1 hold the position and column 2 holds a card value,
    ''' or -3 when empty.
    ''' </summary>
    Public BM(3, 2) As Single       'битая Моя
    Public BV(3, 2) As Single       'битая Врага


    Public Boy As Integer = 5       'какрта которую играют, или будут бить, или уже битая, короче знак активности
    Public pointM As Integer        'Окторавка камня в бит М 0-3
    Public pointV As Integer        'Окторавка камня в бит В 0-3
    Public kartBM As Integer        'Кол-во побитых карт М
    Public kartBV As Integer        'Кол-во побитых карт В
    Public OstatokM As Integer      'на руках (кол М)
    Public OstatokV As Integer      'на руках (кол В)
    Public TurmaM As Integer        'В кутузке (кол М)
    Public TurmaV As Integer        'В кутузке (кол В)
    Public nomerViboraV As Integer = 0

    Public tA As Single = 0         'таймЕр(секунды)

    Public Zvuk As Single = 0.75
    Public IGR As Integer
    Public POBED As Integer

    ''' <summary>
    ''' Finds the first free discard slot of the player, one whose column 2 is negative, and returns
    ''' -3 when all four are filled. For example, BM(0,2)=5 and BM(1,2)=-3 returns 1.
    ''' </summary>
    Function NomerBoyM() As Integer
        Dim i As Integer
        For i = 0 To 3
            If BM(i, 2) < 0.0F Then
                Return i
            End If
        Next
        Return -3
    End Function

    Sub GameNewPorovnu()
        ' Slots must be cleared and the deck refilled before dealing, so that all 24 cards come
        ' from a full deck with none repeated.
        ZeroKolods()
        KolodaNew()
        For Kart As Integer = 0 To 11
            MoiKarti(Kart)
            VragKarti(Kart)
        Next
        Boy = 5
    End Sub
    Private Function MoiKarti(ByVal nom As Integer) As Boolean
        Dim ret As Boolean = False
        ' A slot already marked -3 makes the function call itself again for the same nom until it
        ' finds an undealt card. With only 24 of 36 cards dealt, such a card always exists.
        Dim nn As Integer = Rnd.Next(36)
        If nn > 35 Then nn = 35
        If Koloda(nn) > -1 Then
            KM(nom, 0) = Koloda(nn)
            ' Marking the slot keeps the other side's draws from picking the same card.
            Koloda(nn) = -3
            ret = True
        Else
            MoiKarti(nom)
        End If
        Return ret
    End Function
    Private Function VragKarti(ByVal nom As Integer) As Boolean
        Dim ret As Boolean = False
        Dim nn As Integer = Rnd.Next(36)
        If nn > 35 Then nn = 35
        If Koloda(nn) > -1 Then
            KV(nom, 0) = Koloda(nn)
            Koloda(nn) = -3
            ret = True
        Else
            VragKarti(nom)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' The 36 values repeat: two 0s, six 1s, five 2s, four each of 5, 6 and 7, three 9s, two 12s,
    ''' three 13s and three 14s. All are at least 0, so the dealing test treats each one as
    ''' available.
    ''' </summary>
    Public Sub KolodaNew()
        Koloda(0) = 0.0
        Koloda(1) = 0.0
        Koloda(2) = 1.0
        Koloda(3) = 1.0
        Koloda(4) = 1.0
        Koloda(5) = 1.0
        Koloda(6) = 1.0
        Koloda(7) = 1.0
        Koloda(8) = 2.0
        Koloda(9) = 2.0
        Koloda(10) = 2.0
        Koloda(11) = 2.0
        Koloda(12) = 2.0
        Koloda(13) = 5.0
        Koloda(14) = 5.0
        Koloda(15) = 5.0
        Koloda(16) = 5.0
        Koloda(17) = 6.0
        Koloda(18) = 6.0
        Koloda(19) = 6.0
        Koloda(20) = 6.0
        Koloda(21) = 7.0
        Koloda(22) = 7.0
        Koloda(23) = 7.0
        Koloda(24) = 7.0
        Koloda(25) = 9.0
        Koloda(26) = 9.0
        Koloda(27) = 9.0
        Koloda(28) = 12.0
        Koloda(29) = 12.0
        Koloda(30) = 13.0
        Koloda(31) = 13.0
        Koloda(32) = 13.0
        Koloda(33) = 14.0
        Koloda(34) = 14.0
        Koloda(35) = 14.0
    End Sub
    Private Sub ZeroKolods()
        For i As Integer = 0 To 11
            KM(i, 0) = -3.0     'lic
            KV(i, 0) = -3.0
            KM(i, 1) = 0.0      'Srok
            KV(i, 1) = 0.0
            KM(i, 2) = -3.0
            KV(i, 2) = -3.0
            KM(i, 3) = 0.0      'contar X
            KV(i, 3) = 0.0
            KM(i, 4) = 0.0      'contar Y
            KV(i, 4) = 0.0
            KM(i, 5) = 0.0      'targ X
            KM(i, 6) = 0.0      'targ Y
            KM(i, 7) = 0.0      'velocytU
        Next
        ' Player slots form a 3x4 grid: x is 26 + i*81 (26, 107, 188, 269) and rows lie at y 55,
        ' 165 and 275.
        For i As Integer = 0 To 3
            KM(i, 3) = 26 + i * 81
            KM(i, 4) = 55
        Next
        For i As Integer = 0 To 3
            KM(4 + i, 3) = 26 + i * 81
            KM(4 + i, 4) = 165
        Next
        For i As Integer = 0 To 3
            KM(8 + i, 3) = 26 + i * 81
            KM(8 + i, 4) = 275
        Next
        ' Setting the target equal to the position means no card starts out moving.
        For i As Integer = 0 To 11
            KM(i, 5) = KM(i, 3)
            KM(i, 6) = KM(i, 4)
        Next
        ' Discard slots sit in a column at x 372 for the player and 471 for the opponent, with y =
        ' 21 + i*93.
        For i As Integer = 0 To 3
            BM(i, 0) = 372      'contar X
            BM(i, 1) = 21 + i * 93
            BM(i, 2) = -3
        Next
        For i As Integer = 0 To 3
            BV(i, 0) = 471      'contar X
            BV(i, 1) = 21 + i * 93
            BV(i, 2) = -3
        Next
    End Sub

    Public Sub SrokMinus()  'Уменьшаем на 1 срок пребывания в тюрьме (всем)
        For i As Integer = 0 To 11
            ' Only filled slots with a positive countdown are lowered, and the clamp keeps it at
            ' 0. For example, 0.5 becomes 0, not -0.5.
            If KM(i, 0) > -3.0 AndAlso KM(i, 1) > 0.0 Then
                KM(i, 1) -= 1.0
                If KM(i, 1) < 0.0 Then KM(i, 1) = 0.0
            End If
            If KV(i, 0) > -3.0 AndAlso KV(i, 1) > 0.0 Then
                KV(i, 1) -= 1.0
                If KV(i, 1) < 0.0 Then KV(i, 1) = 0.0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts are rebuilt from zero on each call. A slot counts as held when its value is above -1
    ''' and as jailed when its countdown is also positive. For example, three cards, one with
    ''' countdown 2, gives OstatokM 3 and TurmaM 1.
    ''' </summary>
    Public Sub KartIgrokov()
        OstatokM = 0
        OstatokV = 0
        TurmaM = 0
        TurmaV = 0
        For i As Integer = 0 To 11
            If KM(i, 0) > -1.0 Then
                OstatokM += 1
                If KM(i, 1) > 0.0 Then
                    TurmaM += 1
                End If
            End If
            If KV(i, 0) > -1.0 Then
                OstatokV += 1
                If KV(i, 1) > 0.0 Then
                    TurmaV += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any exception from launching the page through the shell is caught and ignored, so the game
    ''' keeps running.
    ''' </summary>
    Public Sub OpenWWW()
        Try
            System.Diagnostics.Process.Start(New ProcessStartInfo("http://shop.example/mini-games") With {.UseShellExecute = True})
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SaveGame()
        FilR.WriteString("Mafia", "a", "Example Studio")
        FilR.WriteString("Mafia", "w", "www.studio.example")
        FilR.WriteString("Mafia", "s", "support@studio.example")

        FilR.WriteInteger("Mafia", "v", POBED)
        FilR.WriteInteger("Mafia", "g", IGR)
        ' Zvuk is stored as a percentage. A value that is not exactly one of the five steps keeps
        ' the default of 75; for example, 0.5 is stored as 50.
        Dim tzv As Integer = 75

        Select Case Zvuk
            Case 1.0
                tzv = 100
            Case 0.75
                tzv = 75
            Case 0.5
                tzv = 50
            Case 0.25
                tzv = 25
            Case 0.00
                tzv = 0
        End Select

        FilR.WriteInteger("Mafia", "z", tzv)
    End Sub
    Public Sub LoadGame()
        POBED = FilR.GetInteger("Mafia", "v", 0)
        IGR = FilR.GetInteger("Mafia", "g", 0)
        ' A missing key gives 75, and any stored number other than 0, 25, 50, 75 or 100 also loads
        ' as 0.75, so a saved 60 becomes 0.75.
        Dim tzv As Integer = FilR.GetInteger("Mafia", "z", 75)

        Select Case tzv
            Case 100
                Zvuk = 1.0
            Case 75
                Zvuk = 0.75
            Case 50
                Zvuk = 0.5
            Case 25
                Zvuk = 0.25
            Case 0
                Zvuk = 0.0
            Case Else
                Zvuk = 0.75
        End Select
    End Sub
End Module
