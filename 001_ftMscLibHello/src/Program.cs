/*
 * Waits for a button press on a controller attached to COM4, then alternately lights two outputs
 * ten times. The calls must run in this order before any read or write: library init, device open,
 * transfer-area start, input configuration. Teardown runs in reverse: stop transfer, close device,
 * close library.
 */
using System;

namespace ftMscLibHello
{
    class Program
    {
        const uint txOK = 0;
        const int txWarten = 44;
        const int ctxMain = 0;
        const int Taster = 2;
        const int LampeRot = 4;
        const int LampeGruen = 5;
        static uint ftHandle;
        static uint errCode;

        static void Main(string[] args)
        {
            short tasterWert = 0;
            bool overrun = false;

            Console.WriteLine("HelloftMscLib-Test an COM4 gestartet");

            ftMscLib.ftxInitLib();
            // The open call writes its error code through the ref argument, and that code is
            // checked against txOK. On failure the program waits for Enter and exits without
            // touching the device.
            ftHandle = ftMscLib.ftxOpenComDevice("COM4", 38400, ref errCode);
            if (errCode != txOK)
            {
                Console.WriteLine("ControllerProblem.Open");
                Console.Read();
                return;
            }
            ftMscLib.ftxStartTransferArea(ftHandle);
            ftMscLib.SetFtUniConfig(ftHandle, ctxMain, Taster, 1, true);
            System.Threading.Thread.Sleep(txWarten);

            Console.WriteLine("--- Zum Blinken : I3-Taster ---");
            // Polls ioId 2, which the prompt calls I3, every txWarten ms and leaves as soon as it
            // reads a nonzero value.
            do
            {
                ftMscLib.GetInIOValue(ftHandle, ctxMain, Taster, ref tasterWert, ref overrun);
                System.Threading.Thread.Sleep(txWarten);
            } while (tasterWert == 0);

            Console.WriteLine("Bei der Arbeit");

            // Each pass takes 444 + 333 = 777 ms, so ten passes blink for about 7.8 seconds.
            for (int i = 0; i < 10; i++)
            {
                ftMscLib.SetOutPwmValues(ftHandle, ctxMain, LampeRot, 512);
                ftMscLib.SetOutPwmValues(ftHandle, ctxMain, LampeGruen, 0);
                System.Threading.Thread.Sleep(444);
                ftMscLib.SetOutPwmValues(ftHandle, ctxMain, LampeRot, 0);
                ftMscLib.SetOutPwmValues(ftHandle, ctxMain, LampeGruen, 512);
                System.Threading.Thread.Sleep(333);
            }
            // The last pass leaves LampeGruen at 512 and LampeRot already at 0, so only green
            // needs clearing.
            ftMscLib.SetOutPwmValues(ftHandle, ctxMain, LampeGruen, 0);

            Console.WriteLine("Das war's");
            ftMscLib.ftxStopTransferArea(ftHandle);
            ftMscLib.ftxCloseDevice(ftHandle);
            ftMscLib.ftxCloseLib();
            Console.WriteLine("--- FINIS : Enter-Taste ---");
            Console.Read();
        }
    }
}
