Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>What the tests share: the calendar file, the message loop, private handlers and what
''' the native stand-in writes.</summary>
Friend Module Helpers
    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal from As Integer, ByVal [to] As Integer) As Integer

    ''' <summary>December 2026 with two on one day, one over several days, an all-day one, a weekly
    ''' and a yearly one and two categories; one in the month before and one after.</summary>
    Public December As String() = {
        "1	2026-11-28 10:00	2026-11-28 11:00	Before	Work	False	NoRecurrence",
        "2	2026-12-01 09:00	2026-12-01 10:00	Team meeting	Work	False	NoRecurrence",
        "3	2026-12-01 14:00	2026-12-01 15:30	Dentist	Private	False	NoRecurrence",
        "4	2026-12-05 10:00	2026-12-07 12:00	Trip	Private	False	NoRecurrence",
        "5	2026-12-10 00:00	2026-12-10 00:00	Holiday	Private	True	NoRecurrence",
        "6	2026-11-02 18:00	2026-11-02 19:00	Choir	Private	False	Weekly",
        "7	2025-12-24 00:00	2025-12-24 00:00	Christmas Eve	Private	True	Yearly",
        "8	2026-12-15 12:00	2026-12-15 13:00	Lunch	Work	False	NoRecurrence",
        "9	2027-01-03 10:00	2027-01-03 11:00	After	Work	False	NoRecurrence"}

    ''' <summary>Two appointments on December's last two days whose subjects both hold "call".</summary>
    Public LastDays As String() = {
        "10	2026-12-30 16:00	2026-12-30 17:00	Call Anna	Private	False	NoRecurrence",
        "11	2026-12-31 20:00	2026-12-31 21:00	Late call	Private	False	NoRecurrence"}

    ''' <summary>Points the Pocket Outlook stand-in at a new calendar file with these lines, under
    ''' German settings.</summary>
    Function Calendar(ByVal lines As String()) As String
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Environment.SetEnvironmentVariable("POCKETOUTLOOK_CALENDAR", path)
        Return path
    End Function

    ''' <summary>Runs the message loop for a while, so timers tick and boxes are answered.</summary>
    Sub Pump(ByVal ms As Integer)
        Dim until = Date.Now.AddMilliseconds(ms)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Calls a private handler of a form with empty event arguments.</summary>
    Sub Handler(ByVal target As Object, ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {target, If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>What the native stand-in writes to standard error while the action runs.</summary>
    Function NativeErrors(ByVal action As Action) As String
        Dim path = IO.Path.GetTempFileName()
        Dim saved = dup(2)
        Using file As New FileStream(path, FileMode.Create)
            dup2(file.SafeFileHandle.DangerousGetHandle().ToInt32(), 2)
            action()
            dup2(saved, 2)
        End Using
        Return IO.File.ReadAllText(path)
    End Function

    ''' <summary>What the code writes to standard output while the action runs.</summary>
    Function Output(ByVal action As Action) As String
        Dim saved = Console.Out
        Dim text As New StringWriter
        Console.SetOut(text)
        action()
        Console.SetOut(saved)
        Return text.ToString()
    End Function

    ''' <summary>Opens Month Viewer's main form as main does, answers the demo notice and waits for
    ''' Timer1's load; then December 2026 is to be shown, in German.</summary>
    Function OpenMonthViewer(Optional ByVal notice As Answer = Nothing, Optional ByVal language As String = "de_DE.UTF-8") As Form1
        Calendar(December)
        Environment.SetEnvironmentVariable("LC_ALL", language)
        ' What a new process starts with, before "month viewer.ini" is read.
        mode = False
        cat = Nothing
        ff = Nothing
        such = Nothing
        Dim form As New Form1
        ' The timer is not among the form's components; it stops with the form, as with its process.
        AddHandler form.Disposed, Sub() form.Timer2.Dispose()
        Using If(notice, New Answer("OK"))
            form.Show()
            Pump(900)
        End Using
        Sprache = 0
        Jahr = 2026
        Monat = 12
        Return form
    End Function

    ''' <summary>Ends the processes started with this program file; says whether there were any.</summary>
    Function Ended(ByVal program As String) As Boolean
        Pump(500)
        Dim found = False
        For Each running In Process.GetProcesses()
            Try
                If File.ReadAllText("/proc/" & running.Id & "/cmdline").Contains(program) Then
                    running.Kill()
                    found = True
                End If
            Catch ex As IOException
            End Try
        Next
        Return found
    End Function

    ''' <summary>The text of each row of the list: day, time, subject and Oid.</summary>
    Function Rows(ByVal form As Form1) As String()
        Return form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(s) s.Text))).ToArray()
    End Function
End Module

''' <summary>Answers each message or input box that opens while it lives with the named button,
''' after typing the input, and keeps the boxes' texts.</summary>
Friend Class Answer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly timer As New Timer With {.Interval = 50}

    Public Sub New(ByVal button As String, Optional ByVal input As String = Nothing)
        AddHandler timer.Tick, Sub() Reply(button, input)
        timer.Start()
    End Sub

    Private Sub Reply(ByVal button As String, ByVal input As String)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            Dim chosen = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = button)
            If chosen Is Nothing Then Continue For
            Dim message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Texts.Add(If(message Is Nothing, box.Controls.OfType(Of Label)().First().Text, CStr(message.GetValue(box))))
            For Each field In box.Controls.OfType(Of TextBox)()
                field.Text = input
            Next
            chosen.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
