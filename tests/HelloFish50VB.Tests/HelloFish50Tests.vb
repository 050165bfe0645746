''' <summary>
''' Runs the program end to end and compares its exact standard output and the lamp lines it writes
''' to standard error, once with I3 pressed and once with no COM4 file.
''' </summary>
Public Class HelloFish50Tests

    <Fact>
    Public Sub BlinksTenTimesOnceI3IsPressed()
        Using run As New ProgramRun("I3=0" & vbLf)
            run.PressI3("--- Zum Blinken : I3-Taster")
            Assert.Equal(0, run.Exit())
            Dim rounds = Enumerable.Range(1, 10).Select(Function(i) "Runde : " & i)
            Dim output = {"HelloFish50-Test an COM4 gestartet", "--- Zum Blinken : I3-Taster", "Bei der Arbeit"}.
                Concat(rounds).Concat({"Das war's", "--- FINIS : Enter-Taste ---"})
            Assert.Equal(output, run.Output)
            ' Each round writes four lamp lines, so ten rounds give 40 lines, and a closing O6=0
            ' makes 41.
            Dim blinks = Enumerable.Repeat({"O5=512", "O6=0", "O5=0", "O6=512"}, 10).SelectMany(Function(r) r)
            Assert.Equal(blinks.Append("O6=0"), run.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub SaysSoWhenCom4CannotBeOpened()
        Using run As New ProgramRun(Nothing)
            Assert.Equal(0, run.Exit())
            Assert.Equal({"HelloFish50-Test an COM4 gestartet", "OpenError"}, run.Output)
            Assert.Empty(run.Errors)
        End Using
    End Sub

End Class
