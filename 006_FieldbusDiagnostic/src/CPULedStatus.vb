''' <summary>
''' One LED of the CPU as read from the diagnostic list 0x74: its id (1 SF, 4 RUN, 5 STOP, 11 BF1, 12 BF2),
''' whether it is lit and how it blinks.
''' </summary>
Public Class CPULedStatus

    Enum BlinkingEnum
        NoBlinking = 0
        Fast = 1
        Slow = 2
    End Enum

    Public Property ID As Integer
    Public Property TurnedOn As Boolean
    Public Property Blinking As BlinkingEnum

End Class
