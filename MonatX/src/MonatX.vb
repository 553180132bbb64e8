' Shows one calendar month as a grid of day lists filled with appointments from the device's
' Pocket Outlook calendar. The user can step between months, pick a font size and open, create or
' delete entries from a shortcut menu. On load, the saved font size and the language are read,
' thirty-one hidden day lists are created once, and createMonat then lays out and fills the month.
' The month and year, font size, language, the day lists and the Power flag are shared by all
' handlers. Power is cleared while a rebuild or a menu action runs, so Resize does not rebuild
' during it.
Imports InTheHand.PocketOutlook
Imports System.IO
Imports System.Globalization

Public Class MonatX

    ''' <summary>
    ''' Entry point that runs the form until it is closed.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New MonatX)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub MonatX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The font size is read before any list exists, so schriftx and createMonat later use the
        ' stored value.
        lesenSchrift()
        Jahr = Year(Now)
        Monat = Month(Now)
        ' The language is read before createList, since AddContextmenu picks its texts from
        ' Sprache.
        initsprache()
        ' createList must run before createMonat, because createMonat only positions, relabels and
        ' fills the lists created here.
        createList()
        createMonat()
        Power = True
    End Sub

    ''' <summary>
    ''' A Sprache of 0 keeps the designer texts of the main menu. Any other value switches these
    ''' four items to English.
    ''' </summary>
    Public Sub initsprache()
        readSprache()
        If Sprache = 0 Then
        Else
            MenuItem1.Text = "Menu"
            MenuItem2.Text = "Font"
            MenuItem8.Text = "Hint"
            MenuItem13.Text = "Exit"
        End If
    End Sub

    ''' <summary>
    ''' Creates the thirty-one day lists once, indexed 1 to 31, all sharing the one context menu.
    ''' createMonat later shows only as many as the month has days.
    ''' </summary>
    Public Sub createList()
        AddContextmenu()
        Dim i, j
        ' One seventh of the form width, the width of a grid column.
        j = Me.Width / 7
        For i = 1 To 31
            lz(i) = New ListView
            Me.Controls.Add(lz(i))
            lz(i).Columns.Add(i, CInt(j - 15), HorizontalAlignment.Left)
            ' A second column of width 0 holds each appointment's Oid out of sight. The
            ' context-menu handlers read it back as SubItems(1).
            lz(i).Columns.Add("oid", 0, HorizontalAlignment.Left)
            lz(i).Columns(0).Width = (j) - 15
            lz(i).Columns(1).Width = 0
            lz(i).ContextMenu = CM
            lz(i).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole month. It sizes the rows, places each day's list in its weekday column,
    ''' reads that month's appointments into the lists, then applies the font widths. With On Error
    ''' Resume Next, any failing step is skipped and the method continues.
    ''' </summary>
    Public Sub createMonat()
        On Error Resume Next

        Dim outlookApp As OutlookApplication
        Dim tg, mt, KnS, ZohT, c
        Dim ZHoch, ZBreit, lBreit, gz, wc, i, j
        Dim der, tUn
        Dim ed
        Dim fnt As System.Drawing.Font
        Dim ZZ
        Dim X
        Dim app As Appointment
        ' Cleared so that Resize events raised while the lists are moved do not start a second
        ' rebuild.
        Power = False
        Call mouse(11)
        Me.Text = MonthName(Monat, False) & " " & Jahr
        ZHoch = (Screen.PrimaryScreen.WorkingArea.Height / 5) - 5
        ZBreit = (Me.Width / 7)
        lBreit = (Me.Width / 7)
        gz = (Screen.PrimaryScreen.WorkingArea.Height / 5) - 7
        wc = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
        ' first is true only when the culture's week starts on Monday.
        first = (wc = DayOfWeek.Monday)
        ' Weekday from Sunday gives Sunday=1 … Saturday=7. Sunday is moved to 8 so that, in a
        ' Monday-first week, a month starting on Sunday goes in the last column (KnS reaches
        ' c-1 = 7 at column 6).
        c = Weekday(DateSerial(Jahr, Monat, 1), FirstDayOfWeek.Sunday)
        If c = 1 Then c = 8
        ' In a Sunday-first week every weekday moves one column to the right. For example, a month
        ' starting Wednesday gives c = 5, so the first day is placed at KnS = 4, the fourth
        ' column.
        If wc = DayOfWeek.Sunday Then c = c + 1

        ' The last day of the month is found as the day before the first of the next month. Monat
        ' + 1 = 13 rolls into January of the next year through DateSerial.
        tg = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        fnt = New System.Drawing.Font("Tahoma", schrift, FontStyle.Regular)
        der = DateSerial(Jahr, Monat, 1)
        tUn = DateSerial(Jahr, Monat, tg)

        ZohT = WocheX(tUn) - WocheX(der)
        ' January always gets six rows, whatever WocheX returns.
        If Monat = 1 Then ZohT = 5
        ' A Sunday-first month that starts on Sunday reaches 9 here. Setting c to 0 makes KnS >=
        ' -1 true at once, so day 1 lands in the first column.
        If (wc = DayOfWeek.Sunday And c = 9) Then c = 0
        ' The working-area height is shared among ZohT + 1 rows. For example, ZohT = 4 gives five
        ' rows, each one fifth of the height minus 5 pixels.
        gz = (Screen.PrimaryScreen.WorkingArea.Height / (ZohT + 1)) - 7
        ZHoch = (Screen.PrimaryScreen.WorkingArea.Height / (ZohT + 1)) - 5

        ' All thirty-one lists are hidden and emptied first, so days from a longer previous month
        ' do not stay on screen.
        For i = 1 To 31
            lz(i).Visible = False
            lz(i).Items.Clear()
        Next i
        ' Beginnen mit dem Einträgen:

        For j = 0 To ZohT
            For i = 0 To 6
                KnS = KnS + 1
                ' KnS counts grid cells from 1. Days start in the cell numbered c - 1 and stop
                ' once mt reaches the last day, so trailing cells stay empty.
                If KnS >= c - 1 And mt < tg Then
                    mt = mt + 1
                    lz(mt).Top = j * ZHoch
                    lz(mt).Left = i * ZBreit
                    lz(mt).Width = lBreit
                    lz(mt).Height = gz
                    lz(mt).Font = fnt
                    lz(mt).View = View.Details
                    ZZ = DateSerial(Jahr, Monat, mt)
                    ' The header becomes the day number followed by the first two letters of the
                    ' weekday name.
                    lz(mt).Columns(0).Text = mt & ", " & Mid(WeekdayNameB(Weekday(ZZ, FirstDayOfWeek.Sunday)), 1, 2)
                    lz(mt).Columns(0).Width = lBreit - 15
                    lz(mt).Visible = True

                    ' Ende -ZZ-
                End If
            Next i
        Next j
        '-----------------------------------------------------------------
        ' einlesen der Outlook.Eintragen
        '-----------------------------------------------------------------
        On Error Resume Next
        outlookApp = New OutlookApplication()
        tg = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))

        ' One second before the next month's first, that is, the end of the last day.
        ed = DateAdd(DateInterval.Second, -1, DateSerial(Jahr, Monat + 1, 1))
        Dim calx As OutlookItemCollection
        calx = outlookApp.Calendar.Items

        calx.IncludeRecurrences = True
        calx.Sort("[Start]", False)
        ' Only appointments whose start falls between the first and the end of the last day of
        ' the shown month are kept. Both are passed as quoted date strings, the end with its time.
        calx = calx.Restrict("[Start] >= " & """" & FormatDateTime(DateSerial(Jahr, Monat, 1), DateFormat.ShortDate) & """" & " AND " & "[Start] <= " & """" & FormatDateTime(ed, DateFormat.GeneralDate) & """")
        For Each app In calx

            ' The day of the month of the start decides which day list gets the entry.
            X = Day(CDate(FormatDateTime(app.Start, DateFormat.ShortDate)))
            Dim newLvItem As New ListViewItem()

            lz(X).Items.Add(newLvItem)
            newLvItem.Text = app.Subject
            ' The Oid goes into the hidden column, so Open and Delete can fetch the same
            ' appointment later.
            newLvItem.SubItems.Add(app.Oid)
        Next
        app.Dispose()
        calx.Dispose()
        outlookApp.Dispose()
        ' Run after filling, because the column widths it sets depend on how many items each day
        ' holds.
        schriftx()
        Call mouse(0)
        Power = True
    End Sub

    ''' <summary>
    ''' Builds a separate grid of list boxes for month 10 of the current year. It uses local Jahr
    ''' and Monat, five fixed rows and a font size of 5, and it adds new controls on each call
    ''' instead of reusing the day lists.
    ''' </summary>
    Public Sub createMonat2()
        Dim tg, mt, Jahr, Monat, KnS, c
        Dim ZHoch, ZBreit, lBreit, wc, i, j
        Dim fnt As System.Drawing.Font
        Dim lNu As ListBox()
        Dim ZZ
        ZHoch = (Screen.PrimaryScreen.WorkingArea.Height / 5) - 5
        ZBreit = (Me.Width / 7)
        lBreit = (Me.Width / 7)
        c = (Screen.PrimaryScreen.WorkingArea.Height / 5)
        ReDim lNu(64)
        Jahr = Year(Now)

        Monat = 10
        wc = Weekday(DateSerial(Jahr, Monat, 1), FirstDayOfWeek.Sunday)
        tg = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        fnt = New System.Drawing.Font("Tahoma", 5, FontStyle.Regular)
        For i = 0 To 4
            For j = 0 To 6
                KnS = KnS + 1
                ' Placement uses only the Sunday-based weekday of the first, with no adjustment
                ' for the culture's first day.
                If KnS >= wc - 1 And mt < tg Then
                    mt = mt + 1
                    lNu(mt) = New ListBox

                    lNu(mt).Top = i * ZHoch
                    lNu(mt).Left = j * ZBreit
                    lNu(mt).Width = lBreit
                    lNu(mt).Height = c
                    lNu(mt).Font = fnt
                    ' *** Dies ist die einzeile
                    ZZ = DateSerial(Jahr, Monat, mt)
                    lNu(mt).Items.Add(Mid(WeekdayNameB(Weekday(ZZ, FirstDayOfWeek.Sunday)), 1, 2) & ", " & mt)
                    Me.Controls.Add(lNu(mt))
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' The four font items work as a radio group. Each one ticks itself, clears the others, sets
    ''' schrift to 4, 5, 6 or 7 and reapplies it. schriftx also saves the choice.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        MenuItem3.Checked = True
        MenuItem4.Checked = False
        MenuItem5.Checked = False
        MenuItem6.Checked = False
        schrift = 4
        schriftx()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        MenuItem3.Checked = False
        MenuItem4.Checked = True
        MenuItem5.Checked = False
        MenuItem6.Checked = False
        schrift = 5
        schriftx()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        MenuItem3.Checked = False
        MenuItem4.Checked = False
        MenuItem5.Checked = True
        MenuItem6.Checked = False
        schrift = 6
        schriftx()
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        MenuItem3.Checked = False
        MenuItem4.Checked = False
        MenuItem5.Checked = False
        MenuItem6.Checked = True
        schrift = 7
        schriftx()
    End Sub

    ''' <summary>
    ''' Applies schrift to every day list of the month and sets the first column's width. It then
    ''' saves the size.
    ''' </summary>
    Public Sub schriftx()
        Dim tUn, der, tg, ZohT, j, fe As Object
        tg = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        Dim fnt As System.Drawing.Font
        fnt = New System.Drawing.Font("Tahoma", schrift, FontStyle.Regular)

        Dim ZBreit = (Me.Width / 7)
        ' ZC at or below 1 means the form is at least as wide as it is tall.
        Dim ZC = Me.Height / Me.Width

        der = DateSerial(Jahr, Monat, 1)
        tUn = DateSerial(Jahr, Monat, tg)

        ' ZohT counts the week rows minus one, the same way createMonat does, so both use the same
        ' row count.
        ZohT = WocheX(tUn) - WocheX(der)
        If Monat = 1 Then ZohT = 5
        For j = 1 To tg
            lz(j).Font = fnt
            fe = lz(j).Items.Count
            ' By default the title column is 15 pixels narrower than the grid column. It is
            ' widened to 2 pixels narrower only when a day has few enough entries. That limit
            ' shrinks with more rows, larger fonts and a taller form. For example, a wide form
            ' with five rows and size 4 widens days with up to three entries.
            lz(j).Columns(0).Width = ZBreit - 15
            If ZC <= 1 Then
                If ZohT = 4 Then
                    If fe <= 3 And schrift = 4 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 2 And schrift = 5 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 1 And schrift >= 6 Then lz(j).Columns(0).Width = ZBreit - 2
                End If
                If ZohT = 5 Then
                    If fe <= 2 And schrift = 4 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 1 And schrift = 5 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 0 And schrift >= 6 Then lz(j).Columns(0).Width = ZBreit - 2
                End If
            Else
                If ZohT = 4 Then
                    If fe <= 5 And schrift = 4 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 4 And schrift = 5 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 1 And schrift >= 6 Then lz(j).Columns(0).Width = ZBreit - 2
                End If
                If ZohT = 5 Then
                    If fe <= 4 And schrift = 4 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 3 And schrift = 5 Then lz(j).Columns(0).Width = ZBreit - 2
                    If fe <= 2 And schrift >= 6 Then lz(j).Columns(0).Width = ZBreit - 2
                End If
            End If
        Next j
        ' Every size change, and every rebuild through createMonat, writes the file again.
        speichernSchrift(schrift)
    End Sub

    Public Sub lesenSchrift()
        ' A missing or unreadable file gives size 7, as in Month Viewer. Only values 4 to 7 tick a
        ' menu item.
        On Error Resume Next
        Pfad = apath()
        Dim reader As StreamReader
        reader = File.OpenText(Pfad & "month font.ini")
        schrift = reader.ReadLine
        reader.Close()
        ' Comparing with an empty string also covers a blank first line in the file.
        If schrift = "" Then schrift = 7
        Select Case schrift
            Case 4
                MenuItem3.Checked = True
            Case 5
                MenuItem4.Checked = True
            Case 6
                MenuItem5.Checked = True
            Case 7
                MenuItem6.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' File.CreateText replaces any existing file. The file name is appended directly to the value
    ''' apath returns.
    ''' </summary>
    Public Sub speichernSchrift(ByVal ff)
        Pfad = apath()
        Dim writer As StreamWriter
        writer = File.CreateText(Pfad & "month font.ini")
        writer.WriteLine(ff)
        writer.Flush()
        writer.Close()
    End Sub

    ''' <summary>
    ''' Steps back one month. Going back from January gives December of the previous year, then the
    ''' grid is rebuilt.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Monat = Monat - 1
        If Monat < 1 Then
            Monat = 12
            Jahr = Jahr - 1
        End If
        createMonat()
    End Sub

    ''' <summary>
    ''' Steps forward one month. Going on from December gives January of the next year.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Monat = Monat + 1
        If Monat > 12 Then
            Monat = 1
            Jahr = Jahr + 1
        End If
        createMonat()
    End Sub

    ''' <summary>
    ''' Returns to the month and year of the current date.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Jahr = Year(Now)
        Monat = Month(Now)
        createMonat()
    End Sub

    Private Sub MonatX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Rebuilds only while no rebuild or menu action is running, and not before loading has
        ' finished.
        If Power = True Then createMonat()
    End Sub

    ''' <summary>
    ''' These locals hide the form's main-menu items of the same names. They are new items that
    ''' exist only in CM, labelled by Sprache, which must already be set.
    ''' </summary>
    Public Sub AddContextmenu()
        Dim MenuItem1 As New System.Windows.Forms.MenuItem()
        Dim MenuItem2 As New System.Windows.Forms.MenuItem()
        Dim MenuItem3 As New System.Windows.Forms.MenuItem()

        ' Set the text for the top-level menu items.
        If Sprache = 0 Then
            MenuItem1.Text = "Neu..."
            MenuItem2.Text = "Öffnen"
            MenuItem3.Text = "Löschen"
        Else
            MenuItem1.Text = "New..."
            MenuItem2.Text = "Open"
            MenuItem3.Text = "Delete"
        End If


        ' Add the top-level menu items to the shortcut menu.
        CM.MenuItems.Add(MenuItem1)
        CM.MenuItems.Add(MenuItem2)
        CM.MenuItems.Add(MenuItem3)


        ' Add a Click event to each menu item.
        AddHandler MenuItem1.Click, AddressOf cmenuItem1_Click
        AddHandler MenuItem2.Click, AddressOf cmenuItem2_Click
        AddHandler MenuItem3.Click, AddressOf cmenuItem3_Click

    End Sub

    ''' <summary>
    ''' Creates an entry for the focused day. Like Open and Delete, it scans the lists of the
    ''' current month's days for the one with focus, and it does nothing when none has it.
    ''' </summary>
    Private Sub cmenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim t
        t = e.GetType.BaseType.FullName
        Dim a, xw, tg, x
        Power = False
        xw = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        a = 0

        For x = 1 To xw
            If lz(x).Focused Then
                a = x
                Exit For
            End If
        Next
        If a = 0 Then Power = True : Exit Sub
        ' The box comes once the focused day is found, since closing it need not give the focus
        ' back to that day's list.
        MsgBox(t)
        ' The date passed on is midnight of the chosen day.
        tg = DateSerial(Jahr, Monat, a)
        Call pOutlook.setNeu(1, tg)
        Power = True
        ' Power is set again before the rebuild, since createMonat clears and sets it itself.
        createMonat()

    End Sub

    ''' <summary>
    ''' Opens the selected appointment of the focused day by the Oid kept in the hidden column.
    ''' </summary>
    Private Sub cmenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Power = False
        Dim a, xw, t, it, x
        xw = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        a = 0
        For x = 1 To xw
            If lz(x).Focused Then
                a = x
                Exit For
            End If
        Next
        If a = 0 Then Power = True : Exit Sub

        On Error Resume Next
        ' On Error Resume Next lets the method go on even when no item is selected.
        t = lz(a).SelectedIndices(0)

        it = lz(a).Items(t).SubItems(1).Text
        If it = -1 Then Power = True : Exit Sub

        Dim outlookApp As OutlookApplication

        outlookApp = New OutlookApplication()
        Dim appt As Appointment
        appt = outlookApp.GetItemFromOid(it, ItemType.Appointment)
        appt.Display()
        appt.Dispose()
        outlookApp.Dispose()
        appt = Nothing
        it = Nothing
        outlookApp = Nothing
        Power = True
    End Sub

    ''' <summary>
    ''' Deletes the selected appointment of the focused day after a yes/no question in the current
    ''' language. The list item is removed directly, so no rebuild is needed.
    ''' </summary>
    Private Sub cmenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim a, b, xw, t, tx, it, x
        Power = False
        xw = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        a = 0
        For x = 1 To xw
            If lz(x).Focused Then
                a = x
                Exit For
            End If
        Next
        If a = 0 Then Power = True : Exit Sub
        ' Leaves when nothing is selected, before the selection is read.
        If lz(a).SelectedIndices.Count = 0 Then Power = True : Exit Sub
        t = lz(a).SelectedIndices(0)
        tx = lz(a).Items(t).Text
        it = lz(a).Items(t).SubItems(1).Text
        If it = -1 Then Power = True : Exit Sub
        If Sprache = 0 Then
            b = MsgBox("Wollen Sie diesen Eintrag löschen? " & tx, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Löschen...")
        End If
        If Sprache = 1 Then
            b = MsgBox("Would you like delete this entry? " & tx, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete...")
        End If
        If b = vbNo Then Power = True : Exit Sub
        Dim outlookApp As OutlookApplication

        outlookApp = New OutlookApplication()
        Dim appt As Appointment
        appt = outlookApp.GetItemFromOid(it, ItemType.Appointment)
        appt.Delete()
        appt.Dispose()
        outlookApp.Dispose()
        appt = Nothing
        it = Nothing
        outlookApp = Nothing
        ' Removed after the Outlook delete, using the same index t that was read before the
        ' question.
        lz(a).Items.RemoveAt(t)
        Power = True
    End Sub

    Private Sub MonatX_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

    End Sub

    ''' <summary>
    ''' Shows a display hint in German for Sprache 0 and in English for Sprache 1.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim MyMsg
        If Sprache = 0 Then
            MyMsg = "Diese Darstellung ist am Besten geeignet für Pocket PCs "
            MyMsg = MyMsg + "mit VGA (480x640 Pixel) und Querformat Ansicht und Schriftgröße 4."
        End If
        If Sprache = 1 Then
            MyMsg = "This view is most suitable for Pocket PCs with VGA screen (480x640 Pixel) "
            MyMsg = MyMsg + "and Landscape mode and font size 4."
        End If
        MsgBox(MyMsg, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Jumps to January of a fixed year and rebuilds the grid.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Jahr = 2007
        Monat = 1
        createMonat()
    End Sub

    ''' <summary>
    ''' Closing the form ends Application.Run in Main.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Me.Close()
    End Sub
End Class
