' Waits for the I3 button on the main controller, then blinks outputs O5 and O6 alternately ten
' times. It opens the controller on COM4 before any call and closes it at the end.
Imports HelloFish50VB.umFish50


Module HelloFish50

Sub Main()
    Dim ctrlRes As Integer = 0

    Console.WriteLine("HelloFish50-Test an COM4 gestartet")

    ctrlRes = txOpenController(4)
    ' CLng widens the signed result and the mask keeps its low 32 bits, so -1 becomes 4294967295
    ' and can equal the unsigned ctxError.
    If (CLng(ctrlRes) And &HFFFFFFFFL) = ctxError Then
        Console.WriteLine("OpenError")
        Console.Read()
        Exit Sub
    End If

    'warte auf betätigen des Tasters
    Console.WriteLine("--- Zum Blinken : I3-Taster")
    Do
        txSleep(44)
    Loop While txGetInput(ctxMain, ctxI3) = 0

    'jetzt geht's los
    Console.WriteLine("Bei der Arbeit")

    Dim i As Integer
    ' Each round lights O5 for 444 ms and then O6 for 333 ms, so ten rounds take about 7.8
    ' seconds.
    For i = 1 To 10
        Console.WriteLine("Runde : " & i)
        txSetLamp(ctxMain, ctxO5, ctxFull)
        txSetLamp(ctxMain, ctxO6, ctxOff)
        txSleep(444)

        txSetLamp(ctxMain, ctxO5, ctxOff)
        txSetLamp(ctxMain, ctxO6, ctxFull)
        txSleep(333)
    Next

    'Ausgangszustand
    txSetLamp(ctxMain, ctxO6, ctxOff)

    Console.WriteLine("Das war's")

    txCloseController()
    Console.WriteLine("--- FINIS : Enter-Taste ---")
    Console.Read()

End Sub

End Module
