/*
 * Declares static entry points into the native controller library and a few Win32 calls, so
 * managed code can call them directly. Most device functions take the handle returned by
 * ftxOpenComDevice, a devId and an output, input, motor or counter number, and return a uint
 * status. No CallingConvention or CharSet is given, so the interop defaults apply: strings go out
 * as ANSI, bool as a four-byte value, and ref parameters as pointers the native side writes back
 * through.
 */
using System.Runtime.InteropServices;       // wg. [DllImport] !

namespace ftMscLibHello
{
    class ftMscLib
    {
        /// <summary>
        /// Equals the Win32 virtual-key code for Escape, the kind of value GetAsyncKeyState takes.
        /// </summary>
        public const uint ESCAPE = 27;

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxGetLibVersionStr(System.Text.StringBuilder sb, uint len);

        [DllImport("ftMscLib.dll")]
        public static extern uint GetAvailableComPorts(int selectMode);

        [DllImport("ftMscLib.dll")]
        public static extern uint EnumComPorts(uint idx, System.Text.StringBuilder comStr, uint maxlen);

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxInitLib();

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxCloseLib();

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxOpenComDevice(string ComName, uint Baud, ref uint err);

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxCloseDevice(uint ftHandle);

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxStartTransferArea(uint ftHandle);

        [DllImport("ftMscLib.dll")]
        public static extern uint ftxStopTransferArea(uint ftHandle);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetOutPwmValues(uint ftHandle, int devId, int outId, int duty);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetFtMotorConfig(uint ftHandle, int devId, int MotorId, bool status);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetOutMotorValues(uint ftHandle, int devId, int MotorId, int duty_p, int duty_m, bool brake);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetMotorExConfig(uint ftHandle, int devId, int MotorId, int duty_p, int direction, int SlaveId, int pulsCount);

        /// <summary>
        /// Two overloads bind the same native name, and C# chooses between them by argument count.
        /// Each caller's arguments must therefore match what that single native function expects.
        /// </summary>
        [DllImport("ftMscLib.dll")]
        public static extern uint StopMotorExConfig(uint ftHandle, int devId, int MotorId, bool status);

        [DllImport("ftMscLib.dll")]
        public static extern uint StopMotorExConfig(uint ftHandle, int devId);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetFtUniConfig(uint ftHandle, int devId, int ioId, int mode, bool digital);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetFtCntConfig(uint ftHandle, int devId, int cntId, int mode);

        [DllImport("ftMscLib.dll")]
        public static extern uint GetInIOValue(uint ftHandle, int devId, int ioId, ref short Value, ref bool overrun);

        [DllImport("ftMscLib.dll")]
        public static extern uint GetInCounterValue(uint ftHandle, int devId, int cntId, ref short count, ref bool state);

        [DllImport("ftMscLib.dll")]
        public static extern uint SetOutCounterReset(uint ftHandle, int devId, int cntId);

        [DllImport("kernel32")]
        public static extern void Sleep(uint mSek);
        /// <summary>
        /// Returns milliseconds since system start in 32 bits, so it wraps after about 49.7 days.
        /// Compare differences between readings, not absolute values.
        /// </summary>
        [DllImport("kernel32")]
        public static extern uint GetTickCount();
        [DllImport("user32")]
        public static extern uint GetAsyncKeyState(uint vKey);
    }
}
