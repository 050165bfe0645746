/*
 * Runs each of two built programs through ProgramRun and checks what it writes to standard output
 * and, as lamp settings, to standard error. Each program gets two cases: with a COM4 port file
 * reading I3=0 that is later switched to I3=1, and with no port file at all.
 */
using System.Linq;
using Xunit;

namespace HelloFish.Tests
{
    public class FtMscLibHelloTests
    {
        [Fact]
        public void BlinksTenTimesOnceI3IsPressed()
        {
            using var run = new ProgramRun("ftMscLibHello", "I3=0\n");
            run.PressI3("--- Zum Blinken : I3-Taster ---");
            Assert.Equal(0, run.Exit());
            Assert.Equal(new[] { "HelloftMscLib-Test an COM4 gestartet", "--- Zum Blinken : I3-Taster ---",
                "Bei der Arbeit", "Das war's", "--- FINIS : Enter-Taste ---" }, run.Output);
            // Ten blink rounds give 40 lamp lines; this program then writes one more O6=0, which
            // HelloFish50CS does not.
            Assert.Equal(ProgramRun.Blinks(10).Append("O6=0"), run.Errors);
        }

        [Fact]
        public void SaysSoWhenCom4CannotBeOpened()
        {
            // A null port writes no COM4 file, so the program's open fails, no lamp is ever set,
            // and it still exits with 0.
            using var run = new ProgramRun("ftMscLibHello", null);
            Assert.Equal(0, run.Exit());
            Assert.Equal(new[] { "HelloftMscLib-Test an COM4 gestartet", "ControllerProblem.Open" }, run.Output);
            Assert.Empty(run.Errors);
        }
    }

    public class HelloFish50CSTests
    {
        [Fact]
        public void BlinksTenTimesOnceI3IsPressed()
        {
            using var run = new ProgramRun("HelloFish50CS", "I3=0\n");
            // PressI3 matches whole output lines, so this prompt must stay without the trailing
            // dashes that this program leaves off.
            run.PressI3("--- Zum Blinken : I3-Taster");
            Assert.Equal(0, run.Exit());
            Assert.Equal(new[] { "HelloFish50-Test an COM4 gestartet", "--- Zum Blinken : I3-Taster",
                "Bei der Arbeit", "Das war's", "--- FINIS : Enter-Taste ---" }, run.Output);
            Assert.Equal(ProgramRun.Blinks(10), run.Errors);
        }

        [Fact]
        public void SaysSoWhenCom4CannotBeOpened()
        {
            using var run = new ProgramRun("HelloFish50CS", null);
            Assert.Equal(0, run.Exit());
            Assert.Equal(new[] { "HelloFish50-Test an COM4 gestartet", "OpenError" }, run.Output);
            Assert.Empty(run.Errors);
        }
    }
}
