''' <summary>One test a job of Month Viewer (MV1 to MV18), through Form1 as main opens it.</summary>
Imports Microsoft.Win32

Public Class MonthViewerTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose deletes the settings file after each test, so a test that writes none starts on the
    ''' defaults.
    ''' </summary>
    Private ReadOnly ini As String = apath() & "month viewer.ini"
    Private form As Form1

    Private ReadOnly Property CalendarLines As String()
        Get
            Return File.ReadAllLines(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR"))
        End Get
    End Property

    ''' <summary>Reads a value of Month Viewer's key, after writing it where one is given, and closes
    ''' the key again, as another program does.</summary>
    Private Function WeekPlanner(ByVal name As String, Optional ByVal value As Object = Nothing) As Object
        ' The key is opened writable, written only when a value is given, read back, and closed
        ' again when Using ends.
        Using key = Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)
            If value IsNot Nothing Then key.SetValue(name, value)
            Return key.GetValue(name)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        File.Delete(ini)
    End Sub

    <Fact>
    Public Sub MV1_StartShowsTheDemoNoticeAndLoadsSettingsAndARandomMonthOfThisYear()
        ' Line one is the table choice, line two the category, line three the font size;
        ' MenuItem12 and MenuItem23 show the first and last read back.
        File.WriteAllLines(ini, {"True", "Work", "5"})
        Dim notice As New Answer("OK")
        form = OpenMonthViewer(notice, "en_US.UTF-8")
        Assert.Equal({"This is a Demo version. Not all functions are available."}, notice.Texts)
        Assert.Equal("File", form.MenuItem1.Text)
        Assert.True(form.MenuItem12.Checked)
        Assert.True(form.MenuItem23.Checked)
        Assert.Equal("Work", cat)
        ' The month is random, so only the shape "name, this year: n Entries" is checked.
        Assert.Matches("^\w+, " & Year(Now) & ": \d+ Entries$", form.Label1.Text)
        Assert.Equal("*.*", form.ComboBox1.Items(0))
        Assert.Equal(0, WeekPlanner("Refresh"))
    End Sub

    <Fact>
    Public Sub MV2_MonthListShowsEachAppointmentAndOneFillerRowPerEmptyDay()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        Dim list = Rows(form)
        Assert.Equal("Dezember, 2026: 10 Einträge", form.Label1.Text)
        ' Nine days start an entry (1, 5, 7, 10, 14, 15, 21, 24, 28) and the month holds 10
        ' entries, so 22 filler rows plus 10 make 32.
        Assert.Equal(31 - 9 + 10, list.Length)
        ' Rows read day|time|subject|Oid; day 2 has nothing and gets one filler row with Oid -1.
        Assert.Equal({"1|09:00-10:00|Team meeting|2", "1|14:00-15:30|Dentist|3", "2|||-1"}, list.Take(3))
        ' The trip from the 5th to the 7th is one row whose day cell shows the span.
        Assert.Contains("5-7|10:00-12:00|Trip|4", list)
        ' The weekly Choir from 2 November recurs on December's Mondays, the last on the 28th,
        ' whose weekday cell is Mo.
        Assert.Equal("Mo", form.ListView1.Items(Array.IndexOf(list, "28|18:00-19:00|Choir|6")).Text)
        ' The last day is read to its end.
        Calendar(December.Concat(LastDays).ToArray())
        readCalendar(form.ListView1, form.Label1)
        ' With LastDays added, the 31st's 20:00 call must be the final row.
        Assert.Equal("31|20:00-21:00|Late call|11", Rows(form).Last())
    End Sub

    <Fact>
    Public Sub MV3_TableShowsTheSameRowsInTheGridAndTheChoiceIsSaved()
        form = OpenMonthViewer()
        form.MenuItem12.PerformClick()
        Dim grid = form.C1FlexGrid1
        Assert.True(grid.Visible)
        Assert.Equal({"WT", "Tag", "Zeit", "Betreff"}, Enumerable.Range(0, 4).Select(Function(c) grid.Cols(c).Caption))
        ' One caption row plus the same 32 rows as the list.
        Assert.Equal(1 + 32, grid.Rows.Count)
        ' 1 December 2026 is a Tuesday, so the first row's weekday is Di; column 4 holds the Oid.
        Assert.Equal({"Di", "1", "09:00-10:00", "Team meeting", "2"}, Enumerable.Range(0, 5).Select(Function(c) CStr(grid(1, c))))
        Calendar(December.Concat(LastDays).ToArray())
        ' readCalendar2 refills the grid from the new file; its last row is the 31st's Late call.
        readCalendar2(form.Label1)
        Assert.Equal("Late call", grid(grid.Rows.Count - 1, 3))
        form.Refresh()
        ' After a refresh the Oid column is hidden at width 0.
        Assert.Equal(0, grid.Cols(4).Width)
        form.Close()
        Assert.Equal("True", File.ReadAllLines(ini)(0))
    End Sub

    <Fact>
    Public Sub MV4_SteppingKalenderAndRegistryJumpStayBehindTheDemoCheck()
        form = OpenMonthViewer()
        ' Both stepping buttons are disabled in the demo, so the test calls their private handlers
        ' directly.
        Assert.False(form.Button1.Enabled Or form.Button3.Enabled)
        Handler(form, "Button3_Click")
        ' January 2027 holds After on the 3rd and Choir on the Mondays 4, 11, 18 and 25: 5
        ' entries.
        Assert.Equal("Januar, 2027: 5 Einträge", form.Label1.Text)
        Handler(form, "Button1_Click")
        Assert.Equal("Dezember, 2026: 10 Einträge", form.Label1.Text)
        Using answer As New Answer("OK")
            ' Button2 opens the KX form; its own Button2 answers with the demo notice.
            form.Button2.PerformClick()
            Pump(300)
            KX.Button2.PerformClick()
            Assert.Equal("Dies ist eine Demoversion, es sind nicht alle Funktionen verfügbar.", answer.Texts.Last())
        End Using
        WeekPlanner("Jahrx", 1)
        WeekPlanner("Datum", "01.03.2027")
        ' Even with Jahrx at 1 and a March date waiting, a tick keeps the month at 12.
        Handler(form, "Timer2_Tick")
        Assert.Equal(12, Monat)
        ' Jahrx is set back so later tests find it cleared.
        WeekPlanner("Jahrx", 0)
    End Sub

    <Fact>
    Public Sub MV5_CategoriesAreListedOnceAndGoShowsOnlyTheChosenOne()
        form = OpenMonthViewer()
        ' MenuItem11 opens the category panel and Button4 fills its box: "*.*" first, then each
        ' category once.
        form.MenuItem11.PerformClick()
        form.Button4.PerformClick()
        Assert.Equal({"*.*", "Private", "Work"}, form.ComboBox1.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
        ' A calendar with one category lists it too.
        Calendar(December.Select(Function(l) l.Replace("Private", "Work")).ToArray())
        form.Button4.PerformClick()
        Assert.Equal({"*.*", "Work"}, form.ComboBox1.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
        Calendar(December)
        form.ComboBox1.Text = "Work"
        ' Go with Work hides the panel and leaves only December's Work appointments besides filler
        ' rows: the meeting on the 1st and Lunch on the 15th.
        form.Button6.PerformClick()
        Assert.False(form.Panel1.Visible)
        Assert.Equal({"1|09:00-10:00|Team meeting|2", "15|12:00-13:00|Lunch|8"}, Rows(form).Where(Function(r) Not r.EndsWith("|-1")))
        form.MenuItem11.PerformClick()
        form.Button5.PerformClick()
        Assert.False(form.Panel1.Visible)
        form.Close()
        Assert.Equal("Work", File.ReadAllLines(ini)(1))
    End Sub

    <Fact>
    Public Sub MV6_NewMakesAnAppointmentOnTheSelectedDayAndReloads()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        ' Row 2 is the filler of day 2, so New makes a 08:00 to 16:00 appointment on 2 December
        ' with the next Oid 10 and no category, and the list reloads.
        form.ListView1.Items(2).Selected = True
        form.ListView1.ContextMenu.MenuItems(0).PerformClick()
        Assert.Contains("10	2026-12-02 08:00	2026-12-02 16:00	Neu...		False	NoRecurrence", CalendarLines)
        Assert.Contains("2|08:00-16:00|Neu...|10", Rows(form))
    End Sub

    <Fact>
    Public Sub MV7_OpenShowsTheSelectedAppointmentAndAFillerRowNothing()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        form.ListView1.Items(1).Selected = True
        ' Open writes the subject and both date-times to standard output, in German date format.
        Assert.Equal("Appointment: Dentist, 01.12.2026 14:00 - 01.12.2026 15:30" & vbLf, Output(Sub() form.ListView1.ContextMenu.MenuItems(1).PerformClick()))
        form.ListView1.Items(1).Selected = False
        form.ListView1.Items(2).Selected = True
        ' A filler row has Oid -1, and Open writes nothing for it.
        Assert.Equal("", Output(Sub() form.ListView1.ContextMenu.MenuItems(1).PerformClick()))
    End Sub

    <Fact>
    Public Sub MV8_DeleteAsksAndOnYesRemovesTheAppointmentAndTheRow()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        form.ListView1.Items(1).Selected = True
        Using no As New Answer("No")
            form.ListView1.ContextMenu.MenuItems(2).PerformClick()
            ' The question names Dentist; on No the calendar file is unchanged.
            Assert.Equal({"Wollen Sie diesen Eintrag löschen? Dentist"}, no.Texts)
        End Using
        Assert.Equal(December, CalendarLines)
        Using New Answer("Yes")
            form.ListView1.ContextMenu.MenuItems(2).PerformClick()
        End Using
        ' Yes removes just the line of Oid 3 and its row.
        Assert.Equal(December.Where(Function(l) Not l.StartsWith("3" & vbTab)), CalendarLines)
        Assert.DoesNotContain("1|14:00-15:30|Dentist|3", Rows(form))
    End Sub

    <Fact>
    Public Sub MV9_SendPerIrPutsTheAppointmentIntoTheInfraredFolderAndSends()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        form.ListView1.Items(0).Selected = True
        ' MenuItems(4) sends the selected Team meeting and reports it on standard output.
        Assert.Equal("Sent: Team meeting, 01.12.2026 09:00 - 01.12.2026 10:00" & vbLf, Output(Sub() form.ListView1.ContextMenu.MenuItems(4).PerformClick()))
    End Sub

    <Fact>
    Public Sub MV10_SearchSelectsTheNextRowWhoseSubjectHoldsTheText()
        form = OpenMonthViewer()
        Calendar(December.Concat(LastDays).ToArray())
        readCalendar(form.ListView1, form.Label1)
        ' Menu and toolbar take turns: four hits, a pass that finds nothing, then the first again;
        ' then "CALL": a hit on the last row after one on the row before it, each handler after the other.
        Dim found As New List(Of String)
        ' toolbar(pass) picks the toolbar button's handler over the menu item; the input box gets
        ' CHOIR for passes 0 to 10, then CALL.
        Dim toolbar = {False, True, False, True, False, True, False, True, False, True, False, False, True, True, False}
        For pass = 0 To 14
            ' Upper-case CHOIR still finds Choir, so matching ignores case.
            Using New Answer("OK", If(pass < 11, "CHOIR", "CALL"))
                If toolbar(pass) Then Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton2)) Else form.MenuItem15.PerformClick()
            End Using
            ' The day of each selected row is recorded; a pass that finds nothing leaves the last
            ' selection, hence 28 twice.
            found.Add(String.Join(" ", form.ListView1.SelectedIndices.Cast(Of Integer)().Select(Function(i) Rows(form)(i).Split("|"c)(0))))
        Next
        Assert.Equal({"7", "14", "21", "28", "28", "7", "14", "21", "28", "28", "7", "30", "31", "30", "31"}, found)
    End Sub

    <Fact>
    Public Sub MV11_FontSizeSetsFontsColumnsImagesAndTheCheckedItem()
        form = OpenMonthViewer()
        form.MenuItem16.PerformClick()
        ' Size 4 is bold Tahoma, with a 22-unit first column and ImageList3 for the small images.
        Assert.Equal(New Font("Tahoma", 4, FontStyle.Bold), form.ListView1.Font)
        Assert.Equal(22, form.ListView1.Columns(0).Width)
        Assert.Same(form.ImageList3, form.ListView1.SmallImageList)
        Assert.True(form.MenuItem16.Checked And Not form.MenuItem17.Checked)
        form.MenuItem20.PerformClick()
        ' After MenuItem20, ToolBarButton1 steps the size around its cycle to 4.
        Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton1))
        Assert.Equal(4, ff)
    End Sub

    <Fact>
    Public Sub MV12_IrReceiveSaysItIsNotSupportedFromVersion5On()
        form = OpenMonthViewer()
        Using answer As New Answer("OK")
            form.MenuItem22.PerformClick()
            Assert.Equal({"Der Infrarotempfang-Dialog wird ab WM 5.0 nicht mehr unterstützt."}, answer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub MV13_ExitSavesTheSettingsAndCloses()
        form = OpenMonthViewer()
        ' MenuItem24 gives size 6; MenuItem2 then saves list view, no category and 6, and closes.
        form.MenuItem24.PerformClick()
        form.MenuItem2.PerformClick()
        Assert.True(form.IsDisposed)
        Assert.Equal({"False", "", "6"}, File.ReadAllLines(ini))
    End Sub

    <Fact>
    Public Sub MV14_ExitWindowsStartsTurnOff()
        form = OpenMonthViewer()
        ' Starting TurnOff.net.exe from the program's folder fails with "cannot start" on standard
        ' error, which shows the start was tried.
        Assert.Contains("cannot start " & apath().Replace("\", "/") & "TurnOff.net.exe", NativeErrors(Sub() form.MenuItem3.PerformClick()))
    End Sub

    <Fact>
    Public Sub MV15_InfoWritesAboutIniAndStartsAbout()
        form = OpenMonthViewer()
        ' Besides starting about.exe, Info writes the program's title and a version line into
        ' About.ini.
        Assert.Contains("about.exe", NativeErrors(Sub() form.MenuItem7.PerformClick()))
        Dim about = File.ReadAllLines(apath() & "About.ini")
        Assert.Equal("Monats Planer.Net [Demo]", about(0))
        Assert.StartsWith("6.2 Time: ", about(1))
    End Sub

    <Fact>
    Public Sub MV16_MailAndInternetOpenTheVendorsPagesInIexplore()
        form = OpenMonthViewer()
        ' Both items start iexplore.exe with a page address; the second address ends its line.
        Assert.Contains("iexplore.exe http://www.vendor.example/asp/emailppc.aspx?Monats Planer.Net", NativeErrors(Sub() form.MenuItem8.PerformClick()))
        Assert.Contains("iexplore.exe http://www.vendor.example" & vbLf, NativeErrors(Sub() form.MenuItem9.PerformClick()))
    End Sub

    <Fact>
    Public Sub MV17_OverviewsStartMonatXBesideMonthViewerAndJahrX()
        form = OpenMonthViewer()
        form.MenuItem25.PerformClick()
        ' Ended finds and kills the monatX.exe process that MenuItem25 started from the program's
        ' folder.
        Assert.True(Ended(apath().Replace("\", "/") & "monatX.exe"))
        Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton3))
        Assert.True(Ended("monatX.exe"))
        Assert.Contains("jahrX.exe", NativeErrors(Sub() Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton4))))
    End Sub

    <Fact>
    Public Sub MV18_RefreshAndTheRegistryRefreshFlagReload()
        form = OpenMonthViewer()
        File.AppendAllLines(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR"), {"20	2026-12-03 08:00	2026-12-03 09:00	Added	Work	False	NoRecurrence"})
        ' MenuItem5 reloads, so a line appended to the file shows up.
        form.MenuItem5.PerformClick()
        Assert.Contains("3|08:00-09:00|Added|20", Rows(form))
        File.AppendAllLines(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR"), {"21	2026-12-04 08:00	2026-12-04 09:00	Pushed	Work	False	NoRecurrence"})
        ' Once Timer2 has ticked, another program sets Refresh in Mono's registry file of the key.
        Pump(1100)
        ' Mono keeps the registry in files, under MONO_REGISTRY_PATH or else a registry folder
        ' next to the machine configuration.
        Dim store = If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), Path.Combine(Path.GetDirectoryName(Runtime.InteropServices.RuntimeEnvironment.SystemConfigurationFile), "..", "registry"))
        ' The key's values file is overwritten with Refresh as 1.
        File.WriteAllText(Path.Combine(store, "LocalMachine", "software", "telvotra", "weekplanner", "values.xml"), "<values><value name=""Refresh"" type=""int"">1</value></values>")
        ' Later ticks see the flag, load the pushed line and set Refresh back to 0.
        Pump(2000)
        Assert.Contains("4|08:00-09:00|Pushed|21", Rows(form))
        Assert.Equal(0, WeekPlanner("Refresh"))
    End Sub
End Class
