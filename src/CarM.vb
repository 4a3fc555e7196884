''' <summary>
''' The car that crosses the board after a won (DrawCarR, left to right) or lost (DrawCarL, right
''' to left) round. VicL is set by ProverkaUrovny: 1, -1, or 0 when nobody won the round.
''' </summary>
Module CarM
    Public VicL As Integer
    Public CarPut As Single = 0     'пройденный путь машины

    Sub DrawCarR()
        DrawCar(CarPut - 250)
    End Sub

    Sub DrawCarL()
        DrawCar(800 - CarPut)
    End Sub

    ''' <summary>
    ''' The car is 250 wide, so it has left the board after 1050 px; then the round ends.
    ''' </summary>
    Private Sub DrawCar(ByVal x As Single)
        spriteBatch.Draw(KarT, New Vector2(x, 190), New Rectangle(0, 310, 250, 90), Color.White)
        CarPut = CarPut + 0.75F * fps
        If CarPut > 1050 Then
            CarPut = 0
            KonecRaunda()
        End If
    End Sub
End Module
