''' <summary>
''' One game window for all tests, run for a frame so that LoadContent has loaded the textures,
''' fonts and sounds. The tests share the program's modules, so they run one at a time.
''' </summary>
Public Class IgraFixture
    Implements IDisposable
    Public ReadOnly Game As New Game1()

    Public Sub New()
        Game.RunOneFrame()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Game.Dispose()
    End Sub
End Class

<CollectionDefinition("Igra")>
Public Class IgraCollection
    Implements ICollectionFixture(Of IgraFixture)
End Class
