' Global state and helpers for a Windows CE program: main starts a companion executable from the
' program folder, then shows Form1 modally. The public fields are set by callers and read by the
' text helpers, which pick German or English by Sprache. Programs are started through Shellx over
' CreateProcess, with paths built from apath. Path helpers split a file path by scanning for its
' last backslash or dot. The registry, sound, cursor and key-event helpers wrap coredll calls and
' the InTheHand registry classes.
Imports System.Threading
Imports System.Data
Imports System
Imports System.Runtime.InteropServices
Imports System.IO
'#############################################################################################
Public Module cerun402
    Public Power As Object
    ''' <summary>
    ''' Program folder with a trailing backslash, taken from apath; main, Programminfo2 and
    ''' BeendenXP refresh it before building launch paths.
    ''' </summary>
    Public Pfad As Object
    ''' <summary>
    ''' 0 selects German and 1 English, as set by readSprache; WeekdayNameB and ProgrammInfo treat
    ''' any nonzero value as English.
    ''' </summary>
    Public Sprache As Object
    ''' <summary>
    ''' Product name; Programminfo2 writes it to About.ini and mailTorvirel appends it to the page
    ''' address as the query.
    ''' </summary>
    Public app As Object
    ''' <summary>
    ''' File name of the executable inside Pfad; Programminfo2 shows its creation date.
    ''' </summary>
    Public exe As Object
    Public ver As Object
    ''' <summary>
    ''' buy0 is the German text and buy1 the English text that Programminfo2 writes as the third
    ''' line of About.ini.
    ''' </summary>
    Public buy0 As Object
    Public buy1 As Object
    ''' <summary>
    ''' When True, Programminfo2 tags the product as Demo; any other value tags it Full.
    ''' </summary>
    Public Share As Object

    ''' <summary>
    ''' Pfad must be set before Shellx because the launch path is built from it. ShowDialog blocks
    ''' until Form1 closes, and then main returns.
    ''' </summary>
    Sub main()
        Pfad = apath()
        Shellx(Pfad & "c1.exe", "")

        Dim f As New Form1
        f.ShowDialog()
    End Sub

    Public Declare Function GetUserDefaultLangID Lib "Coredll" () As Integer
    'VK-Codes: bVk:=&HDF = Turn light ON
    Public Const MB_ICONHAND = &H10
    ''' <summary>
    ''' These values go to MessageBeep through msgBeep and also serve as the style argument of
    ''' MsgBox in msgShare and ProgrammInfo.
    ''' </summary>
    Public Const MB_ICONQUESTION = &H20
    Public Const MB_ICONEXCLAMATION = &H30
    Public Const MB_ICONASTERISK = &H40
    ''' <summary>
    ''' dwFlags &amp;H2 marks a key release; turnOFF sends a press and then a release.
    ''' </summary>
    Declare Sub keybd_event Lib "Coredll.dll" Alias "keybd_event" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' Every pointer argument is 0, so no startup or process information comes back; the result is
    ''' nonzero when the process starts.
    ''' </summary>
    Public Declare Function CreateProcess Lib "Coredll.dll" Alias "CreateProcessW" (ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByVal lpProcessAttributes As Integer, ByVal lpThreadAttributes As Integer, ByVal bInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As Integer, ByVal lpCurrentDirectory As Integer, ByVal lpStartupInfo As Integer, ByVal lpProcessInformation As Integer) As Integer
    Declare Function MessageBeep Lib "Coredll" (ByVal wType As Integer) As Integer
    Public Declare Function SHELLEXECUTEINFO Lib "coredll" (ByVal size As Integer, ByVal hwnd As Integer, ByVal lpverb As String, ByVal lpfile As String, ByVal para As String, ByVal lpdir As String, ByVal show As Integer, ByVal hinst As Integer) As Integer
    Public Declare Function FindWindow Lib "Coredll" Alias "FindWindowW" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function PostMessage Lib "Coredll" Alias "PostMessageW" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Const WM_CLOSE As Integer = &H10
    ''' <summary>
    ''' w follows Visual Basic Weekday numbering, where 1 is Sunday. For example, w = 2 gives
    ''' "Montag" when Sprache is 0 and "Monday" otherwise. A value outside 1 to 7 leaves the result
    ''' unset.
    ''' </summary>
    Public Function WeekdayNameB(ByVal w)
        If Sprache = 0 Then
            If w = 2 Then WeekdayNameB = "Montag"
            If w = 3 Then WeekdayNameB = "Dienstag"
            If w = 4 Then WeekdayNameB = "Mittwoch"
            If w = 5 Then WeekdayNameB = "Donnerstag"
            If w = 6 Then WeekdayNameB = "Freitag"
            If w = 7 Then WeekdayNameB = "Samstag"
            If w = 1 Then WeekdayNameB = "Sonntag"
        Else
            If w = 2 Then WeekdayNameB = "Monday"
            If w = 3 Then WeekdayNameB = "Tuesday"
            If w = 4 Then WeekdayNameB = "Wednesday"
            If w = 5 Then WeekdayNameB = "Thursday"
            If w = 6 Then WeekdayNameB = "Friday"
            If w = 7 Then WeekdayNameB = "Saturday"
            If w = 1 Then WeekdayNameB = "Sunday"
        End If
    End Function
    ''' <summary>
    ''' Creates the Telvotra and WeekPlanner keys under HKEY_LOCAL_MACHINE\Software and sets the
    ''' Batt and Refresh DWORD values to 0.
    ''' </summary>
    Public Sub reg()
        On Error Resume Next
        Dim regKey2 As InTheHand.Win32.RegistryKey
        ' The key is opened writable (True) so that CreateSubKey can add a child under it.
        Dim regKey As InTheHand.Win32.RegistryKey = InTheHand.Win32.Registry.LocalMachine.OpenSubKey("Software", True)
        regKey.CreateSubKey("Telvotra")
        Dim regKey4 As InTheHand.Win32.RegistryKey = InTheHand.Win32.Registry.LocalMachine.OpenSubKey("Software\Telvotra", True)
        regKey4.CreateSubKey("WeekPlanner")
        ' Each CreateSubKey comes before the matching OpenSubKey so the open finds the key. Batt
        ' goes under Telvotra, Refresh under WeekPlanner. On Error Resume Next hides any failure.
        regKey4.SetValue("Batt", 0, InTheHand.Win32.RegistryValueKind.DWord)
        regKey2 = InTheHand.Win32.Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)
        regKey2.SetValue("Refresh", 0, InTheHand.Win32.RegistryValueKind.DWord)
        ' Keys are closed in the reverse order of opening.
        regKey2.Close()
        regKey4.Close()
        regKey.Close()
    End Sub
    ''' <summary>
    ''' Returns True when the SIP menu bar height is above 26. For example, a height of 52 gives
    ''' True and 26 gives False.
    ''' </summary>
    Public Function vga()
        On Error Resume Next
        Dim regKey As InTheHand.Win32.RegistryKey = InTheHand.Win32.Registry.CurrentUser.OpenSubKey("ControlPanel\Sip", False)
        Dim wert = regKey.GetValue("MenuBarHeight")
        regKey.Close()
        If wert > 26 Then
            vga = True
        ElseIf wert <= 26 Then
            vga = False
        Else
        End If
    End Function
    ''' <summary>
    ''' Shows the demo notice in the current language.
    ''' </summary>
    Public Sub msgShare()
        Dim t
        If Sprache = 0 Then
            t = "Dies ist eine Demoversion, es sind nicht alle Funktionen verfügbar."
        End If
        If Sprache = 1 Then
            t = "This is a Demo version. Not all functions are available."
        End If
        MsgBox(t, MB_ICONASTERISK, "Demo...")
    End Sub
    ''' <summary>
    ''' Centres the form in the primary screen's working area. For example, a width of 240 and a
    ''' form of 100 give Left = 70.
    ''' </summary>
    Public Sub center(ByVal m As Form)
        m.Left = (Screen.PrimaryScreen.WorkingArea.Width - m.Width) / 2
        m.Top = (Screen.PrimaryScreen.WorkingArea.Height - m.Height) / 2
    End Sub
    Sub msgBeep(ByVal MB As Integer)
        Dim MBsound
        ' Only the four MB_ICON codes are forwarded to MessageBeep.
        If MB = MB_ICONHAND Then MBsound = MB_ICONHAND
        If MB = MB_ICONQUESTION Then MBsound = MB_ICONQUESTION
        If MB = MB_ICONEXCLAMATION Then MBsound = MB_ICONEXCLAMATION
        If MB = MB_ICONASTERISK Then MBsound = MB_ICONASTERISK
        MessageBeep(MBsound)
    End Sub
    ''' <summary>
    ''' Returns the file name without its extension. Trace for "\a\report.txt": datei12 gives
    ''' "report.txt" (10 characters), datei3 gives "txt" (3), Mid(d, 2, 10 - 3 - 2) gives "eport",
    ''' and adding Left(d, 1) gives "report".
    ''' </summary>
    Public Function datei8(ByVal dateipfad)
        On Error Resume Next
        Dim d
        d = datei12(dateipfad)
        Dim i = Len(datei3(dateipfad))
        datei8 = Left(d, 1) & Mid(d, 2, Len(d) - i - 2)
        If datei8 = " " Then datei8 = ""
    End Function
    ''' <summary>
    ''' Keeps the text after the last backslash, so "\a\b.txt" gives "b.txt". The loop stops one
    ''' character short of the end, so a backslash as the final character is not matched.
    ''' </summary>
    Public Function datei12(ByVal dateipfad)
        On Error Resume Next
        Dim lF, i
        For i = 1 To Len(dateipfad) - 1
            If Mid(dateipfad, i, 1) = "\" Then
                lF = Mid(dateipfad, i + 1, Len(dateipfad))
            End If
        Next i
        datei12 = lF
        If datei12 = " " Then datei12 = ""
    End Function

    ''' <summary>
    ''' Keeps the text after the last dot, so "x.tar.gz" gives "gz".
    ''' </summary>
    Public Function datei3(ByVal dateipfad)
        On Error Resume Next
        Dim le, i
        For i = 1 To Len(dateipfad) - 1
            If Mid(dateipfad, i, 1) = "." Then
                le = Mid(dateipfad, i + 1, Len(dateipfad))
            End If
        Next i
        datei3 = le
        If datei3 = " " Then datei3 = ""
    End Function
    ''' <summary>
    ''' Keeps everything up to and including the last backslash, so "\a\b.txt" gives "\a\". The loop
    ''' runs to the full length, so a path ending in a backslash comes back whole.
    ''' </summary>
    Public Function verz12(ByVal dateipfad As String) As String
        On Error Resume Next
        Dim lF, i
        For i = 1 To Len(dateipfad)
            If Mid(dateipfad, i, 1) = "\" Then
                lF = Mid(dateipfad, 1, i)
            End If
        Next i
        verz12 = Mid(lF, 1, Len(lF))
    End Function
    Public Sub readSprache()
        ' The low byte of a language ID is the primary language. For example, 2055 (&H807) gives
        ' 7, so German, and 1033 (&H409) gives 9, so English.
        Dim i = (GetUserDefaultLangID() And 255)
        If i = 7 Then
            '7 = german 1031
            Sprache = 0
        Else
            Sprache = 1
        End If
    End Sub
    ''' <summary>
    ''' Writes a shortcut file holding the target's length plus 2 for the quotes, then "#", then the
    ''' quoted target. For example, "\Windows\x.exe" (14 characters) is written as
    ''' 16#"\Windows\x.exe". File.CreateText replaces any existing file.
    ''' </summary>
    Public Sub shortCUT(ByVal Ziel, ByVal Anwendung)
        Dim OutStream As StreamWriter
        Dim z = CStr(Len(Anwendung) + 2) & "#" & Chr(34) & Anwendung & Chr(34)
        OutStream = File.CreateText(Ziel)
        OutStream.WriteLine(z)
        OutStream.Flush()
        OutStream.Close()
    End Sub
    ''' <summary>
    ''' The two calls make one complete press of virtual key &amp;HDF: a key-down followed by a
    ''' key-up.
    ''' </summary>
    Public Sub turnOFF()
        Call keybd_event(&HDF, 0, 0, 0)
        Call keybd_event(&HDF, 0, &H2, 0)
    End Sub
    ''' <summary>
    ''' Builds the multi-line program information with the current ver and shows it in a message
    ''' box. Only the German text includes the phone line.
    ''' </summary>
    Public Sub ProgrammInfo()
        Dim mailaddr = "Mail: info@vendor.example", Telefonnr = "Tel: 0000 000000000"
        Dim y, s
        If Sprache = 0 Then
            y = "Internet: www.vendor.example"
            s = "© 2004 vendor.example" & vbCrLf & "Autor: Max Muster" & vbCrLf & "Berlin (Deutschland)" & vbCrLf & "Version: " & ver & vbCrLf & mailaddr & vbCrLf & y & vbCrLf & Telefonnr
        Else
            y = "Web: www.vendor.example/en"
            s = "© 2004 vendor.example" & vbCrLf & "Author: Max Muster" & vbCrLf & "Berlin (Germany)" & vbCrLf & "Version: " & ver & vbCrLf & mailaddr & vbCrLf & y
        End If
        MsgBox(s, MB_ICONEXCLAMATION)
    End Sub
    Public Sub Programminfo2()
        On Error Resume Next
        Pfad = apath()
        Dim appinfo = app
        ' The creation date of the executable, in short date format, is appended to the version.
        Dim verinfo = ver & " Time: " & FormatDateTime(File.GetCreationTime(Pfad & exe), DateFormat.ShortDate)
        Dim buy
        If Sprache = 0 Then buy = buy0
        If Sprache = 1 Then buy = buy1
        If Share = True Then
            appinfo = app & " [Demo]"
        Else
            appinfo = app & " [Full]"
        End If
        Dim Ziel = Pfad & "About.ini"
        Dim Ausgabe As StreamWriter
        ' About.ini is rewritten from scratch with three lines: the tagged name, the version line
        ' and the purchase text. It is closed before about.exe starts, so its contents are on disk
        ' first.
        Ausgabe = File.CreateText(Ziel)
        Ausgabe.WriteLine(appinfo)
        Ausgabe.WriteLine(verinfo)
        Ausgabe.WriteLine(buy)
        Ausgabe.Flush()
        Ausgabe.Close()
        Shellx(Pfad & "about.exe", "")
    End Sub
    ''' <summary>
    ''' A strState of 11 shows the wait cursor; any other value restores the default cursor.
    ''' </summary>
    Public Sub mouse(ByVal strState)
        On Error Resume Next
        If strState = 11 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Public Function apath()
        ' The folder of the running assembly's file (Location; CodeBase is a file: address under
        ' Mono). The result always ends with a backslash, so callers append file names directly, as
        ' in Pfad & "c1.exe".
        Dim l = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' Mid with only a start position returns the last character. A root folder such as "\"
        ' already ends in a backslash, so none is added.
        Dim c = Mid(l, Len(l))
        If c <> "\" Then
            apath = l & "\"
        Else
            apath = l
        End If
    End Function
    ''' <summary>
    ''' zeit is in milliseconds; it blocks the calling thread, including the UI thread if called
    ''' from there.
    ''' </summary>
    Public Sub Sleep(ByVal zeit)
        System.Threading.Thread.Sleep(zeit)
    End Sub
    ''' <summary>
    ''' Pads a single character to two, so "7" gives "07"; longer or empty strings are returned
    ''' unchanged.
    ''' </summary>
    Public Function lenX(ByVal x As String)
        If Len(x) = 1 Then x = "0" & x
        lenX = x
    End Function
    Public Sub BeendenXP()
        Pfad = apath()
        Shellx(Pfad & "TurnOff.net.exe", "")
    End Sub
    ''' <summary>
    ''' optionx becomes the command line. Errors are suppressed, so a failed launch shows up only as
    ''' a 0 result.
    ''' </summary>
    Public Function Shellx(ByVal Dateiname As String, ByVal optionx As String)
        On Error Resume Next
        Shellx = CreateProcess(Dateiname, optionx, 0, 0, 0, 0, 0, 0, 0, 0)
    End Function
    Public Sub mailTorvirel()
        If Sprache = 0 Then
            openInternet("http://www.vendor.example/asp/emailppc.aspx?" & app)
        Else
            openInternet("http://www.vendor.example/asp/en/emailppc.aspx?" & app)
        End If
    End Sub
    Public Sub wwwTorvirel()
        If Sprache = 0 Then
            openInternet("http://www.vendor.example")
        Else
            openInternet("http://www.vendor.example")
        End If
    End Sub
    Public Sub openInternet(ByVal URL As String)
        Shellx("iexplore.exe", URL)
    End Sub
    ''' <summary>
    ''' Prefixes "mailto:" and calls CreateProcess directly, so errors from this call are not
    ''' suppressed the way Shellx suppresses them.
    ''' </summary>
    Public Sub openMail(ByVal URL)
        URL = "mailto:" & URL
        CreateProcess("iexplore", URL, 0, 0, 0, 0, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' The checks run in order and a later match overwrites an earlier one. For example, 4.20 gives
    ''' 2003, 5.2 passes the last check and gives 2005, and 4.10 matches none and stays 0.
    ''' </summary>
    Public Function VersionOS() As Integer
        Dim OSMajor = Environment.OSVersion.Version.Major
        Dim OSMinor = Environment.OSVersion.Version.Minor
        VersionOS = 0
        If OSMajor = 3 And OSMinor = 0 Then VersionOS = 2002
        If OSMajor >= 4 And OSMinor >= 20 Then VersionOS = 2003
        If OSMajor >= 5 And OSMinor >= 0 Then VersionOS = 2005
    End Function
    Public Class Helpers

        'Used by the PlaySound API call
        <Flags()> _
        Public Enum PlaySoundFlags As Integer
            SND_SYNC = &H0              'Play Synchronous (default)
            SND_ASYNC = &H1             'Play Asynchronous
            SND_NODEFAULT = &H2         'Silence not default, if sound not found
            SND_MEMORY = &H4            'pszSound points to a memory file
            SND_LOOP = &H8              'Loop the sound until next sndPlaySound
            SND_NOSTOP = &H10           'Don't stop any currently playing sound
            SND_NOWAIT = &H2000         'Don't wait if the driver is busy
            SND_ALIAS = &H10000         'Name is a registry alias
            ''' <summary>
            ''' &amp;H110000 contains the SND_ALIAS bit &amp;H10000; likewise SND_RESOURCE
            ''' &amp;H40004 contains the SND_MEMORY bit &amp;H4.
            ''' </summary>
            SND_ALIAS_ID = &H110000     'Alias is a predefined ID
            SND_FILENAME = &H20000      'Name is a file name
            SND_RESOURCE = &H40004      'Name is a resource name or atom
        End Enum

        'Everything could be here, but I just used the PlaySound API call
        '  so the top portion of the class could be used with any similar
        '  call later on
        Public Declare Function PlaySound Lib "coredll.dll" (ByVal szSound() _
            As Char, ByVal hMod As IntPtr, ByVal flags As PlaySoundFlags) _
        As Integer

    End Class
    ''' <summary>
    ''' Inherits Helpers so that PlaySound and PlaySoundFlags can be used without qualification.
    ''' SND_NODEFAULT is not passed, so a missing file plays the default sound instead.
    ''' </summary>
    Public Class Sound
        Inherits Helpers

        'Play a wave file
        Public Overloads Sub Play(ByVal strFileName As String)

            ' The string is passed as a null-terminated Char array with SND_FILENAME so it is read
            ' as a path. SND_SYNC is zero, so Play blocks until the sound ends.
            PlaySound(CType(strFileName & vbNullChar, Char()), IntPtr.Zero, _
                PlaySoundFlags.SND_FILENAME)

        End Sub

    End Class
End Module
