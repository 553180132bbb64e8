' Shows a date-choosing dialog that sizes itself to its panel, centres on the primary screen and
' creates a native date picker through DT_Picker, passing the form's window handle, the panel
' caption and the panel size. On confirm, it reads the picked date into the shared Monat and Jahr,
' shows FX, clears LX and reloads the calendar for the current mode. The picker handle stored at
' load is what the confirm click reads from.
Partial Public Class Kalender

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim Form_hWnd As IntPtr
    Dim pStartDate_hWnd As IntPtr

    Private Declare Function FindWindow Lib "Coredll" Alias "FindWindowW" (ByVal lpClassName() As Char, ByVal lpWindowName() As Char) As IntPtr
    Private Sub Kalender_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Sprache = 1 Then
            Label1.Text = "Calendar..."
        End If
        Me.Width = Panel1.Size.Width
        ' Label1's height is added so the label fits along with the panel-sized area.
        Me.Height = Panel1.Size.Height + Label1.Height
        centerK(Me)


        ' DateTimePicker...
        Panel1.Text = "pnlStartDate"
        ' FindWindowW expects null-terminated wide chars, hence the appended vbNullChar; Nothing
        ' for the class matches any class.
        Form_hWnd = FindWindow(Nothing, (Me.Text & vbNullChar).ToCharArray)
        pStartDate_hWnd = DT_Picker.Load_DTPicker2(Form_hWnd, Panel1.Text, 0, Panel1.Size.Width, Panel1.Size.Height)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
    End Sub
    Public Sub mouseK(ByVal strState As Object)
        On Error Resume Next
        ' 11 selects the wait cursor; any other value restores the default.
        If strState = 11 Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
    Public Sub centerK(ByVal m As System.Windows.Forms.Form)
        ' Integer halving of the spare width, e.g. working width 240, form 200 gives Left 20.
        m.Left = (Screen.PrimaryScreen.WorkingArea.Width - m.Width) / 2
        m.Top = (Screen.PrimaryScreen.WorkingArea.Height - m.Height) / 2
    End Sub
    Public Sub vorneK()
        On Error Resume Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' With Share set, the picker is never read and no calendar reload happens.
        If Share = True Then
            msgShare()
            Me.Hide()
            Exit Sub
        End If
        Dim myDate As Object = CDate(DT_Picker.getDTP_Time(pStartDate_hWnd))
        Me.Hide()
        Monat = Month(myDate)
        Jahr = Year(myDate)
        FX.Show()
        LX.Items.Clear()
        FX.Refresh()
        LX.Refresh()
        ' False fills LX using LB; true loads from LB alone.
        If mode = False Then readCalendar(LX, LB)
        If mode = True Then readCalendar2(LB)
    End Sub

    Private Sub Panel1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.GotFocus

    End Sub
End Class
