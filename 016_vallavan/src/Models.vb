''' <summary>
''' Game, scaffold and weather states; ScaffoldType starts at 1, so 0 is unnamed.
''' </summary>
Public Enum GameState
    Menu = 0
    Playing = 1
    Paused = 2
    GameOver = 3
End Enum

Public Enum ScaffoldType
    Ringlock = 1
    Wedge = 2
End Enum

Public Enum WeatherType
    Clear = 0
    Rain = 1
    Snow = 2
    Wind = 3
    Storm = 4
End Enum
