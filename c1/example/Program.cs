/*
 * Calls the library once per job the way a program would: reads the language, takes the library
 * folder, writes a shortcut file to the temp folder and prints each result.
 */
using System;
using System.IO;
using c1;

// Calls the library c1 as a program would and prints what it got.
class Program
{
    static void Main()
    {
        cerun402.readSprache();
        Console.WriteLine("Language (0 German, 1 English): " + cerun402.Sprache);
        string folder = (string)cerun402.apath();
        Console.WriteLine("Folder: " + folder);
        string link = Path.Combine(Path.GetTempPath(), "monatX.lnk");
        // apath already ends in a backslash, so the file name is appended directly.
        cerun402.shortCUT(link, folder + "monatX.exe");
        Console.WriteLine("Shortcut " + link + ": " + File.ReadAllText(link).Trim());
        Console.WriteLine("lenX(\"7\"): " + cerun402.lenX("7"));
        Console.WriteLine("VersionOS: " + cerun402.VersionOS());
        Console.WriteLine("Shellx(\"/bin/echo\", \"started by c1\"): " + cerun402.Shellx("/bin/echo", "started by c1"));
        // Shellx returns without waiting for the started program, so this pause gives echo time to
        // print before the process exits.
        System.Threading.Thread.Sleep(200);
    }
}
