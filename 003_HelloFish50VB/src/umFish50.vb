' Declares the constants and native entry points for driving a controller through umFish50.DLL. A
' caller first opens the controller with txOpenController, then passes a controller id and a
' zero-based input, counter, motor or output index to the read and write functions, and finishes
' with txCloseController. Each function is a DllImport stub whose empty body never runs; the
' runtime forwards the call to the export with the exact same name. Results come back as signed
' Integer, so the unsigned ctxError has to be compared after masking.
Imports System.Runtime.InteropServices


''' <summary>
''' Holds only shared constants and static declarations, so callers reach its members through
''' Imports without creating an instance.
''' </summary>
Public Class umFish50

    'Interface fuer umFish50

    '''Grundwerte
    Public Const ctxError As UInt32 = &HE000C001UI
    ''' <summary>
    ''' ctxOff is also the OnOff level that turns an output dark in txSetLamp.
    ''' </summary>
    Public Const ctxOff As  Integer = 0
    Public Const ctxOn As  Integer = 1
    ''' <summary>
    ''' ctxLeft shares the value 1 with ctxOn, so the two are interchangeable wherever an Integer is
    ''' expected.
    ''' </summary>
    Public Const ctxLeft As  Integer = 1
    Public Const ctxRight As  Integer = 2
    ''' <summary>
    ''' ctxFull and ctxHalf are OnOff levels for txSetLamp; HelloFish50 switches its lamps between
    ''' ctxFull and ctxOff.
    ''' </summary>
    Public Const ctxFull As  Integer=  512
    Public Const ctxHalf As  Integer = 444


    'Controller : Main ist Hauptcontroller, ext1 weitere, soweit vorhanden
    Public Const ctxMain As Integer = 0
    ''' <summary>
    ''' Controller ids start at 0 for the main controller, so the first extension is 1.
    ''' </summary>
    Public Const ctxExt1 As Integer = 1

    'Die Eingaenge I1...I12
    Public Const ctxI1 As Integer = 0
    Public Const ctxI2 As Integer = 1
    ''' <summary>
    ''' Input indices are zero-based: In is passed as n minus 1, so I3 becomes 2.
    ''' </summary>
    Public Const ctxI3 As Integer = 2
    Public Const ctxI4 As Integer = 3
    Public Const ctxI5 As Integer = 4
    Public Const ctxI6 As Integer = 5
    Public Const ctxI7 As Integer = 6
    Public Const ctxI8 As Integer = 7
    Public Const ctxI9 As Integer = 8
    Public Const ctxI10 As Integer = 9
    Public Const ctxI11 As Integer = 10
    Public Const ctxI12 As Integer = 11

    'Die Zaehler C1...C4
    Public Const ctxC1 As Integer = 0
    ''' <summary>
    ''' Counter indices use the same zero-based scheme, with C2 passed as 1.
    ''' </summary>
    Public Const ctxC2 As Integer = 1
    Public Const ctxC3 As Integer = 2
    Public Const ctxC4 As Integer = 3

    'Die Motoren M1...M4
    Public Const ctxM1 As Integer = 0
    ''' <summary>
    ''' Motor indices run the same way, from M1 at 0 to M4 at 3.
    ''' </summary>
    Public Const ctxM2 As Integer = 1
    Public Const ctxM3 As Integer = 2
    Public Const ctxM4 As Integer = 3

    'Die Ausgaenge O1...O8 (fuer Controller Default)
    Public Const ctxO1 As Integer =  0
    Public Const ctxO2 As Integer =  1
    Public Const ctxO3 As Integer =  2
    Public Const ctxO4 As Integer =  3
    ''' <summary>
    ''' O5 is index 4 and O6 is index 5; these are the two lamps that HelloFish50 alternates.
    ''' </summary>
    Public Const ctxO5 As Integer =  4
    Public Const ctxO6 As Integer =  5
    Public Const ctxO7 As Integer =  6
    Public Const ctxO8 As Integer =  7
    '----------------------------------------------

    ' Initialisieren
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txOpenController(ByVal ComNr As Integer) As Integer    '/* Initialize Interface*/
    End Function
    ''' <summary>
    ''' Called after a successful txOpenController and before the program ends, as HelloFish50 does
    ''' after its final lamp reset.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txCloseController() As Integer '/* Close the Interface*/
    End Function

    '---------------------------------------------------

    ' Lesen
    '  input = ctxI1,    ctxI2,    ctxI3,
    '          ctxI4,    ctxI5,    ctxI6,
    '          ctxI7,    ctxI8,    ctxI9,
    '          ctxI10,   ctxI11,   ctxI12
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetAnalog(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer  '/* Analogwerte */
    End Function
    ''' <summary>
    ''' txGetAnalog through txClearCounter all take the controller id first and the zero-based index
    ''' second, so the argument order decides which port is read.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetDistance(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer  '/* Analogwerte */
    End Function
    ''' <summary>
    ''' HelloFish50 treats a result of zero as not pressed and keeps polling until it turns nonzero.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetInput(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer  '/* Digitalwerte */
    End Function
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetTrack(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer '/* 0,1 Bump-Taster*/
    End Function
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetVoltage(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer '/* Akkuspannung*/
    End Function
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetCounter(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer
    End Function
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txClearCounter(ByVal ctrId As Integer, ByVal inpNr As Integer) As Integer
    End Function

    '--------------------------------------------------
    ' Schreiben
    'output = ctxO1,    ctxO2,    ctxO3,
    '         ctxO4,    ctxO5,    ctxO6,
    '         ctxO7,    ctxO8
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txSetLamp(ByVal ctrId As Integer, ByVal outNr As Integer, ByVal OnOff As Integer) As Integer '/* 512 full, 444 part, 0 off */
    End Function
    ''' <summary>
    ''' Takes direction and speed as separate arguments, unlike txSetLamp, which takes a single
    ''' OnOff level.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txSetMotor(ByVal ctrId As Integer, ByVal outNr As Integer, ByVal dir As Integer, ByVal speed As Integer) As Integer
    End Function
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txStartMotor(ByVal ctrId As Integer, ByVal outNr As Integer, ByVal dir As Integer, ByVal speed As Integer, ByVal iCount As Integer) As Integer
    End Function
    ''' <summary>
    ''' Takes a motor index in motNr, which matches the ctxM1 to ctxM4 constants.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txIsMotorReady(ByVal ctrId As Integer, ByVal motNr As Integer) As Integer
    End Function

    '------------------------
    'Kleine helfer
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Sub txSleep(ByVal mSek As Integer) ' Warten in mSek
    End Sub

    ''' <summary>
    ''' Takes no controller id, unlike the read and write functions above.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txEsc() As Integer '/* Esc-Taste */
    End Function
    ''' <summary>
    ''' Returns a signed Integer, like the other functions in this class.
    ''' </summary>
    <DllImport("umFish50.DLL", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function txGetTickCount() As Integer '/* holt GetTickCount */
    End Function

End Class
