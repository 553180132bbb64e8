/*
 * Holds the application's shared state in public object fields and imports native Windows CE
 * functions from coredll. It wraps these in small helpers that detect the UI language, show demo
 * and about messages, start processes and URLs, write a shortcut file, simulate a key press, play
 * a sound, pad numbers and sort files by name. readSprache should run before the message and web
 * helpers, since they branch on Sprache. BeendenXP refreshes Pfad from apath before using it.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;

namespace c1
{
    [StandardModule]
    public sealed partial class cerun402
    {
        public static object Power;
        public static object PowerT;
        /// <summary>
        /// Folder of the running assembly with a trailing backslash; BeendenXP assigns it from
        /// apath before appending a file name.
        /// </summary>
        public static object Pfad;
        /// <summary>
        /// Language switch read by the message and URL helpers: readSprache stores 0 for German and
        /// 1 for every other language.
        /// </summary>
        public static object Sprache;
        /// <summary>
        /// Appended as the query string of the mail-form URL in mailTorvirel.
        /// </summary>
        public static object app;
        public static object exe;
        /// <summary>
        /// Version text placed after "Version: " in the ProgrammInfo box.
        /// </summary>
        public static object ver;
        public static object buy0;
        public static object buy1;
        /// <summary>
        /// msgShare shows its notice unless this equals False.
        /// </summary>
        public static object Share;
        public static object filterstr;
        public const int MB_ICONHAND = 16;
        public const int MB_ICONQUESTION = 32;
        public const int MB_ICONEXCLAMATION = 48;
        public const int MB_ICONASTERISK = 64;
        public const int Flags = 3;
        /// <summary>
        /// HWND_TOPMOST and HWND_NOTOPMOST are the insert-after values that SetWindowPos takes to
        /// pin a window above others or release it.
        /// </summary>
        public const int HWND_TOPMOST = -1;
        public const int HWND_NOTOPMOST = -2;
        public const int WM_CLOSE = 16;
        /// <summary>
        /// The imports bind to coredll, the Windows CE system library; VBByRefStr passes a string
        /// by reference the way classic VB declarations did.
        /// </summary>
        [DllImport("Coredll.dll", EntryPoint = "SendMessageW", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int SendMessage(int hwnd, int wMsg, int wParam, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lParam);
        [DllImport("Coredll", EntryPoint = "GetUserDefaultLangID", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int GetUserDefaultLangID();
        [DllImport("Coredll.dll", EntryPoint = "keybd_event", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern void keybd_event(byte bVk, byte bScan, int dwFlags, int dwExtraInfo);
        /// <summary>
        /// Pointer parameters are declared as int, so callers pass 0 for every structure they leave
        /// out, as openMail does.
        /// </summary>
        [DllImport("Coredll.dll", EntryPoint = "CreateProcessW", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int CreateProcess([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpCommandLine, int lpProcessAttributes, int lpThreadAttributes, int bInheritHandles, int dwCreationFlags, int lpEnvironment, int lpCurrentDirectory, int lpStartupInfo, int lpProcessInformation);
        [DllImport("Coredll", EntryPoint = "MessageBeep", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int MessageBeep(int wType);
        [DllImport("coredll", EntryPoint = "SHELLEXECUTEINFO", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int SHELLEXECUTEINFO(int size, int hwnd, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpverb, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpfile, [MarshalAs(UnmanagedType.VBByRefStr)] ref string para, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpdir, int show, int hinst);
        [DllImport("Coredll", EntryPoint = "GetVersionEx", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int GetVersionEx([MarshalAs(UnmanagedType.AnsiBStr)] ref string LpVersionInformation);
        [DllImport("Coredll", EntryPoint = "SetWindowPos", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int SetWindowPos(int hwnd, int hWndInsertAfter, int X, int Y, int cx, int cy, int wFlags);
        [DllImport("Coredll", EntryPoint = "FindWindowW", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int FindWindow([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpClassName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpWindowName);
        public static void msgShare()
        {
            object text = null;
            // Comparison uses Visual Basic object rules, so Share may hold a Boolean or any value
            // convertible to one.
            if (Operators.ConditionalCompareObjectEqual(cerun402.Share, false, false))
            {
                return;
            }
            if (Operators.ConditionalCompareObjectEqual(cerun402.Sprache, 0, false))
            {
                text = "Dies ist eine Demoversion, es sind nicht alle Funktionen verfügbar.";
            }
            if (Operators.ConditionalCompareObjectEqual(cerun402.Sprache, 1, false))
            {
                text = "This is a Demo version. Not all functions are available.";
            }
            // If Sprache is neither 0 nor 1 (for example readSprache was never called), text
            // stays null and the box appears with an empty message.
            Interaction.MsgBox(text, MsgBoxStyle.Information, "Demo...");
        }

        public static void ControlPanel(object Option1, object Option2)
        {
            // Builds the argument "cplmain.cpl,<Option1>,<Option2>"; for example Option1 = 2 and
            // Option2 = 0 give "cplmain.cpl,2,0", handed with ctlpnl.exe to Shellx.
            cerun402.Shellx("ctlpnl.exe", Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject("cplmain.cpl,", Option1), ","), Option2)));
        }

        public static void readSprache()
        {
            // The mask keeps the low byte of the language ID, where the primary language sits;
            // 0x0407 gives 7 and selects German, while 0x0409 gives 9 and falls to 1.
            int language = cerun402.GetUserDefaultLangID() & 255;
            if (language == 7)
            {
                cerun402.Sprache = 0;
                return;
            }
            cerun402.Sprache = 1;
        }

        public static void shortCUT(object Ziel, object Anwendung)
        {
            // The line is the length of the target plus 2 for the quotes, then "#", then the
            // quoted target; a 16-character target gives "18#" followed by the 18-character quoted
            // text. checked makes an overflowing length throw.
            object line = Operators.ConcatenateObject(Operators.ConcatenateObject(Conversions.ToString(checked(Strings.Len(Anwendung) + 2)) + "#" + "\"", Anwendung), '"');
            // CreateText replaces an existing file at Ziel.
            StreamWriter streamWriter = File.CreateText(Conversions.ToString(Ziel));
            streamWriter.WriteLine(line);
            streamWriter.Flush();
            streamWriter.Close();
        }

        public static void turnOFF()
        {
            // Sends key-down, then key-up (flag 2) for the same virtual key, so the system sees
            // one complete key press.
            cerun402.keybd_event(223, 0, 0, 0);
            cerun402.keybd_event(223, 0, 2, 0);
        }

        public static void ProgrammInfo()
        {
            string newLine = "\r\n";
            string mailaddr = "Mail: info@torvirel.example";
            string telefonnr = "Tel: 01805 000000000";
            object prompt;
            string web;
            // Sprache 0 gets the German text with a phone line; any other value, including an
            // unset one, gets the English text without it.
            if (Operators.ConditionalCompareObjectEqual(cerun402.Sprache, 0, false))
            {
                web = "Internet: www.torvirel.example";
                prompt = Operators.ConcatenateObject(Operators.ConcatenateObject("© 2004 Torvirel.example" + newLine + "Autor: Jan Beispiel" + newLine + "Musterstadt (Deutschland)" + newLine + "Version: ", cerun402.ver), newLine + mailaddr + newLine + web + newLine + telefonnr);
            }
            else
            {
                web = "Web: www.torvirel.example/en";
                prompt = Operators.ConcatenateObject(Operators.ConcatenateObject("© 2004 Torvirel.example" + newLine + "Author: Jan Beispiel" + newLine + "Sample City (Germany)" + newLine + "Version: ", cerun402.ver), newLine + mailaddr + newLine + web);
            }
            // A null title lets MsgBox use its default caption.
            Interaction.MsgBox(prompt, MsgBoxStyle.Exclamation, null);
        }

        public static object apath()
        {
            // Location is the running assembly's file, so this is its folder; a trailing backslash
            // is added below so callers can append a file name directly.
            string directoryName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            object result;
            // Mid from position Len returns the last character; "\Program Files\App" gains a
            // backslash, while the root "\" is returned unchanged.
            if (Operators.CompareString(Strings.Mid(directoryName, Strings.Len(directoryName)), "\\", false) != 0)
            {
                result = directoryName + "\\";
            }
            else
            {
                result = directoryName;
            }
            return result;
        }

        public static void Sleep(object zeit)
        {
            // zeit is converted with Visual Basic rules and taken as milliseconds, so "500" pauses
            // for half a second.
            Thread.Sleep(Conversions.ToInteger(zeit));
        }

        public static object lenX(string x)
        {
            // Only a one-character string is padded: "7" becomes "07", while "12", "" and null
            // come back unchanged because Strings.Len(null) is 0.
            if (Strings.Len(x) == 1)
            {
                x = "0" + x;
            }
            return x;
        }
        /// <summary>
        /// Compares two FileInfo objects by Name, ascending and without regard to case, for use
        /// with the sort methods that accept an IComparer.
        /// </summary>
        public class myReverserClass : IComparer
        {
            public myReverserClass()
            {
            }
            public int Compare(object x, object y)
            {
                // Both arguments must be FileInfo; any other object makes the cast throw
                // InvalidCastException.
                FileInfo fileInfo = (FileInfo)x;
                FileInfo fileInfo2 = (FileInfo)y;
                return new CaseInsensitiveComparer().Compare(fileInfo.Name, fileInfo2.Name);
            }
        }
        public class Sound
        {
            public enum PlaySoundFlags
            {
                SND_SYNC = 0,
                SND_ASYNC = 1,
                SND_NODEFAULT = 2,
                SND_MEMORY = 4,
                SND_LOOP = 8,
                SND_NOSTOP = 0x10,
                SND_NOWAIT = 0x2000,
                SND_ALIAS = 0x10000,
                SND_ALIAS_ID = 0x110000,
                SND_FILENAME = 0x20000,
                SND_RESOURCE = 0x40004
            }

            [DllImport("coredll.dll", EntryPoint = "PlaySound", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
            public static extern int PlaySound(char[] szSound, IntPtr hMod, PlaySoundFlags flags);
            public void Play(string strFileName)
            {
                // A NUL is appended because the char array is passed without a terminator; with
                // SND_FILENAME alone and no SND_ASYNC the call plays synchronously and blocks
                // until the sound ends.
                PlaySound(Conversions.ToCharArrayRankOne(strFileName + "\0"), IntPtr.Zero, PlaySoundFlags.SND_FILENAME);
            }
        }
        public static void BeendenXP()
        {
            // Pfad is refreshed first, so the concatenation below always gets the folder with its
            // trailing backslash, giving "<folder>\TurnOff.net.exe".
            cerun402.Pfad = cerun402.apath();
            cerun402.Shellx(Conversions.ToString(Operators.ConcatenateObject(cerun402.Pfad, "TurnOff.net.exe")), "");
        }

        public static void mailTorvirel()
        {
            // Sprache 0 opens the German mail form, any other value the English one; both carry
            // app as the query string.
            if (Operators.ConditionalCompareObjectEqual(cerun402.Sprache, 0, false))
            {
                cerun402.openInternet(Conversions.ToString(Operators.ConcatenateObject("http://www.torvirel.example/asp/emailppc.aspx?", cerun402.app)));
                return;
            }
            cerun402.openInternet(Conversions.ToString(Operators.ConcatenateObject("http://www.torvirel.example/asp/en/emailppc.aspx?", cerun402.app)));
        }

        public static void wwwTorvirel()
        {
            if (Operators.ConditionalCompareObjectEqual(cerun402.Sprache, 0, false))
            {
                // German users get the start page; all others get the English path.
                cerun402.openInternet("http://www.torvirel.example");
                return;
            }
            cerun402.openInternet("http://www.torvirel.example/asp/en");
        }

        public static void openInternet(string URL)
        {
            // The URL is passed as the argument to iexplore.exe through Shellx.
            cerun402.Shellx("iexplore.exe", URL);
        }

        public static void openMail(object URL)
        {
            // "x" becomes "mailto:x", which the browser receives as its command line.
            URL = Operators.ConcatenateObject("mailto:", URL);
            string application = "iexplore";
            string commandLine = Conversions.ToString(URL);
            // The native return value is not checked, so a failed launch passes without notice.
            cerun402.CreateProcess(ref application, ref commandLine, 0, 0, 0, 0, 0, 0, 0, 0);
        }

        public static int VersionOS()
        {
            int major = Environment.OSVersion.Version.Major;
            int minor = Environment.OSVersion.Version.Minor;
            int result = 0;
            // Version 3.0 gives 2002, and any version with major at least 4 and minor at least 20
            // gives 2003; for example 4.20 gives 2003, while 5.1 gives 0 because its minor is
            // below 20.
            if (major == 3 & minor == 0)
            {
                result = 2002;
            }
            if (major >= 4 & minor >= 20)
            {
                result = 2003;
            }
            return result;
        }
    }
}
