Imports System.Globalization

''' <summary>The rules, branches and error paths that Month Viewer's and monatX's jobs rest on.</summary>
Public Class RuleTests
    Implements IDisposable

    Private ReadOnly ini As String = apath() & "month viewer.ini"
    Private form As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        File.Delete(ini)
    End Sub

    <Fact>
    Public Sub ReadCalendarFillsEmptyDaysOnceMergesAdjacentRepeatsAndHidesMidnightTimes()
        form = OpenMonthViewer()
        Calendar({"1	2026-12-03 09:00	2026-12-03 10:00	Call	Work	False	NoRecurrence",
                  "2	2026-12-03 09:00	2026-12-03 10:00	Call	Work	False	NoRecurrence",
                  "3	2026-12-30 08:00	2026-12-31 00:01	Night	Work	False	NoRecurrence"})
        readCalendar(form.ListView1, form.Label1)
        Dim list = Rows(form)
        ' The two equal lines merge into one, so with Night the month counts 2 entries.
        Assert.Equal("Dezember, 2026: 2 Einträge", form.Label1.Text)
        ' Days 1, 2 and 4 each get a single filler; day 3 shows the merged Call with Oid 1, the
        ' first line.
        Assert.Equal({"1|||-1", "2|||-1", "3|09:00-10:00|Call|1", "4|||-1"}, list.Take(4))
        ' Night spans 30-31 with no time shown, and day 31 still gets its own filler.
        Assert.Equal({"30-31||Night|3", "31|||-1"}, list.Skip(29))
        Calendar({})
        readCalendar(form.ListView1, form.Label1)
        Assert.Equal(Enumerable.Range(1, 31).Select(Function(d) d & "|||-1"), Rows(form))
    End Sub

    <Fact>
    Public Sub GetMin2TakesTheSmallestUnusedKeyTheLastRowOnTiesAndRowZeroWhenNoneIsLeft()
        ' ReDim gives both arrays fresh, empty contents, so nothing from an earlier test remains.
        ReDim termine(512, 7)
        ReDim ixx(512)
        termine(1, 7) = "150900"
        termine(2, 7) = "030000"
        termine(3, 7) = "150900"
        termine(4, 7) = "312359"
        maxx = 4
        ' Successive calls give 030000 from row 2, then the tied 150900 of row 3 before row 1,
        ' then 312359 of row 4, and 0 once all are taken.
        Assert.Equal({2, 3, 1, 4, 0}, Enumerable.Range(1, 5).Select(Function(i) CInt(GetMin2())))
    End Sub

    <Fact>
    Public Sub GridSearchMovesTheCurrentRowStartsOverAfterAPassWithoutHitAndOpenActsOnIt()
        form = OpenMonthViewer()
        Calendar(December.Concat(LastDays).ToArray())
        form.MenuItem12.PerformClick()
        Dim grid = form.C1FlexGrid1
        Dim found As New List(Of String)
        ' A pass from the row after Lunch finds nothing and leaves the row; the next finds Lunch.
        ' Then "call": the last row after the row before it, each handler after the other.
        Dim toolbar = {False, True, True, False, False, False, True, True, False}
        For pass = 0 To 8
            ' Row 2 is Dentist, so a pass that finds nothing shows Dentist; lower-case lunch and
            ' call still match.
            grid.Row = 2
            Using New Answer("OK", If(pass < 5, "lunch", "call"))
                If toolbar(pass) Then Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton2)) Else form.MenuItem15.PerformClick()
            End Using
            found.Add(CStr(grid(grid.Row, 3)))
        Next
        ' The search keeps its own start row: after a hit it resumes past it, not from row 2, so
        ' Lunch and a fruitless pass alternate.
        Assert.Equal({"Lunch", "Dentist", "Lunch", "Dentist", "Lunch", "Call Anna", "Late call", "Call Anna", "Late call"}, found)
        Assert.StartsWith("Appointment: Late call, ", Output(Sub() grid.ContextMenu.MenuItems(1).PerformClick()))
    End Sub

    <Fact>
    Public Sub SearchWrapsFromTheLastRowAndAnEmptyTextDoesNothing()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        Using New Answer("OK", "")
            form.MenuItem15.PerformClick()
        End Using
        Assert.Equal(0, form.ListView1.SelectedIndices.Count)
        ' After a hit on the last row anfang has passed it.
        anfang = 32
        Using New Answer("OK", "meeting")
            form.MenuItem15.PerformClick()
        End Using
        Assert.Equal({0}, form.ListView1.SelectedIndices.Cast(Of Integer)())
        Assert.Equal(1, anfang)
    End Sub

    <Fact>
    Public Sub GridDeleteClearsTimeAndSubjectButKeepsTheDayRow()
        form = OpenMonthViewer()
        form.MenuItem12.PerformClick()
        form.C1FlexGrid1.Row = 2
        Using New Answer("Yes")
            form.C1FlexGrid1.ContextMenu.MenuItems(2).PerformClick()
        End Using
        ' Dentist's row keeps day 1 and Oid 3 but loses time and subject, while the file loses
        ' Dentist's line.
        Assert.Equal({"1", "", "", "3"}, Enumerable.Range(1, 4).Select(Function(c) CStr(form.C1FlexGrid1(2, c))))
        Assert.Equal(December.Length - 1, File.ReadAllLines(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR")).Length)
    End Sub

    <Fact>
    Public Sub AFontSizeOutsideTheCycleStaysAndChecksNoItem()
        form = OpenMonthViewer()
        ff = 8
        Handler(form, "ToolBar1_ButtonClick", New ToolBarButtonClickEventArgs(form.ToolBarButton1))
        Assert.Equal(8, ff)
        ' Size 8 is regular Tahoma with a 32-unit first column, and no size item under MenuItem14
        ' is checked.
        Assert.Equal(New Font("Tahoma", 8, FontStyle.Regular), form.ListView1.Font)
        Assert.Equal(32, form.ListView1.Columns(0).Width)
        Assert.DoesNotContain(form.MenuItem14.MenuItems.Cast(Of MenuItem)(), Function(i) i.Checked)
    End Sub

    <Fact>
    Public Sub SettingsFallBackToTheListAllCategoriesAndFont7WhenMissingOrShort()
        form = OpenMonthViewer()
        ' Without a settings file the list shows and MenuItem17 is checked.
        Assert.False(form.MenuItem12.Checked Or form.C1FlexGrid1.Visible)
        Assert.True(form.MenuItem17.Checked)
        form.Dispose()
        ' A file with only its first line turns the table on and leaves size 7 and no category.
        File.WriteAllLines(ini, {"True"})
        form = OpenMonthViewer()
        Assert.True(form.MenuItem12.Checked)
        Assert.Equal(7, CInt(ff))
        Assert.Null(cat)
    End Sub

    <Fact>
    Public Sub WithATallMenuBarOpenGoesToOidExeThroughOidIni()
        form = OpenMonthViewer()
        readCalendar(form.ListView1, form.Label1)
        ' A menu bar height of 30 under ControlPanel\Sip makes Open hand over to oid.exe, and
        ' oid.ini gets the verb and Dentist's Oid 3.
        Dim sip = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Sip")
        Try
            sip.SetValue("MenuBarHeight", 30, Microsoft.Win32.RegistryValueKind.DWord)
            form.ListView1.Items(1).Selected = True
            Assert.Contains("oid.exe", NativeErrors(Sub() form.ListView1.ContextMenu.MenuItems(1).PerformClick()))
            Assert.Equal({"open", "3"}, File.ReadAllLines(apath() & "oid.ini"))
        Finally
            ' The key is removed even when an assertion fails, so other tests see no tall menu
            ' bar.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("ControlPanel\Sip")
        End Try
        Assert.False(vga())
    End Sub

    <Fact>
    Public Sub WeekdayNameBNamesSundayToSaturdayInBothLanguagesAndNothingElse()
        Sprache = 0
        ' Sprache 0 gives German names and 1 English; 1 is Sunday and 7 Saturday, and any other
        ' number gives Nothing.
        Assert.Equal({"Sonntag", "Montag", "Samstag"}, {WeekdayNameB(1), WeekdayNameB(2), WeekdayNameB(7)})
        Sprache = 1
        Assert.Equal({"Sunday", "Monday", "Saturday"}, {WeekdayNameB(1), WeekdayNameB(2), WeekdayNameB(7)})
        Assert.Null(WeekdayNameB(8))
    End Sub

    ''' <summary>Opens monatX on the given month under the given culture and its language.</summary>
    Private Function MonatXOn(ByVal culture As String, ByVal month As Integer, Optional ByVal year As Integer = 2026) As MonatX.MonatX
        Calendar({})
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        ' As in a new process, no layout runs before the form has loaded.
        Power = False
        Dim overview As New MonatX.MonatX
        overview.Show()
        Sprache = If(culture.StartsWith("de"), 0, 1)
        MonatX.Module1.Jahr = year
        MonatX.Module1.Monat = month
        overview.createMonat()
        Return overview
    End Function

    <Fact>
    Public Sub MonatXPutsTheFirstOfASundayMonthLastWhenMondayComesFirstAndFirstWhenSundayDoes()
        Using overview = MonatXOn("de-DE", 11)
            ' November 2026 starts on a Sunday: with Monday first it sits in the last of seven
            ' columns, at Left 6 × Width / 7; with Sunday first, at 0.
            Assert.Equal(CInt(6 * overview.Width / 7), MonatX.Module1.lz(1).Left)
        End Using
        Using overview = MonatXOn("en-US", 11)
            Assert.Equal(0, MonatX.Module1.lz(1).Left)
            Assert.Equal(CInt(overview.Width / 7), MonatX.Module1.lz(2).Left)
        End Using
    End Sub

    <Fact>
    Public Sub MonatXGivesAMonthTheWeekRowsOfItsFirstWeekdayAndJanuarySixSoEveryDayShows()
        Dim height = Screen.PrimaryScreen.WorkingArea.Height
        ' February 2026 begins on a Sunday, column 6 with Monday first, and 6 + 28 = 34 cells fill
        ' 5 rows; January 2026 needs 5 by that count yet gets 6.
        Dim months As (Culture As String, Year As Integer, Month As Integer, Rows As Integer)() = {("de-DE", 2026, 2, 5), ("de-DE", 2026, 1, 6), ("en-US", 2027, 1, 6), ("en-GB", 2026, 11, 6)}
        For Each shown In months
            Using overview = MonatXOn(shown.Culture, shown.Month, shown.Year)
                ' Each day list is the working area's height divided by the rows, less 7; with 768
                ' and 6 rows, 121.
                Assert.Equal(CInt(height / shown.Rows - 7), MonatX.Module1.lz(1).Height)
                Assert.Equal(Date.DaysInMonth(shown.Year, shown.Month), Enumerable.Range(1, 31).Count(Function(d) MonatX.Module1.lz(d).Visible))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SchriftxWidensTheColumnOfADayWithFewEntriesForTheFontSize()
        Using overview = MonatXOn("de-DE", 12)
            Dim cell = overview.Width / 7
            MonatX.Module1.lz(1).Items.Add("One")
            MonatX.Module1.lz(1).Items.Add("Two")
            ' At size 6 a day holding two entries gets a column 15 narrower than the cell, an
            ' empty day one 2 narrower.
            MonatX.Module1.schrift = 6
            overview.schriftx()
            Assert.Equal({CInt(cell - 15), CInt(cell - 2)}, {MonatX.Module1.lz(1).Columns(0).Width, MonatX.Module1.lz(2).Columns(0).Width})
            MonatX.Module1.schrift = 4
            overview.schriftx()
            ' At size 4 the same two entries keep the wider column, the cell less 2.
            Assert.Equal(CInt(cell - 2), MonatX.Module1.lz(1).Columns(0).Width)
        End Using
    End Sub

End Class
