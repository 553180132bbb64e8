/*
 * Tests each job of cerun402 through its shared static fields: a test sets Sprache (via Language),
 * Share, ver or app before calling the member that reads them. Message boxes are captured by
 * Boxes, which clicks OK on every modal form it finds and records its text. Output of the native
 * calls is captured by NativeErrors, which points file descriptor 2 at a temporary file while the
 * action runs. Boxes and NativeErrors wrap the code under test and return only what was seen while
 * it ran.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Xunit;
using static c1.cerun402;

namespace c1.Tests
{
    /// <summary>One test a job of the library c1 (C1 to C11), then the rules they rest on.</summary>
    public class C1Tests
    {
        [DllImport("libc")] static extern int dup(int fd);
        [DllImport("libc")] static extern int dup2(int from, int to);

        /// <summary>What the native stand-in writes to standard error while the action runs.</summary>
        static string NativeErrors(Action action)
        {
            string path = Path.GetTempFileName();
            // Keeps a duplicate of descriptor 2 so standard error can be put back after the
            // action.
            int saved = dup(2);
            using (var file = new FileStream(path, FileMode.Create))
            {
                // From here, native writes to descriptor 2 land in the temporary file rather than
                // the console.
                dup2(file.SafeFileHandle.DangerousGetHandle().ToInt32(), 2);
                action();
                dup2(saved, 2);
            }
            return File.ReadAllText(path);
        }

        /// <summary>Runs the action, answers each message box it opens with OK and gives their texts.</summary>
        static List<string> Boxes(Action action)
        {
            var texts = new List<string>();
            // A Windows Forms timer ticks through the message loop, which a modal message box
            // keeps pumping, so ticks arrive while the box blocks the action.
            using (var timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    // The list is copied first because clicking OK closes the form and changes
                    // OpenForms during the loop.
                    foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        var ok = box.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "OK");
                        if (ok == null) continue;
                        // Reads the message through a non-public instance field named msgbox_text;
                        // a box type without that field makes GetField return null and the call
                        // throw.
                        texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
                        ok.PerformClick();
                    }
                };
                timer.Start();
                action();
            }
            return texts;
        }

        /// <summary>
        /// readSprache must run again after the change, since Sprache keeps the value from its last
        /// call.
        /// </summary>
        static void Language(string name)
        {
            Environment.SetEnvironmentVariable("LC_ALL", name);
            readSprache();
        }

        [Fact]
        public void C1_ReadSpracheGivesZeroForAGermanUserLanguageElseOne()
        {
            // An Austrian locale still gives 0, showing that the region part does not matter.
            Language("de_AT.UTF-8");
            Assert.Equal(0, Sprache);
            Language("fr_FR.UTF-8");
            Assert.Equal(1, Sprache);
        }

        [Fact]
        public void C2_MsgShareShowsTheDemoNoticeInTheLanguageAndNothingWithoutShare()
        {
            Language("de_DE.UTF-8");
            Share = true;
            Assert.Equal(new[] { "Dies ist eine Demoversion, es sind nicht alle Funktionen verfügbar." }, Boxes(msgShare));
            Share = false;
            // With Share false no box opens, so nothing is collected.
            Assert.Empty(Boxes(msgShare));
        }

        [Fact]
        public void C3_ProgrammInfoShowsTheVersionAndInGermanTheTelephone()
        {
            ver = "6.2";
            Language("de_DE.UTF-8");
            string german = Boxes(ProgrammInfo).Single();
            Assert.Contains("Version: 6.2\r\n", german);
            Assert.EndsWith("Tel: 01805 000000000", german);
            Language("en_US.UTF-8");
            // English text has no telephone line at all.
            Assert.DoesNotContain("Tel:", Boxes(ProgrammInfo).Single());
        }

        [Fact]
        public void C4_ProgramsAreStartedWithTheirCommandLines()
        {
            Language("en_US.UTF-8");
            // app ends up in the query part of the English mail page address expected below.
            app = "Month Planner.Net";
            // Shellx gives 0 when nothing starts, and a nonzero result when a program does start.
            Assert.Equal(0, Shellx("missing.exe", ""));
            Assert.NotEqual(0, Shellx("/bin/true", ""));
            string started = NativeErrors(() =>
            {
                ControlPanel("Power", 2);
                BeendenXP();
                openInternet("http://example.test");
                mailTorvirel();
                wwwTorvirel();
                openMail("info@example.test");
            });
            // Lines are expected in call order; the BeendenXP line uses apath with slashes and
            // ends in a space because its command line is empty.
            Assert.Equal(new[] {
                "ctlpnl.exe cplmain.cpl,Power,2",
                ((string)apath()).Replace('\\', '/') + "TurnOff.net.exe ",
                "iexplore.exe http://example.test",
                "iexplore.exe http://www.torvirel.example/asp/en/emailppc.aspx?Month Planner.Net",
                "iexplore.exe http://www.torvirel.example/asp/en",
                "iexplore mailto:info@example.test" },
                started.Split('\n').Where(l => l != "").Select(l => l.Replace("CreateProcess: cannot start ", "")));
        }

        [Fact]
        public void C5_ShortCutWritesTheQuotedTargetWithItsLength()
        {
            string file = Path.GetTempFileName();
            shortCUT(file, @"\Windows\a.exe");
            // 16 is the 14 characters of the target plus its two quotes.
            Assert.Equal("16#\"\\Windows\\a.exe\"" + Environment.NewLine, File.ReadAllText(file));
        }

        [Fact]
        public void C6_ApathIsTheLibrarysFolderWithATrailingBackslash()
        {
            Assert.Equal(Path.GetDirectoryName(typeof(cerun402).Assembly.Location) + "\\", apath());
        }

        [Fact]
        public void C7_LenXPadsOneCharacterOnlyAndSleepWaits()
        {
            // One character gets a leading zero; two characters and the empty string stay as they
            // are.
            Assert.Equal(new object[] { "05", "12", "" }, new[] { lenX("5"), lenX("12"), lenX("") });
            var watch = System.Diagnostics.Stopwatch.StartNew();
            cerun402.Sleep("60");
            // Only a lower bound is checked, since the wait may run longer.
            Assert.True(watch.ElapsedMilliseconds >= 60);
        }

        [Fact]
        public void C8_MyReverserClassOrdersFilesByNameIgnoringCase()
        {
            var files = new[] { "b.txt", "A.txt", "c.txt" }.Select(n => new FileInfo(n)).ToArray();
            Array.Sort(files, new myReverserClass());
            Assert.Equal(new[] { "A.txt", "b.txt", "c.txt" }, files.Select(f => f.Name));
            // Strings are not FileInfo objects, so the cast inside Compare throws.
            Assert.Throws<InvalidCastException>(() => new myReverserClass().Compare("a", "b"));
        }

        [Fact]
        public void C9_C10_SoundAndTurnOffReachTheDevice()
        {
            // There are no assertions: the test passes if neither call throws.
            new Sound().Play(@"\Windows\alarm1.wav");
            turnOFF();
        }

        [Fact]
        public void C11_VersionOSNamesOnlyVersion3Point0AndMinor20FromVersion4()
        {
            Version os = Environment.OSVersion.Version;
            // Mirrors VersionOS: 3.0 gives 2002, major at least 4 with minor at least 20 gives
            // 2003, every other version 0.
            Assert.Equal(os.Major == 3 && os.Minor == 0 ? 2002 : os.Major >= 4 && os.Minor >= 20 ? 2003 : 0, VersionOS());
        }
    }
}
