/*
 * Declares constants and P/Invoke entry points for umFish50.DLL, each extern method bound to the
 * DLL export of the same name and taking and returning only ints. Program shows the call order:
 * open a controller, pass a controller id (ctxMain or ctxExt1) and a zero-based input, counter,
 * motor or output index to the other calls, then close it.
 */
using System.Runtime.InteropServices;

namespace umFish50
{
    public class umFish50
    {
        /// <summary>
        /// Kept as uint because the value exceeds int.MaxValue; compare it with the int results
        /// only after an unchecked cast to int, which keeps the same bit pattern.
        /// </summary>
        public const uint ctxError = 0xE000C001;
        /// <summary>
        /// Values overlap: 1 is ctxOn, ctxLeft and the controller id ctxExt1, so its meaning
        /// depends on the parameter it is passed to.
        /// </summary>
        public const int ctxOff = 0, ctxOn = 1, ctxLeft = 1, ctxRight = 2;
        public const int ctxFull = 512, ctxHalf = 444;
        public const int ctxMain = 0, ctxExt1 = 1;
        /// <summary>
        /// Names count from one but values from zero: ctxI3 is 2, the value Program passes to
        /// txGetInput.
        /// </summary>
        public const int ctxI1 = 0, ctxI2 = 1, ctxI3 = 2, ctxI4 = 3,
            ctxI5 = 4, ctxI6 = 5, ctxI7 = 6, ctxI8 = 7, ctxI9 = 8,
            ctxI10 = 9, ctxI11 = 10, ctxI12 = 11;
        public const int ctxC1 = 0, ctxC2 = 1, ctxC3 = 2, ctxC4 = 3;
        public const int ctxM1 = 0, ctxM2 = 1, ctxM3 = 2, ctxM4 = 3;
        public const int ctxO1 = 0, ctxO2 = 1, ctxO3 = 2, ctxO4 = 3,
               ctxO5 = 4, ctxO6 = 5, ctxO7 = 6, ctxO8 = 7;

    [DllImport("umFish50.DLL", EntryPoint = "txOpenController")]
    public static extern int txOpenController(int ComNr);

    [DllImport("umFish50.DLL", EntryPoint = "txCloseController")]
    public static extern int txCloseController();

    [DllImport("umFish50.DLL", EntryPoint = "txGetAnalog")]
    public static extern int txGetAnalog(int ctrId, int inpNr);

    [DllImport("umFish50.DLL", EntryPoint = "txGetDistance")]
    public static extern int txGetDistance(int ctrId, int inpNr);

    [DllImport("umFish50.DLL", EntryPoint = "txGetInput")]
    public static extern int txGetInput(int ctrId, int inpNr);

    [DllImport("umFish50.DLL", EntryPoint = "txGetTrack")]
    public static extern int txGetTrack(int ctrId, int inpNr);

    [DllImport("umFish50.DLL", EntryPoint = "txGetVoltage")]
    public static extern int txGetVoltage(int ctrId, int inpNr);

    [DllImport("umFish50.DLL", EntryPoint = "txGetCounter")]
    public static extern int txGetCounter(int ctrId, int cntNr);

    [DllImport("umFish50.DLL", EntryPoint = "txClearCounter")]
    public static extern int txClearCounter(int ctrId, int cntNr);

    [DllImport("umFish50.DLL", EntryPoint = "txSetLamp")]
    public static extern int txSetLamp(int ctrId, int outNr, int OnOff);

    [DllImport("umFish50.DLL", EntryPoint = "txSetMotor")]
    public static extern int txSetMotor(int ctrId, int motNr, int dir, int speed);

    [DllImport("umFish50.DLL", EntryPoint = "txStartMotor")]
    public static extern int txStartMotor(int ctrId, int motNr, int dir, int speed, int iCount, int robMode);

    [DllImport("umFish50.DLL", EntryPoint = "txIsMotorReady")]
    public static extern int txIsMotorReady(int ctrId, int motNr);

    /// <summary>
    /// The only import here without a result; every other one returns int.
    /// </summary>
    [DllImport("umFish50.DLL", EntryPoint = "txSleep")]
    public static extern void txSleep(int mSek);

    [DllImport("umFish50.DLL", EntryPoint = "txEsc")]
    public static extern int txEsc();

    [DllImport("umFish50.DLL", EntryPoint = "txGetTickCount")]
    public static extern int txGetTickCount();

    }
}
