' Main window of a month calendar viewer that shows one month of appointments from the Pocket
' Outlook calendar, either as a list view or as a grid. It offers paging by month, a category
' filter, text search, font sizes, and per-entry new, open, delete and infrared/Bluetooth send.
' Load reads the language and the saved view mode, category and font size, and Timer1 then loads
' the month once the form is shown. Closing writes those three settings back in the same order.
' Every reload calls readCalendar for the list or readCalendar2 for the grid, chosen by the shared
' mode flag, using the shared Jahr and Monat. Row actions find the appointment by the OID kept in
' column 4, and Timer2 polls the registry so other programs can ask for a reload or a jump to
' another month.
Imports InTheHand.PocketOutlook
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports InTheHand.Win32
Public Class Form1

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' The order of steps matters. initSprache runs before AddContextmenu because both branch on
    ''' Sprache. lesen runs before schrift so the saved font size is applied. The OID-based handlers
    ''' and both timers rely on the mode that lesen restores into MenuItem12.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        exe = "Month Viewer.exe"
        app = "Month Planner.Net"
        ver = "6.2"
        ' Share is fixed to True here, so the random-month block below and the body of initShare
        ' both always run.
        Share = True
        PictureBox1.Image = PictureBox4.Image
        PictureBox2.Image = PictureBox4.Image
        PictureBox3.Image = PictureBox4.Image
        initSprache()
        reg()
        ' The form and its controls are also stored in shared variables. MenuItem5 and Button6
        ' reload through LX and LB, while the other handlers pass ListView1 and Label1 directly.
        FX = Me
        LB = Label1
        LX = ListView1
        CF1 = C1FlexGrid1
        PX = ProgressBar1
        PN = Panel2
        CB = ComboBox1
        lesen()
        ' lesen skips read errors, so a missing file leaves ff empty, and size 7 is used instead.
        If ff = "" Then
            ff = 7
        End If
        schrift(ff)
        ' The four toolbar buttons get image indices 0 to 3, and ToolBar1_ButtonClick dispatches
        ' on exactly these indices, so the two places must stay in step.
        ToolBar1.ImageList = ImageList2
        ToolBarButton1.ImageIndex = 0
        ToolBarButton2.ImageIndex = 1
        ToolBarButton3.ImageIndex = 2
        ToolBarButton4.ImageIndex = 3
        Dim d As Date
        d = Date.Now
        Jahr = Year(Now)
        Monat = Month(Now)

        If Share = True Then
            Randomize()
            Dim tag As Object
            Dim montag As Object
            Dim jahrtag As Object
            tag = 15
            ' Int(12 * Rnd() + 1) yields a whole month from 1 to 12. For example, Rnd 0.99 gives
            ' Int(12.88) = 12, and Rnd 0 gives 1.
            montag = CInt(Int(12 * Rnd() + 1))
            jahrtag = Year(Now)
            d = DateSerial(jahrtag, montag, tag)
        End If

        ' initShare replaces Monat with a random month of its own before the first load.
        initShare()

        AddContextmenu()
        ' Power becomes True only after the schrift call above has run, so that call leaves the
        ' active view hidden instead of showing it again.
        Power = True
        Me.Show()
        Me.Refresh()
        ' Timer1 defers the first calendar and category load until the form has been shown and
        ' Load has returned.
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Writes three lines: view mode, category filter and font size. lesen reads them back in this
    ''' order, so the two methods must change together. The mode is first copied from MenuItem12, so
    ''' the saved value is the menu's checked state. File.CreateText replaces any earlier file.
    ''' </summary>
    Sub speichern()
        mode = MenuItem12.Checked
        Pfad = apath()
        Dim ctlFileWriter As StreamWriter
        ctlFileWriter = File.CreateText(Pfad & "month viewer.ini")
        ctlFileWriter.WriteLine(mode)
        ctlFileWriter.WriteLine(cat)
        ctlFileWriter.WriteLine(ff)
        'aktualisieren
        ctlFileWriter.Flush()
        'schließen 
        ctlFileWriter.Close()
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a missing file makes the reads fail without effect, so mode, cat
    ''' and ff keep their earlier values. A short file yields Nothing for the missing lines, which
    ''' Load's empty check treats like an empty size. The check mark of MenuItem12 is then set from
    ''' the read text, such as True or False.
    ''' </summary>
    Sub lesen()
        On Error Resume Next
        Pfad = apath()
        Dim ctlfileReader As StreamReader
        ctlfileReader = File.OpenText(Pfad & "month viewer.ini")
        mode = ctlfileReader.ReadLine()
        cat = ctlfileReader.ReadLine()
        ff = ctlfileReader.ReadLine()
        ctlfileReader.Close()
        MenuItem12.Checked = mode
    End Sub

    ''' <summary>
    ''' Sprache 0 sets German captions for the grid columns and the title, and also replaces app
    ''' with the German title. Any other value sets English texts for the menus, buttons, list
    ''' columns and grid columns.
    ''' </summary>
    Sub initSprache()

        readSprache()
        If Sprache = 0 Then
            C1FlexGrid1.Cols(0).Caption = "WT"
            C1FlexGrid1.Cols(1).Caption = "Tag"
            C1FlexGrid1.Cols(2).Caption = "Zeit"
            C1FlexGrid1.Cols(3).Caption = "Betreff"
            Me.Text = "Monats Planer.Net"
            app = "Monats Planer.Net"
            Label3.Text = "Monats Planer.Net"
        Else
            Me.MenuItem1.Text = "File"
            Me.MenuItem2.Text = "Exit"
            Me.MenuItem3.Text = "Exit Windows"
            Me.MenuItem4.Text = "View"
            Me.MenuItem11.Text = "Categories"
            Me.MenuItem12.Text = "Table/List"
            Me.MenuItem5.Text = "Refresh"
            Me.MenuItem6.Text = "Help"
            Me.Button2.Text = "C"
            Me.MenuItem14.Text = "Font"
            Me.MenuItem15.Text = "Search"
            Me.MenuItem22.Text = " IR Receive..."
            Me.MenuItem25.Text = "Month Overview..."
            Me.MenuItem26.Text = "Year Overview..."
            Me.Label2.Text = "Categories"
            Me.Button4.Text = "Refresh"
            Me.ListView1.Columns.Item(0).Text = "WD"
            Me.ListView1.Columns.Item(1).Text = "Date"
            Me.ListView1.Columns.Item(2).Text = "Time"
            Me.ListView1.Columns.Item(3).Text = "Subject"
            C1FlexGrid1.Cols(0).Caption = "WD"
            C1FlexGrid1.Cols(1).Caption = "Date"
            C1FlexGrid1.Cols(2).Caption = "Time"
            C1FlexGrid1.Cols(3).Caption = "Subject"
        End If
    End Sub
    ''' <summary>
    ''' Returns at once unless Share is True. Random.Next(12) gives 0 to 11, so Monat ends between 1
    ''' and 12. Button1 and Button3, the previous and next month buttons, are disabled so the month
    ''' cannot be paged.
    ''' </summary>
    Public Sub initShare()

        If Share = False Then Exit Sub
        msgShare()
        Dim R As Random
        R = New Random()
        Monat = R.Next(12) + 1
        Button1.Enabled = False
        Button3.Enabled = False

    End Sub

    ''' <summary>
    ''' Works only on the list. It reads the OID from the fifth column of the selected row, shows it
    ''' in a message box, calls Send on the appointment, then queues it in the infrared folder and
    ''' sends that folder.
    ''' </summary>
    Public Sub IRsend()

        On Error Resume Next
        Dim index As Object
        index = ListView1.SelectedIndices(0)
        Dim OID As Object
        OID = ListView1.Items(index).SubItems(4).Text
        MsgBox(OID)
        Dim App As New OutlookApplication
        Dim r As Appointment
        r = CType(App.GetItemFromOid(OID, ItemType.Appointment), Appointment)
        r.Send()
        App.Infrared.AddItemToInfraredFolder(ItemType.Appointment, r)
        App.Infrared.SendToInfrared()
        App.Dispose()
    End Sub


    ''' <summary>
    ''' Runs on every Paint, so the layout always follows the current form size. With a working area
    ''' of 320 pixels or more, list and grid fill the width exactly. Narrower screens place them one
    ''' pixel to the left and two pixels wider and taller, and plus moves the buttons one pixel
    ''' right to match.
    ''' </summary>
    Sub initScreen()
        Panel2.Left = (Me.Width - Panel2.Width) / 2
        ' On the device the form ends above the menu bar that holds the toolbar; here the menu is
        ' outside the client area and the toolbar docks at its bottom, so the list ends above it.

        Dim plus As Object
        Select Case Screen.PrimaryScreen.WorkingArea.Width
            Case Is >= 320
                ListView1.Left = 0
                ListView1.Top = 0
                ListView1.Width = Me.Width
                ListView1.Height = Me.ClientSize.Height - ToolBar1.Height - Label1.Height
                C1FlexGrid1.Left = 0
                C1FlexGrid1.Top = 0
                C1FlexGrid1.Width = Me.Width
                C1FlexGrid1.Height = Me.ClientSize.Height - ToolBar1.Height - Label1.Height
                plus = 0
            Case Else
                ListView1.Left = -1
                ListView1.Top = 0
                ListView1.Width = Me.Width + 2
                ListView1.Height = Me.ClientSize.Height - ToolBar1.Height - Label1.Height + 2
                C1FlexGrid1.Left = -1
                C1FlexGrid1.Top = 0
                C1FlexGrid1.Width = Me.Width + 2
                C1FlexGrid1.Height = Me.ClientSize.Height - ToolBar1.Height - Label1.Height + 2
                plus = 1
        End Select

        C1FlexGrid1.Cols(0).Width = 18
        C1FlexGrid1.Cols(1).Width = 20
        C1FlexGrid1.Cols(2).Width = 63
        ' The subject column gets the grid width minus columns 0 to 2 and 14 pixels. For a 240
        ' pixel grid that is 240 - 18 - 20 - 63 - 14 = 125.
        C1FlexGrid1.Cols(3).Width = C1FlexGrid1.Width - C1FlexGrid1.Cols(0).Width - C1FlexGrid1.Cols(1).Width - C1FlexGrid1.Cols(2).Width - 14
        ' Column 4 gets width 0 so the OID that open, delete and send read from CF1(row, 4) stays
        ' hidden.
        C1FlexGrid1.Cols(4).Width = 0
        ' Label1 sits directly under the list, and the three buttons share its top edge.
        Label1.Top = ListView1.Height
        ' The buttons are packed from the right edge, each overlapping its neighbour by one pixel.
        ' With a width of 240, buttons 20 wide and plus 1, Button3 is at 221, Button2 at 202 and
        ' Button1 at 183. Label1 then ends where Button1 starts.
        Button3.Left = Me.Width - Button3.Width + plus
        Button2.Left = Me.Width - Button3.Width - Button2.Width + 1 + plus
        Button1.Left = Me.Width - Button3.Width - Button2.Width - Button1.Width + 2 + plus
        Button1.Top = Label1.Top
        Button2.Top = Label1.Top
        Button3.Top = Label1.Top

        Button2.BackColor = Color.DarkGreen
        Button2.ForeColor = Color.White
        Label1.Width = Button1.Left
        Panel1.Left = (Me.Width - Panel1.Width) / 2
        Panel1.Top = (Me.Height - Panel1.Height) / 2

    End Sub

    ''' <summary>
    ''' One context menu serves both the list and the grid. Its five items are New, Open, Delete, a
    ''' separator and Send, and item n is wired to cmenuItemn_Click.
    ''' </summary>
    Sub AddContextmenu()

        Dim ctxM As New System.Windows.Forms.ContextMenu
        ListView1.ContextMenu = ctxM
        CF1.ContextMenu = ctxM
        Dim cmenuItem1 As New MenuItem
        Dim cmenuItem2 As New MenuItem
        Dim cmenuItem3 As New MenuItem
        Dim cmenuItem4 As New MenuItem
        Dim cmenuItem5 As New MenuItem

        If Sprache = 0 Then
            cmenuItem1.Text = "Neu"
            cmenuItem2.Text = "Öffnen"
            cmenuItem3.Text = "Löschen"
            cmenuItem4.Text = "-"
            cmenuItem5.Text = "per IR/BT senden"
        Else
            cmenuItem1.Text = "New"
            cmenuItem2.Text = "Open"
            cmenuItem3.Text = "Delete"
            cmenuItem4.Text = "-"
            cmenuItem5.Text = "send per IR/BT"
        End If

        ctxM.MenuItems.Add(cmenuItem1)
        ctxM.MenuItems.Add(cmenuItem2)
        ctxM.MenuItems.Add(cmenuItem3)
        ctxM.MenuItems.Add(cmenuItem4)
        ctxM.MenuItems.Add(cmenuItem5)

        AddHandler cmenuItem1.Click, AddressOf cmenuItem1_Click
        AddHandler cmenuItem2.Click, AddressOf cmenuItem2_Click
        AddHandler cmenuItem3.Click, AddressOf cmenuItem3_Click
        AddHandler cmenuItem4.Click, AddressOf cmenuItem4_Click
        AddHandler cmenuItem5.Click, AddressOf cmenuItem5_Click

    End Sub

    ''' <summary>
    ''' Creates an appointment on the day of the selected row. The day text comes from column 1 of
    ''' the list or the grid, depending on mode. Only the part before the first dash is kept, so
    ''' "3-5" gives "3", and DateSerial builds the date in the shown Jahr and Monat.
    ''' </summary>
    Private Sub cmenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim datum As Object
        Dim indexx As Object
        indexx = ListView1.SelectedIndices(0)

        If mode = False Then
            datum = ListView1.Items(indexx).SubItems(1).Text
        End If
        If mode = True Then
            datum = CF1(CF1.Row, 1)
        End If
        If InStr(datum, "-") Then
            Dim ind As Object
            ind = InStr(datum, "-") - 1
            datum = Mid(datum, 1, ind)
        End If
        Dim d As Date
        d = DateSerial(Jahr, Monat, datum)
        ' When vga() is True, the request goes to oid.exe through oid.ini as four lines: new, 0
        ' and the date twice. Otherwise setNeu is called and the active view is reloaded.
        If vga() = True Then
            Dim Pfad As Object
            Pfad = apath()
            Dim ctlFileWriter As StreamWriter
            ctlFileWriter = File.CreateText(Pfad & "oid.ini")
            ctlFileWriter.WriteLine("new")
            ctlFileWriter.WriteLine("0")
            ctlFileWriter.WriteLine(d)
            ctlFileWriter.WriteLine(d)
            ctlFileWriter.Flush()
            ctlFileWriter.Close()
            Shellx(Pfad & "oid.exe", "")
        Else
            setNeu(1, d)
            If mode = False Then readCalendar(ListView1, Label1)
            If mode = True Then readCalendar2(Label1)
        End If
    End Sub

    ''' <summary>
    ''' Opens the appointment whose OID is in column 4 of the list or grid row. Rows whose OID is -1
    ''' are ignored.
    ''' </summary>
    Private Sub cmenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim X As Object
        Dim r As Appointment
        X = ListView1.SelectedIndices(0)
        Dim o As Object
        If mode = False Then
            o = ListView1.Items(X).SubItems(4).Text
        End If
        If mode = True Then
            o = CF1(CF1.Row, 4)
        End If
        If o = -1 Then Exit Sub
        ' With vga() True, the open request and the OID are handed to oid.exe through oid.ini.
        ' Otherwise the item is displayed here, and the Outlook objects are disposed afterwards.
        If vga() = True Then
            Dim Pfad As Object
            Pfad = apath()
            Dim ctlFileWriter As StreamWriter
            ctlFileWriter = File.CreateText(Pfad & "oid.ini")
            ctlFileWriter.WriteLine("open")
            ctlFileWriter.WriteLine(o)
            ctlFileWriter.Flush()
            ctlFileWriter.Close()
            Shellx(Pfad & "oid.exe", "")
        Else
            Dim outlookApp As New OutlookApplication
            r = CType(outlookApp.GetItemFromOid(o, ItemType.Appointment), Appointment)
            r.Display()
            r.Dispose()
            outlookApp.Dispose()
            r = Nothing
            outlookApp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Deletes after a Yes/No confirmation. The question shows the subject in list mode, or time
    ''' and subject in grid mode.
    ''' </summary>
    Private Sub cmenuItem3_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim X As Object

        X = ListView1.SelectedIndices(0)
        Dim cmText As Object
        If mode = False Then
            cmText = ListView1.Items(X).SubItems(3).Text
        End If
        If mode = True Then
            cmText = CF1(CF1.Row, 2) & " " & CF1(CF1.Row, 3)
        End If
        Dim o As Object
        If mode = False Then
            o = ListView1.Items(X).SubItems(4).Text
        End If
        If mode = True Then
            o = CF1(CF1.Row, 4)
        End If
        If o = -1 Then Exit Sub
        Dim antwort As Object
        If Sprache = 0 Then
            antwort = MsgBox("Wollen Sie diesen Eintrag löschen? " & cmText, vbQuestion + vbYesNo, "Löschen...")
        End If
        If Sprache = 1 Then
            antwort = MsgBox("Would you like delete this entry? " & cmText, vbQuestion + vbYesNo, "Delete...")
        End If

        If antwort = vbNo Then Exit Sub
        ' Under On Error Resume Next, earlier steps may have left an error, for example
        ' SelectedIndices with no list selection in grid mode. Clearing it here means the
        ' Err.Number check below sees only failures from the lookup and the delete.
        Err.Clear()
        Dim outlookApp As New OutlookApplication
        Dim r As Appointment
        r = CType(outlookApp.GetItemFromOid(o, ItemType.Appointment), Appointment)
        r.Delete()
        r.Dispose()
        outlookApp.Dispose()
        r = Nothing
        outlookApp = Nothing
        ' A lookup or delete that failed leaves the row as it is.
        If Err.Number <> 0 Then Exit Sub
        ' The list drops the whole row. The grid keeps the day row and only blanks its time and
        ' subject cells.
        If mode = False Then ListView1.Items.Remove(ListView1.Items(X))
        If mode = True Then
            CF1(CF1.Row, 2) = ""
            CF1(CF1.Row, 3) = ""
        End If
    End Sub

    Private Sub cmenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        ' <---- SEPARATOR     
    End Sub

    ''' <summary>
    ''' Sends through the default Infrared folder rather than through OutlookApplication.Infrared as
    ''' IRsend does. It also reads the OID from the list or the grid according to mode.
    ''' </summary>
    Private Sub cmenuItem5_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next
        Dim X As Object

        X = ListView1.SelectedIndices(0)
        Dim o As Object
        If mode = False Then
            o = ListView1.Items(X).SubItems(4).Text
        End If
        If mode = True Then
            o = CF1(CF1.Row, 4)
        End If
        Dim outlookApp As New OutlookApplication
        Dim r As Appointment
        r = CType(outlookApp.GetItemFromOid(o, ItemType.Appointment), Appointment)

        Dim f As Folder

        f = outlookApp.GetDefaultFolder(Folders.Infrared)
        f.AddItemToInfraredFolder(ItemType.Appointment, r)
        f.SendToInfrared()
        r.Dispose()
        outlookApp.Dispose()
        f.Dispose()
        r = Nothing
        outlookApp = Nothing
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Next month. December wraps to January of the next year, so Monat 12 becomes 1 and Jahr goes
    ''' up by one.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Monat = Monat + 1
        If Monat > 12 Then
            Monat = 1
            Jahr = Jahr + 1
        End If

        If mode = False Then readCalendar(ListView1, Label1)
        If mode = True Then readCalendar2(Label1)

    End Sub

    ''' <summary>
    ''' Previous month. January wraps to December of the year before, so Monat 1 becomes 12 and Jahr
    ''' goes down by one.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Monat = Monat - 1
        If Monat = 0 Then
            Monat = 12
            Jahr = Jahr - 1
        End If

        If mode = False Then readCalendar(ListView1, Label1)
        If mode = True Then readCalendar2(Label1)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        DT_Picker.KX.Show()

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Me.Refresh()
        If mode = False Then readCalendar(LX, LB)
        If mode = True Then readCalendar2(LB)

    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Dispatches on the image index set in Load: 0 font size, 1 search, 2 month overview, 3
        ' year overview.
        Select Case e.Button.ImageIndex()

            Case 0

                ' Font sizes step 4, 5, 6, 7, 9, 12, 16 and back to 4. A size outside this set
                ' stays unchanged and is simply applied again by schrift.
                Select Case ff
                    Case 4
                        ff = 5
                    Case 5
                        ff = 6
                    Case 6
                        ff = 7
                    Case 7
                        ff = 9
                    Case 9
                        ff = 12
                    Case 12
                        ff = 16
                    Case 16
                        ff = 4
                End Select
                schrift(ff)
            Case 1

                ' such keeps the last term and offers it as the default. Cancel or an empty entry
                ' leaves it empty and ends the search.
                If Sprache = 0 Then such = InputBox("Bitte einen Suchbegriff eingeben...", "Suchen...", such)
                If Sprache = 1 Then such = InputBox("Please enter a searchstring...", "Search...", such)
                If such = "" Then Exit Sub
                InputPanel1.Enabled = False
                Me.Refresh()
                Dim alarm As Sound
                Dim n As Object
                Dim daten As Object
                Dim C As Object
                alarm = New Sound
                If mode = False Then

                    ' The search resumes after the last hit held in anfang, so repeating it finds
                    ' the next match. It starts over once anfang has passed the last row, or after a
                    ' pass that found nothing.
                    If anfang > ListView1.Items.Count - 1 Then anfang = 0
                    mouse(11)
                    For n = anfang To ListView1.Items.Count - 1
                        daten = ListView1.Items(n).SubItems(3).Text
                        ' Matching ignores case and looks only at the subject column. A hit gets
                        ' image 7 and is selected.
                        C = InStr(1, LCase(daten), LCase(such))
                        If C > 0 Then
                            ListView1.Items(n).ImageIndex = 7
                            ListView1.Items(n).Selected = True
                            alarm.Play("Windows\alarm1.wav")
                            anfang = n + 1
                            mouse(0)
                            Exit For
                        End If

                    Next
                    ' Without a hit the loop leaves n one past the last row. With 5 items searched
                    ' from anfang 3, n ends at 5 and anfang goes back to 0.
                    If n = ListView1.Items.Count Then anfang = 0

                End If
                If mode = True Then

                    ' In the grid, searching and wrapping start at row 1, so row 0 is never
                    ' searched. The subject is read from column 3.
                    If anfang > CF1.Rows.Count - 1 Then anfang = 1
                    mouse(11)
                    For n = anfang To CF1.Rows.Count - 1
                        daten = CF1(n, 3)
                        C = InStr(1, LCase(daten), LCase(such))
                        If C > 0 Then
                            CF1.Row = n
                            alarm.Play("Windows\alarm1.wav")
                            anfang = n + 1
                            mouse(0)
                            Exit For
                        End If
                    Next
                    If n = CF1.Rows.Count Then anfang = 1

                End If
                ' alarm3 plays after every search, whether or not a match was found.
                alarm.Play("Windows\alarm3.wav")
                mouse(0)

            Case 2
                ' The overview programs are started from Pfad, which lesen set during Load.
                Shellx(Pfad & "monatX.exe", "")
            Case 3
                Shellx(Pfad & "jahrX.exe", "")


        End Select

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        readcat3()

    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with every distinct category in the calendar, after a first *.* entry.
    ''' Categories are collected from all appointments whose category field is not empty, sorted,
    ''' and then added only when they differ from the previous one.
    ''' </summary>
    Public Sub readcat3()

        On Error Resume Next
        mouse(11)
        Dim itemx As Appointment
        Dim item As OutlookItemCollection
        Dim App As New OutlookApplication
        ' This local cat hides the shared cat, so building the list never changes the active
        ' filter.
        Dim cat, catold As Object
        Dim o As Object
        Dim prop As Object

        item = App.Calendar.Items
        item = item.Restrict("[Categories] <> """"")
        item.Sort("[Categories]", False)
        ' The array has Count + 1 slots and slot 0 is never filled. Array.Sort places Nothing
        ' first, so the categories still occupy slots 1 to o afterwards.
        Dim oid(item.Count) As Object
        o = 0
        For Each itemx In item
            cat = itemx.Categories

            o = o + 1
            oid(o) = cat
        Next
        Array.Sort(oid)
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("*.*")


        catold = ""
        ' Duplicates are adjacent after sorting, so comparing with the previous value removes
        ' them. Work, Home, Work sorts to Home, Work, Work and adds Home and Work.
        For prop = 1 To o

            cat = oid(prop)
            If cat <> catold Then
                ComboBox1.Items.Add(cat)
                catold = cat
            End If
        Next

        itemx.Dispose()
        item.Dispose()
        App.Dispose()

        ' The combo starts on *.*, the first entry. Button6 copies whatever is shown into cat.
        ComboBox1.Text = "*.*"

        mouse(0)
    End Sub

    ''' <summary>
    ''' Shows the category panel centred on the form. Button5 closes it unchanged, and Button6
    ''' applies the choice.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click

        Panel1.Left = (Me.Width - Panel1.Width) / 2
        Panel1.Top = (Me.Height - Panel1.Height) / 2
        Panel1.Visible = True
        If ComboBox1.Items.Count = 0 Then

        End If


    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Panel1.Visible = False
    End Sub

    ''' <summary>
    ''' The chosen category goes into the shared cat before the reload, and speichern saves it when
    ''' the form closes.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        cat = ComboBox1.Text
        Panel1.Visible = False
        Me.Refresh()
        If mode = False Then readCalendar(LX, LB)
        If mode = True Then readCalendar2(LB)

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        BeendenXP()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Programminfo2()
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        mailTorvirel()
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        wwwTorvirel()
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        IRsend()

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Settings are saved first. Then WM_CLOSE is posted to any window of class
        ' "PolApp Window"; FindWindow returns 0 when there is none.
        speichern()
        Dim X As Object
        X = FindWindow("PolApp Window", "")
        If X <> 0 Then PostMessage(X, WM_CLOSE, 0, 0)
    End Sub

    Private Sub C1FlexGrid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1FlexGrid1.Click

    End Sub

    ''' <summary>
    ''' Toggles between the list (unchecked, mode False) and the grid (checked, mode True), then
    ''' reloads whichever view is now active.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click

        MenuItem12.Checked = Not MenuItem12.Checked
        mode = MenuItem12.Checked
        Me.Refresh()
        If mode = False Then readCalendar(ListView1, Label1)
        If mode = True Then readCalendar2(Label1)

    End Sub

    Private Sub Form1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        initScreen()
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click

    End Sub

    ''' <summary>
    ''' Same search as toolbar button 1. Both share anfang and such, so either one continues from
    ''' the last hit of the other.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        If Sprache = 0 Then such = InputBox("Bitte einen Suchbegriff eingeben...", "Suchen...", such)
        If Sprache = 1 Then such = InputBox("Please enter a searchstring...", "Search...", such)
        If such = "" Then Exit Sub
        Dim n As Object
        Dim daten As Object
        Dim C As Object
        Dim alarm As Sound
        InputPanel1.Enabled = False
        Me.Refresh()
        alarm = New Sound

        If mode = False Then

            If anfang > ListView1.Items.Count - 1 Then
                anfang = 0
            End If
            mouse(11)
            For n = anfang To ListView1.Items.Count - 1
                daten = ListView1.Items(n).SubItems(3).Text
                C = InStr(1, LCase(daten), LCase(such))
                If C > 0 Then
                    ListView1.Items(n).ImageIndex = 7
                    ListView1.Items(n).Selected = True
                    alarm.Play("Windows\alarm1.wav")
                    anfang = n + 1
                    mouse(0)
                    Exit For
                End If
            Next
            If n = ListView1.Items.Count Then anfang = 0
        End If
        If mode = True Then
            If anfang > CF1.Rows.Count - 1 Then anfang = 1
            mouse(11)
            For n = anfang To CF1.Rows.Count - 1
                daten = CF1(n, 3)
                C = InStr(1, LCase(daten), LCase(such))
                If C > 0 Then
                    CF1.Row = n
                    alarm.Play("Windows\alarm1.wav")
                    anfang = n + 1
                    mouse(0)
                    Exit For
                End If
            Next
            If n = CF1.Rows.Count Then anfang = 1
        End If
        alarm.Play("Windows\alarm3.wav")
        mouse(0)

    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        schrift(4)
    End Sub

    ''' <summary>
    ''' Stores the size in ff and hides the active view while fonts and columns change. It then
    ''' gives list and grid the same Tahoma font at that size. Sizes 4 and 5 are bold, with narrower
    ''' list columns and ImageList3; every other size is regular, with ImageList1.
    ''' </summary>
    Sub schrift(ByVal gr As Object)
        ff = gr

        If mode = False Then ListView1.Visible = False
        If mode = True Then CF1.Visible = False

        Dim f As Font
        Dim weight As Object
        If ff = 4 Or ff = 5 Then
            weight = FontStyle.Bold
            ListView1.LargeImageList = ImageList3
            ListView1.SmallImageList = ImageList3
            ListView1.Columns(0).Width = 22
            ListView1.Columns(1).Width = 22
            ListView1.Columns(2).Width = 50
            ListView1.Columns(3).Width = 200
        Else
            weight = FontStyle.Regular
            ListView1.Columns(0).Width = 32
            ListView1.Columns(1).Width = 35
            ListView1.Columns(2).Width = 63
            ListView1.Columns(3).Width = 200
            ListView1.LargeImageList = ImageList1
            ListView1.SmallImageList = ImageList1
        End If

        f = New Font("Tahoma", CSng(ff), CType(weight, FontStyle))
        ListView1.Font = f
        CF1.Font = f
        ' The view is shown again only once Power is True, which the shown code sets at the end of
        ' Load.
        If Power = True Then
            If mode = False Then ListView1.Visible = True
            If mode = True Then CF1.Visible = True
        End If

        ' All seven size items are unchecked, then the one for ff is checked: 16, 23, 24, 17, 18,
        ' 19 and 20 stand for 4, 5, 6, 7, 9, 12 and 16. A size outside these values leaves no item
        ' checked.
        MenuItem16.Checked = False
        MenuItem23.Checked = False
        MenuItem24.Checked = False
        MenuItem17.Checked = False
        MenuItem18.Checked = False
        MenuItem19.Checked = False
        MenuItem20.Checked = False
        Select Case ff
            Case 4
                MenuItem16.Checked = True
            Case 5
                MenuItem23.Checked = True
            Case 6
                MenuItem24.Checked = True
            Case 7
                MenuItem17.Checked = True
            Case 9
                MenuItem18.Checked = True
            Case 12
                MenuItem19.Checked = True
            Case 16
                MenuItem20.Checked = True
        End Select

    End Sub
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        schrift(7)
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        schrift(9)
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        schrift(12)
    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        schrift(16)
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click

        ' When VersionOS returns 2005 or more, only a message is shown in the current language.
        ' Otherwise the Outlook infrared receive dialog opens.
        If VersionOS() >= 2005 Then
            If Sprache = 0 Then
                MsgBox("Der Infrarotempfang-Dialog wird ab WM 5.0 nicht mehr unterstützt.", vbInformation, "Infrarot")
            End If
            If Sprache = 1 Then
                MsgBox("The Infrared receive dialog don't support at WM 5.0", vbInformation, "Infrared")
            End If
        Else
            Dim OApp As New OutlookApplication
            OApp.ReceiveFromInfrared()
            OApp.Dispose()
        End If

    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        schrift(5)
    End Sub

    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click
        schrift(6)
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes this first load run only once.
        Timer1.Enabled = False

        If mode = False Then readCalendar(ListView1, Label1)
        If mode = True Then readCalendar2(Label1)
        readcat3()
    End Sub

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        Shellx(Pfad & "monatX.exe", "")
    End Sub

    ''' <summary>
    ''' Polls the registry every second. The Refresh flag is reset to 0 before reloading, so each
    ''' request is handled once. The key is closed at the end, so the next tick reads what other
    ''' programs wrote in between.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim Reg As RegistryKey
        Reg = Registry.LocalMachine.OpenSubKey("Software\Telvotra\WeekPlanner", True)
        If Reg.GetValue("Refresh") = 1 Then
            Reg.SetValue("Refresh", 0, RegistryValueKind.DWord)
            InputPanel1.Enabled = False
            Me.Refresh()
            If mode = False Then readCalendar(ListView1, Label1)
            If mode = True Then readCalendar2(Label1)
            readcat3()
        End If

        ' A month jump is honoured only when Share is False. The flag is reset, then Jahr and
        ' Monat are taken from the stored Datum value, and the view and categories are reloaded.
        If Reg.GetValue("Jahrx") = 1 And Share = False Then
            Reg.SetValue("Jahrx", 0)
            Dim Xdat As Object
            Xdat = Reg.GetValue("Datum")
            Jahr = Year(Xdat)
            Monat = Month(Xdat)
            InputPanel1.Enabled = False
            Me.Refresh()
            If mode = False Then readCalendar(ListView1, Label1)
            If mode = True Then readCalendar2(Label1)
            readcat3()
        End If
        Reg.Close()


    End Sub

    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Shellx(Pfad & "jahrX.exe", "")
    End Sub
End Class
