Imports System.Globalization
Imports MonatX

''' <summary>One test a job of monatX (MX1 to MX8), through its form as Main opens it.</summary>
Public Class MonatXTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose deletes this file after every test, so each test decides whether monatX starts with
    ''' a saved font size or with none.
    ''' </summary>
    Private ReadOnly fontIni As String = apath() & "month font.ini"
    ''' <summary>
    ''' Dates come from the current month's first day, so the tests hold in any month: AddDays(2)
    ''' gives the 3rd and AddMonths(1).AddDays(-1) the last day, e.g. the 30th of a 30-day month.
    ''' </summary>
    Private ReadOnly first As Date = DateSerial(Year(Now), Month(Now), 1)
    Private form As MonatX.MonatX

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        File.Delete(fontIni)
    End Sub

    ''' <summary>Opens monatX on this month, in German, with two appointments on the 3rd and one in
    ''' the afternoon of the last day.</summary>
    Private Sub Open(Optional ByVal culture As String = "de-DE")
        Calendar({"1	" & first.AddDays(2).ToString("yyyy-MM-dd") & " 09:00	" & first.AddDays(2).ToString("yyyy-MM-dd") & " 10:00	Team meeting	Work	False	NoRecurrence",
                  "2	" & first.AddDays(2).ToString("yyyy-MM-dd") & " 14:00	" & first.AddDays(2).ToString("yyyy-MM-dd") & " 15:00	Dentist	Private	False	NoRecurrence",
                  "3	" & first.AddMonths(1).AddDays(-1).ToString("yyyy-MM-dd") & " 15:00	" & first.AddMonths(1).AddDays(-1).ToString("yyyy-MM-dd") & " 16:00	Review	Work	False	NoRecurrence"})
        ' Calendar sets German culture itself, so the requested culture must be set after it to
        ' take effect.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Environment.SetEnvironmentVariable("LC_ALL", "de_DE.UTF-8")
        ' As in a new process, no layout runs before the form has loaded and no size is read.
        Power = False
        ' Reset like Power, so the size of an earlier test does not carry over into this form.
        schrift = Nothing
        form = New MonatX.MonatX
        form.Show()
        Pump(300)
    End Sub

    ''' <summary>The context menu item of the newest form: New, Open or Delete.</summary>
    Private Function Context(ByVal index As Integer) As MenuItem
        ' The last three items of CM are taken, so index 0 to 2 picks New, Open or Delete; with
        ' five items, index 1 gives item 3.
        Return CM.MenuItems(CM.MenuItems.Count - 3 + index)
    End Function

    Private Sub FocusDay(ByVal d As Integer)
        ' The form is activated first so the day list can take focus; the context items act on
        ' whichever day is focused, and the pause lets the focus events run.
        form.Activate()
        lz(d).Focus()
        Pump(200)
    End Sub

    <Fact>
    Public Sub MX1_StartLaysOutThisMonthWithEachAppointmentUnderItsDay()
        ' The first start, with no "month font.ini", takes size 7 and saves it.
        File.Delete(fontIni)
        Open()
        ' Without a file, MenuItem6 is the checked size, and 7 is written as the file's first
        ' line.
        Assert.True(form.MenuItem6.Checked)
        Assert.Equal(7.0F, lz(1).Font.Size)
        Assert.Equal("7", File.ReadAllLines(fontIni)(0))
        form.Dispose()
        File.WriteAllText(fontIni, "5" & vbLf)
        Open()
        Assert.Equal(MonthName(Month(Now)) & " " & Year(Now), form.Text)
        Assert.True(form.MenuItem4.Checked)
        Assert.Equal("Menü", form.MenuItem1.Text)
        Assert.Equal(5.0F, lz(3).Font.Size)
        ' The header is the day and the weekday's first two letters; if the 3rd is a Thursday, it
        ' reads "3, Do".
        Assert.Equal("3, " & Mid(WeekdayNameB(Weekday(first.AddDays(2))), 1, 2), lz(3).Columns(0).Text)
        Assert.Equal({"Team meeting", "Dentist"}, lz(3).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Assert.Equal("2", lz(3).Items(1).SubItems(1).Text)
        Assert.Equal("Review", lz(Day(first.AddMonths(1).AddDays(-1))).Items(0).Text)
        ' Only the month's days are visible: in a 30-day month lz(31) stays hidden and 30 are
        ' counted.
        Assert.Equal(Day(first.AddMonths(1).AddDays(-1)), Enumerable.Range(1, 31).Count(Function(d) lz(d).Visible))
    End Sub

    <Fact>
    Public Sub MX2_PreviousThisAndNextMonthWrapAtTheYearsEnds()
        Open()
        Module1.Jahr = 2027
        Module1.Monat = 1
        form.MenuItem9.PerformClick()
        ' From January 2027, Previous wraps the year down to December 2026; two Next clicks then
        ' reach Januar and Februar 2027.
        Assert.Equal("Dezember 2026", form.Text)
        form.MenuItem11.PerformClick()
        form.MenuItem11.PerformClick()
        Assert.Equal("Februar 2027", form.Text)
        form.MenuItem10.PerformClick()
        Assert.Equal(MonthName(Month(Now)) & " " & Year(Now), form.Text)
        Dim width = lz(1).Width
        form.Width += 70
        ' Each day column is a seventh of the form's width, compared after rounding; if the form
        ' grows from 560 to 630, a column goes from 80 to 90.
        Assert.Equal(form.Width / 7, lz(1).Width, 0)
        Assert.NotEqual(width, lz(1).Width)
    End Sub

    <Fact>
    Public Sub MX3_FontSizeChecksOneItemSetsFontsAndIsSaved()
        Open()
        form.MenuItem3.PerformClick()
        ' Only the clicked size item stays checked, and its size 4 goes into the fonts and the
        ' file.
        Assert.Equal({True, False, False, False}, {form.MenuItem3.Checked, form.MenuItem4.Checked, form.MenuItem5.Checked, form.MenuItem6.Checked})
        Assert.Equal(4.0F, lz(1).Font.Size)
        Assert.Equal("4", File.ReadAllLines(fontIni)(0))
    End Sub

    <Fact>
    Public Sub MX4_NewMakesAnAppointmentOnTheFocusedDay()
        Open()
        FocusDay(5)
        Using New Answer("OK")
            Context(0).PerformClick()
        End Using
        ' Focusing day 5 puts the new 08:00 to 16:00 appointment "Neu..." on first.AddDays(4); day
        ' 5 was empty, so it becomes its first item.
        Assert.Contains(first.AddDays(4).ToString("yyyy-MM-dd") & " 08:00	" & first.AddDays(4).ToString("yyyy-MM-dd") & " 16:00	Neu...", File.ReadAllText(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR")))
        Assert.Equal("Neu...", lz(5).Items(0).Text)
    End Sub

    <Fact>
    Public Sub MX5_OpenShowsTheSelectedAppointmentOfTheFocusedDay()
        Open()
        FocusDay(3)
        ' Items(1) is Dentist, since the 09:00 meeting is listed before the 14:00 one.
        lz(3).Items(1).Selected = True
        Assert.StartsWith("Appointment: Dentist, ", Output(Sub() Context(1).PerformClick()))
    End Sub

    <Fact>
    Public Sub MX6_DeleteAsksAndOnYesRemovesTheAppointmentAndOnNoStillLaysOutOnResize()
        Open()
        FocusDay(3)
        lz(3).Items(0).Selected = True
        Using no As New Answer("No")
            Context(2).PerformClick()
            ' On No, the box names the selected subject and the day keeps both appointments.
            Assert.Equal({"Wollen Sie diesen Eintrag löschen? Team meeting"}, no.Texts)
        End Using
        Assert.Equal(2, lz(3).Items.Count)
        form.Width += 70
        Assert.Equal(form.Width / 7, lz(1).Width, 0)
        ' Day 3 is focused and its first row selected again, so the Yes pass deletes Team meeting.
        FocusDay(3)
        lz(3).Items(0).Selected = True
        Using New Answer("Yes")
            Context(2).PerformClick()
        End Using
        Assert.Equal({"Dentist"}, lz(3).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Assert.DoesNotContain("Team meeting", File.ReadAllText(Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR")))
    End Sub

    <Fact>
    Public Sub MX7_HintTellsOfVgaLandscapeAndFont4()
        Open()
        Using answer As New Answer("OK")
            form.MenuItem8.PerformClick()
            Assert.Equal({"Diese Darstellung ist am Besten geeignet für Pocket PCs mit VGA (480x640 Pixel) und Querformat Ansicht und Schriftgröße 4."}, answer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub MX8_ExitCloses()
        Open()
        form.MenuItem13.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class
