/*
 * Drives a controller on COM4 through the umFish50 wrapper: open it, stop with a message if the
 * open returns the error code, otherwise wait for input I3, blink outputs O5 and O6 alternately,
 * close it and wait for a key.
 */
using System;
using umFish50;

namespace HelloFish50CS
{
    class Program
    {
        static void Main(string[] args)
        {
            int i = 0;
            Console.WriteLine("HelloFish50-Test an COM4 gestartet");
            i = umFish50.umFish50.txOpenController(4);
            // ctxError is a uint above int.MaxValue, so the unchecked cast reinterprets its bits
            // as a negative int to match txOpenController's int result; a checked cast of this
            // constant would not compile.
            if (i == unchecked((int)umFish50.umFish50.ctxError))
            {
                Console.WriteLine("OpenError");
                Console.Read();
            }
            else
            {
                Console.WriteLine("--- Zum Blinken : I3-Taster");
                // Polls I3 every 44 ms and leaves the loop once the input reads anything other
                // than ctxOff.
                while (umFish50.umFish50.txGetInput(umFish50.umFish50.ctxMain, umFish50.umFish50.ctxI3) == umFish50.umFish50.ctxOff)
                {
                    umFish50.umFish50.txSleep(44);
                }
                Console.WriteLine("Bei der Arbeit");
                // Each pass lights O5 for 444 ms, then O6 for 333 ms, so the ten passes take about
                // 7.8 s.
                for (i = 0; i < 10; i++)
                {
                    umFish50.umFish50.txSetLamp(umFish50.umFish50.ctxMain, umFish50.umFish50.ctxO5, umFish50.umFish50.ctxFull);
                    umFish50.umFish50.txSetLamp(umFish50.umFish50.ctxMain, umFish50.umFish50.ctxO6, umFish50.umFish50.ctxOff);
                    umFish50.umFish50.txSleep(444);
                    umFish50.umFish50.txSetLamp(umFish50.umFish50.ctxMain, umFish50.umFish50.ctxO5, umFish50.umFish50.ctxOff);
                    umFish50.umFish50.txSetLamp(umFish50.umFish50.ctxMain, umFish50.umFish50.ctxO6, umFish50.umFish50.ctxFull);
                    umFish50.umFish50.txSleep(333);
                }
                Console.WriteLine("Das war's");
                umFish50.umFish50.txCloseController();
                Console.WriteLine("--- FINIS : Enter-Taste ---");
                Console.Read();
            }
        }
    }
}
