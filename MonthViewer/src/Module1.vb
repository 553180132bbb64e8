Module Module1
    ''' <summary>
    ''' LX, CF1, LB, PX and PN are single shared controls, so readCalendar and readCalendar2 hide
    ''' and show the same instances when switching between list and grid output.
    ''' </summary>
    Public LX As New ListView
    Public CF1 As New C1.Win.C1FlexGrid.C1FlexGrid
    Public LB As New Label
    Public PX As New ProgressBar
    Public PN As New Panel
    Public CB As ComboBox
    Public Jahr, Monat As Object
    Public FX As Form1
    Public mode As Boolean
    ''' <summary>
    ''' termine holds one row per output line: column 1 weekday abbreviation, 2 day or day range, 3
    ''' time span, 4 subject, 5 Oid (or -1 for a day with no entries), 6 image index (filled only by
    ''' readCalendar), 7 numeric sort key; row 0 is left empty. cat is the category filter applied
    ''' to the calendar query.
    ''' </summary>
    Public cat, ff, cbx(12), anfang, such, itemc(), termine(512, 7) As Object
    ''' <summary>
    ''' ixx flags rows already taken by GetMin2 (1 = used); it is cleared before each output pass.
    ''' </summary>
    Public ixx(512) As Object
    ''' <summary>
    ''' Fills the grid CF1 with the month Jahr/Monat: it reads the matching calendar items into
    ''' termine, appends one row for each day without entries, then adds the rows to the grid in key
    ''' order by calling GetMin2 once per row.
    ''' </summary>
    Sub readCalendar2(ByVal label As Windows.Forms.Label)
        ' Any failing statement is skipped and execution continues with the next one, so one bad
        ' appointment field leaves that row partly filled rather than stopping the read.
        On Error Resume Next

        LX.Visible = False
        CF1.Visible = False
        PX.Value = 0
        PN.Visible = True
        FX.Refresh()
        mouse(11)
        If mode = False Then anfang = 0 Else anfang = 1
        Dim app As New InTheHand.PocketOutlook.OutlookApplication
        Dim TT, MX, D2, D5, D6, D8, Z1, Z2, Z3, Z4, Z6, Z7, Z9, u2, d9 As Object


        ' Last day of the month, taken as the day before the 1st of the next month. For Monat =
        ' 12, DateSerial rolls month 13 into January of the next year, so TT is 31. D8 is the
        ' last second of that day, so the whole day is read.
        TT = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        D8 = DateAdd(DateInterval.Second, -1, DateSerial(Jahr, Monat + 1, 1))
        Dim Items As InTheHand.PocketOutlook.OutlookItemCollection = app.Calendar.Items
        Dim myAppointment As InTheHand.PocketOutlook.Appointment


        ' Recurrences are included so each occurrence is a separate item, and the ascending sort
        ' by start matters because the duplicate check below only compares an item with the one
        ' read just before it.
        Items.IncludeRecurrences = True
        Items.Sort("[Start]", False)

        ' An empty cat or "*.*" means no category filter; any other value must equal the item's
        ' Categories text exactly. The range runs from the 1st of the month to D8.
        If cat = "" Or cat = "*.*" Then

            Items = Items.Restrict("[Start] >= " & Chr(34) & DateSerial(Jahr, Monat, 1) & Chr(34) & " AND [Start] <= " & Chr(34) & D8 & Chr(34))
        Else
            Items = Items.Restrict("[Start] >= " & Chr(34) & DateSerial(Jahr, Monat, 1) & Chr(34) & " AND [Start] <= " & Chr(34) & D8 & Chr(34) & " AND [Categories] = " & Chr(34) & cat & Chr(34))

        End If
        CF1.Redraw = False
        CF1.Visible = False
        MX = 0
        D5 = "-1"

        Dim D7 As Object = "-1"
        Dim D4 As Object = "-1"
        ReDim itemc(5)
        ' ReDim discards the previous month's rows, so all columns start empty.
        ReDim termine(512, 7)


        ' Removes every grid row except row 0.
        CF1.Rows.RemoveRange(1, CF1.Rows.Count - 1)

        For Each myAppointment In Items
            D2 = ""

            D2 = FormatDateTime(myAppointment.Start, DateFormat.ShortDate)
            D6 = FormatDateTime(myAppointment.End, DateFormat.ShortDate)
            ' Multi-day items show a day range, e.g. start on the 3rd and end on the 5th gives
            ' "3-5".
            If D2 <> D6 Then

                Z7 = Day(D2) & "-" & Day(D6)


            Else


                Z7 = Day(D2)



            End If



            Z2 = FormatDateTime(myAppointment.Start, DateFormat.ShortTime)

            Z9 = FormatDateTime(myAppointment.End, DateFormat.ShortTime)
            ' Times become "09:00-10:00"; equal start and end gives just "09:00".
            If Z2 <> Z9 Then
                Z6 = Z2 & "-" & Z9
            Else
                Z6 = Z2
            End If
            ' Items running from 00:00 to 00:00, or ending at 00:01, show no time. The check
            ' compares the formatted text, not the time values.
            If Z6 = "00:00" Then Z6 = ""
            If Z9 = "00:01" Then Z6 = ""

            u2 = myAppointment.Subject
            ' A row is written only when day text, subject or time text differs from the previous
            ' item, so consecutive identical items collapse into one. The "-1" starting values
            ' never match a day, so the first item always gets a row.
            If Z7 <> D5 Or u2 <> D7 Or Z6 <> D4 Then

                MX = MX + 1

                termine(MX, 1) = Mid(WeekdayNameB(Weekday(D2, FirstDayOfWeek.Sunday)), 1, 2)
                termine(MX, 2) = CStr(Z7)
                termine(MX, 3) = CStr(Z6)
                termine(MX, 4) = CStr(u2)
                termine(MX, 5) = myAppointment.Oid


                ' Sort key layout is day, hour, minute at two characters each, e.g. 050930, so the
                ' highest is 312359. The gap pass reads the first two characters as the day.
                termine(MX, 7) = lenX(CStr(Day(D2))) & lenX(CStr(Hour(Z2))) & lenX(CStr(Minute(Z2)))
                ' The ProgressBar default Maximum is 100; raising it once MX passes 100 keeps
                ' Value within range.
                If MX > 100 Then PX.Maximum = MX + 1

                PX.Value = MX
            End If

            ' The comparison values are updated for every item, including collapsed ones.
            D5 = Z7
            D7 = u2
            D4 = Z6
        Next
        PN.Visible = False
        ' Sprache 0 gives German text and 1 English; any other value leaves the label unchanged.
        If Sprache = 0 Then label.Text = MonthName(Monat) & ", " & Jahr & ": " & MX & " Einträge"
        If Sprache = 1 Then label.Text = MonthName(Monat) & ", " & Jahr & ": " & MX & " Entries"
        myAppointment.Dispose()
        Items.Dispose()
        app.Dispose()

        ' Z1 starts at the count of real rows and grows as gap rows are appended after them.
        Z1 = MX

        Dim u3 As Object
        ' Rows 0 and MX + 1 are empty and read as day 0, so the pairs run from before day 1 to
        ' after the last row, whose next day is pushed to TT + 1 so the month is filled through
        ' day TT.
        For d9 = 0 To MX
            Z3 = Val(Mid(termine(d9, 7), 1, 2))
            Z4 = Val(Mid(termine(d9 + 1, 7), 1, 2))
            If d9 = MX Then Z4 = TT + 1
            ' Example: consecutive rows on days 3 and 7 give Z3 = 3 and Z4 = 7, so u3 runs from 3
            ' to 5 and rows for days 4, 5 and 6 are added.
            If Z4 > Z3 + 1 Then
                For u3 = Z3 To Z4 - 2
                    Z1 = Z1 + 1
                    Z7 = DateSerial(Jahr, Monat, u3 + 1)
                    termine(Z1, 1) = Mid(WeekdayNameB(Weekday(Z7, FirstDayOfWeek.Sunday)), 1, 2)
                    termine(Z1, 2) = Day(Z7)
                    ' Gap rows get a key with hour and minute zero, e.g. day 4 gives "040000", and
                    ' leave the time and subject columns empty.
                    termine(Z1, 7) = lenX(CStr(Day(Z7))) & "0000"
                    termine(Z1, 5) = -1
                Next
            End If
        Next
        ReDim ixx(512)
        ' maxx must be set before the loop so GetMin2 scans real and gap rows alike.
        maxx = Z1
        ' Each call returns the unused row with the next smallest key, so gap rows end up between
        ' real entries in day order.
        For u3 = 1 To Z1

            d9 = GetMin2()


            itemc(0) = CStr(termine(d9, 1))
            itemc(1) = CStr(termine(d9, 2))
            itemc(2) = CStr(termine(d9, 3))
            itemc(3) = CStr(termine(d9, 4))
            itemc(4) = CStr(termine(d9, 5))
            CF1.AddItem(itemc)
        Next
        CF1.Redraw = True
        CF1.Visible = True
        CF1.Focus()
        mouse(0)

    End Sub
    ''' <summary>
    ''' Same query, duplicate collapsing and gap filling as readCalendar2, but the rows go into the
    ''' given ListView, and column 6 carries an image index taken from the recurrence type.
    ''' </summary>
    Sub readCalendar(ByVal listview As Windows.Forms.ListView, ByVal label As Windows.Forms.Label)

        On Error Resume Next
        CF1.Visible = False
        LX.Visible = False
        PX.Value = 0
        PN.Visible = True
        FX.Refresh()
        mouse(11)
        anfang = 0
        Dim app As New InTheHand.PocketOutlook.OutlookApplication
        Dim TT, MX, D2, D5, D6, D8, Z1, Z2, Z3, Z4, Z5, Z6, Z7, Z8, Z9, u2, d9 As Object


        TT = Day(DateAdd(DateInterval.Day, -1, DateSerial(Jahr, Monat + 1, 1)))
        D8 = DateAdd(DateInterval.Second, -1, DateSerial(Jahr, Monat + 1, 1))
        Dim Items As InTheHand.PocketOutlook.OutlookItemCollection = app.Calendar.Items
        Dim myAppointment As InTheHand.PocketOutlook.Appointment


        Items.IncludeRecurrences = True
        Items.Sort("[Start]", False)

        If cat = "" Or cat = "*.*" Then

            Items = Items.Restrict("[Start] >= " & Chr(34) & DateSerial(Jahr, Monat, 1) & Chr(34) & " AND [Start] <= " & Chr(34) & D8 & Chr(34))
        Else
            Items = Items.Restrict("[Start] >= " & Chr(34) & DateSerial(Jahr, Monat, 1) & Chr(34) & " AND [Start] <= " & Chr(34) & D8 & Chr(34) & " AND [Categories] = " & Chr(34) & cat & Chr(34))

        End If
        ' The old items are removed and the list is kept hidden while rows are built, then shown
        ' once the label is set.
        listview.Items.Clear()
        listview.Visible = False
        On Error Resume Next
        MX = 0
        D5 = "-1"

        Dim D7 As Object = "-1"
        Dim D4 As Object = "-1"
        Err.Clear()
        ReDim termine(512, 7)
        For Each myAppointment In Items
            D2 = ""

            D2 = FormatDateTime(myAppointment.Start, DateFormat.ShortDate)
            D6 = FormatDateTime(myAppointment.End, DateFormat.ShortDate)
            If D2 <> D6 Then

                Z7 = Day(D2) & "-" & Day(D6)


            Else


                Z7 = Day(D2)



            End If



            Z2 = FormatDateTime(myAppointment.Start, DateFormat.ShortTime)

            Z9 = FormatDateTime(myAppointment.End, DateFormat.ShortTime)
            If Z2 <> Z9 Then
                Z6 = Z2 & "-" & Z9
            Else
                Z6 = Z2
            End If
            If Z6 = "00:00" Then Z6 = ""
            If Z9 = "00:01" Then Z6 = ""

            u2 = myAppointment.Subject
            If Z7 <> D5 Or u2 <> D7 Or Z6 <> D4 Then

                MX = MX + 1

                termine(MX, 1) = Mid(WeekdayNameB(Weekday(D2, FirstDayOfWeek.Sunday)), 1, 2)
                termine(MX, 2) = CStr(Z7)
                termine(MX, 3) = CStr(Z6)
                termine(MX, 4) = CStr(u2)
                termine(MX, 5) = myAppointment.Oid


                termine(MX, 7) = lenX(CStr(Day(D2))) & lenX(CStr(Hour(Z2))) & lenX(CStr(Minute(Z2)))
                ' RecurrenceType is read for every written row, including items that do not recur,
                ' which fall to the Case Else value.
                Z8 = myAppointment.RecurrencePattern.RecurrenceType


                ' Image index: 0 daily, 1 weekly, 2 monthly, 3 yearly, otherwise 5; 4 for all day.
                Select Case Z8

                    Case InTheHand.PocketOutlook.RecurrenceType.Daily
                        Z5 = 0
                    Case InTheHand.PocketOutlook.RecurrenceType.Weekly
                        Z5 = 1
                    Case InTheHand.PocketOutlook.RecurrenceType.Monthly, InTheHand.PocketOutlook.RecurrenceType.MonthlyNth
                        Z5 = 2
                    Case InTheHand.PocketOutlook.RecurrenceType.Yearly, InTheHand.PocketOutlook.RecurrenceType.YearlyNth
                        Z5 = 3

                    Case Else
                        Z5 = 5
                End Select
                ' The all-day flag overrides any recurrence image.
                If myAppointment.AllDayEvent Then Z5 = 4
                termine(MX, 6) = Z5
                If MX > 100 Then PX.Maximum = MX + 1

                PX.Value = MX
            End If

            D5 = Z7
            D7 = u2
            D4 = Z6
        Next
        PN.Visible = False
        If Sprache = 0 Then label.Text = MonthName(Monat) & ", " & Jahr & ": " & MX & " Einträge"
        If Sprache = 1 Then label.Text = MonthName(Monat) & ", " & Jahr & ": " & MX & " Entries"
        listview.Visible = True
        listview.Focus()
        myAppointment.Dispose()
        Items.Dispose()
        app.Dispose()

        Z1 = MX

        Dim u3 As Object
        For d9 = 0 To MX
            Z3 = Val(Mid(termine(d9, 7), 1, 2))
            Z4 = Val(Mid(termine(d9 + 1, 7), 1, 2))
            If d9 = MX Then Z4 = TT + 1
            If Z4 > Z3 + 1 Then
                For u3 = Z3 To Z4 - 2
                    Z1 = Z1 + 1
                    Z7 = DateSerial(Jahr, Monat, u3 + 1)
                    termine(Z1, 1) = Mid(WeekdayNameB(Weekday(Z7, FirstDayOfWeek.Sunday)), 1, 2)
                    termine(Z1, 2) = Day(Z7)
                    termine(Z1, 7) = lenX(CStr(Day(Z7))) & "0000"
                    termine(Z1, 5) = -1
                    ' A ListView ImageIndex of -1 shows no image, so days without entries have no
                    ' icon.
                    termine(Z1, 6) = -1
                Next
            End If
        Next
        ReDim ixx(512)
        maxx = Z1
        For u3 = 1 To Z1
            Dim newLvItem As New ListViewItem

            ' The item is added first and filled afterwards, so its subitems appear in the order
            ' weekday, day, time, subject, Oid.
            listview.Items.Add(newLvItem)
            d9 = GetMin2()
            newLvItem.Text = termine(d9, 1)
            newLvItem.SubItems.Add(termine(d9, 2))
            newLvItem.SubItems.Add(CStr(termine(d9, 3)))
            newLvItem.SubItems.Add(CStr(termine(d9, 4)))
            newLvItem.SubItems.Add(termine(d9, 5))
            newLvItem.ImageIndex = termine(d9, 6)

        Next
        mouse(0)
    End Sub
    ''' <summary>
    ''' maxx is the highest termine row that GetMin2 and GetMin scan.
    ''' </summary>
    Public maxx As Object
    ''' <summary>
    ''' Returns the unused row with the smallest key among rows maxx down to 1, and marks it as
    ''' used. The scan runs downward and only a strictly smaller key replaces the current pick, so
    ''' on ties the highest index wins. The minimum starts above every key; if no unused row is
    ''' left, hh stays 0 and the empty row 0 is returned.
    ''' </summary>
    Function GetMin2()
        On Error Resume Next
        Dim u3 As Object
        Dim Z1 As Integer = Integer.MaxValue
        Dim hh As Integer
        For u3 = maxx To 1 Step -1

            If ixx(u3) = 0 Then
                ' CInt turns the six-character key into a number, e.g. "050930" becomes 50930, so
                ' day outranks hour and hour outranks minute; the largest key, 312359, fits in an
                ' Integer.
                If CInt(termine(u3, 7)) < Z1 Then
                    Z1 = termine(u3, 7)
                    hh = u3
                End If
            End If

        Next
        ixx(hh) = 1



        GetMin2 = hh
    End Function
    ''' <summary>
    ''' Uses the same downward scan as GetMin2, but the minimum starts at 32, so only rows whose key
    ''' is below 32 can be picked; if none is, hh stays 0 and row 0 is marked and returned.
    ''' </summary>
    Function GetMin()
        Dim u3 As Object
        Dim Z1 As Long = 32
        Dim hh As Integer
        For u3 = maxx To 1 Step -1
            If ixx(u3) = 0 Then
                ' The key is compared as stored, without the CInt conversion that GetMin2 applies.
                If termine(u3, 7) < Z1 Then
                    Z1 = CLng(termine(u3, 7))
                    hh = u3
                End If
            End If

        Next
        ixx(hh) = 1
        GetMin = hh




    End Function

End Module
