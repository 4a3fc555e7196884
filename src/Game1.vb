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
End Class
