' Creates native date-time picker and month calendar controls inside a form, and moves dates
' between them and .NET code through Win32 messages sent with Coredll calls. Both loaders first
' register the date control classes and store the wanted caption in a module field. They then walk
' the form's window tree with creeper and isDTPicker to find the window carrying that caption,
' which becomes the parent of the new control. The handle returned is then passed to
' SetDTP_Format, DTPicker_SetDate or getDTP_Time, which exchange values through the SystemTime
' class. Failures are reported in message boxes and signalled by IntPtr.Zero.
Imports System.Runtime.InteropServices

Module DT_Picker
    Public KX As New Month_Viewer.Kalender
    Public Declare Function DestroyWindow Lib "Coredll" Alias "DestroyWindow" (ByVal hwnd As IntPtr) As Integer
    Private Declare Function GetWindowText Lib "Coredll" Alias "GetWindowTextW" (ByVal hwnd As IntPtr, _
            ByVal lpString() As Char, ByVal cch As Int32) As Int32

    Private Declare Function GetWindow Lib "Coredll" Alias "GetWindow" (ByVal hwnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    Private Declare Function FindWindow Lib "Coredll" Alias "FindWindowW" (ByVal lpClassName As [Char](), ByVal lpWindowName As [Char]()) As IntPtr
    Private Declare Function SetWindowPos Lib "Coredll" Alias "SetWindowPos" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Int32, ByVal X As Int32, ByVal Y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal wFlags As Int32) As Int32
    ''' <summary>
    ''' These three Declare aliases of SendMessageW differ only in how lParam is marshalled: a Char
    ''' array for text, a plain Int32, or a SystemTime for the date messages.
    ''' </summary>
    Public Declare Function SendMessageSTR Lib "Coredll" Alias "SendMessageW" _
        (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam() As Char) As Int32
    Public Declare Function SendMessageLNG Lib "Coredll" Alias "SendMessageW" _
        (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    Public Declare Function SendMessageSystemTime Lib "Coredll" Alias "SendMessageW" _
        (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As SystemTime) As Int32
    Public Declare Function CreateWindowEx Lib "Coredll" Alias "CreateWindowExW" (ByVal dwExStyle As Int32, _
        ByVal lpClassName() As Char, ByVal lpWindowName() As Char, ByVal dwStyle As Int32, _
        ByVal X As Int32, ByVal Y As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, _
        ByVal hWndParent As IntPtr, ByVal hMenu As Int32, ByVal hInstance As Int32, _
        ByVal lpParam() As Char) As IntPtr
    Public Declare Function InitCommonControlsEx Lib "Commctrl" Alias "InitCommonControlsEx" _
    (ByRef init As InitCommonControlsExType) As Boolean
    ''' <summary>
    ''' These are the window class names passed to CreateWindowEx; the classes exist only after
    ''' InitCommonControlsEx has run with ICC_DATE_CLASSES.
    ''' </summary>
    Private Const DATETIMEPICK_CLASS As String = "SysDateTimePick32"
    Private Const MONTHCAL_CLASS As String = "SysMonthCal32"
    Private Const ICC_DATE_CLASSES As Integer = &H100
    Private Const MCSC_BACKGROUND As Integer = 0
    Private Const MCSC_TEXT As Integer = 1
    Private Const MCSC_TITLEBK As Integer = 2
    Private Const MCSC_TITLETEXT As Integer = 3
    Private Const MCSC_MONTHBK As Integer = 4
    Private Const MCSC_TRAILINGTEXT As Integer = 5
    Private Const DTS_UPDOWN As Integer = 1
    Private Const DTS_SHOWNONE As Integer = 2
    Private Const DTS_SHORTDATEFORMAT As Integer = 0
    Private Const DTS_LONGDATEFORMAT As Integer = 4
    Private Const DTS_TIMEFORMAT As Integer = 9
    Private Const DTS_APPCANPARSE As Integer = 16
    Private Const DTS_RIGHTALIGN As Integer = 32
    Private Const DTM_GETSYSTEMTIME As Integer = &H1001 'getDTP_Time
    Private Const DTM_SETSYSTEMTIME As Integer = &H1002
    Private Const DTM_GETRANGE As Integer = &H1003
    Private Const DTM_SETRANGE As Integer = &H1004
    Private Const DTM_SETFORMATA As Integer = &H1005
    Private Const DTM_SETFORMATW As Integer = &H1032
    Private Const DTM_SETMCCOLOR As Integer = &H1006
    Private Const DTM_GETMCCOLOR As Integer = &H1007
    Private Const DTM_GETMONTHCAL As Integer = &H1008
    Private Const DTM_SETMCFONT As Integer = &H1009
    Private Const DTM_GETMCFONT As Integer = &H100A
    Private Const MCM_GETCURSEL As Integer = &H1001
    Private Const MCM_SETCURSEL As Integer = &H1002
    Private Const MCM_GETMAXSELCOUNT As Integer = &H1003
    Private Const MCM_SETMAXSELCOUNT As Integer = &H1004
    Private Const MCM_GETSELRANGE As Integer = &H1005
    Private Const MCM_SETSELRANGE As Integer = &H1006
    Private Const MCM_GETMONTHRANGE As Integer = &H1007
    Private Const MCM_SETDAYSTATE As Integer = &H1008
    Private Const MCM_GETMINREQRECT As Integer = &H1009
    Private Const MCM_SETCOLOR As Integer = &H100A
    Private Const MCM_GETCOLOR As Integer = &H100B
    Private Const MCM_SETTODAY As Integer = &H100C
    Private Const MCM_GETTODAY As Integer = &H100D
    Private Const MCM_HITTEST As Integer = &H100E
    Private Const WS_POPUP As Integer = &H80000000
    Private Const WS_BORDER As Integer = &H800000
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOZORDER As Integer = &H4
    Private Const SWP_NOREDRAW As Integer = &H8
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_FRAMECHANGED As Integer = &H20
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const SWP_HIDEWINDOW As Integer = &H80
    Private Const SWP_NOCOPYBITS As Integer = &H100
    Private Const SWP_NOOWNERZORDER As Integer = &H200
    Private Const GW_HWNDFIRST As Integer = 0
    Private Const GW_HWNDLAST As Integer = 1
    Private Const GW_HWNDNEXT As Integer = 2
    Private Const GW_HWNDPREV As Integer = 3
    Private Const GW_OWNER As Integer = 4
    Private Const GW_CHILD As Integer = 5
    Private DTPicker_hWnd As Integer
    ''' <summary>
    ''' Holds the caption of the window the new control goes into. Each loader sets it before
    ''' searching, and isDTPicker compares every visited window against it, so it must be set before
    ''' creeper runs.
    ''' </summary>
    Dim pnlDateTimePickerText As String

    ''' <summary>
    ''' Sends the format text as a null-terminated UTF-16 array through the wide DTM_SETFORMATW
    ''' message, and returns True whenever the send completes without an exception.
    ''' </summary>
    Public Function SetDTP_Format(ByVal DTPr_hWnd As IntPtr, ByVal strFormat As String) As Boolean
        Try
            SendMessageSTR(DTPr_hWnd, DTM_SETFORMATW, 0, CType(strFormat & vbNullChar, Char()))
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds text from the last Win32 error code recorded by the runtime after a Declare call;
    ''' callers show it in a message box.
    ''' </summary>
    Private Function getAPI_Error() As String
        Try
            Return "Last WinAPI error No. was: " & Marshal.GetLastWin32Error
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Asks the control to fill SysTime with its current value and returns that value as text
    ''' through ToDateString, so the order of day and month follows that method's culture test. If
    ''' an exception is raised, a message box titled "Fout" is shown and the function ends without a
    ''' Return, which gives Nothing.
    ''' </summary>
    Public Function getDTP_Time(ByVal DTP_hWnd As IntPtr) As String
        Dim SysTime As New SystemTime
        Try
            SendMessageSystemTime(DTP_hWnd, DTM_GETSYSTEMTIME, 0, SysTime)
            If SysTime Is Nothing Then
                MsgBox(getAPI_Error(), MsgBoxStyle.Critical, "WinAPI Error")
                Return ""
            Else
                Return SysTime.ToDateString
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fout")
        Finally
            SysTime = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies each part of NewDate into a SystemTime and sends it with DTM_SETSYSTEMTIME, leaving
    ''' MilliSecond at 0. Each part goes through DatePart, ToString and UInt16.Parse, so values keep
    ''' their usual ranges, such as hour 0 to 23.
    ''' </summary>
    Public Sub DTPicker_SetDate(ByVal DTPr_hWnd As IntPtr, ByVal NewDate As Date)
        Dim CurrentDate As New SystemTime

        CurrentDate.Day = UInt16.Parse(DatePart(DateInterval.Day, NewDate).ToString)     'day
        CurrentDate.Month = UInt16.Parse(DatePart(DateInterval.Month, NewDate).ToString) 'month
        CurrentDate.Year = UInt16.Parse(DatePart(DateInterval.Year, NewDate).ToString)   'year
        CurrentDate.Second = UInt16.Parse(DatePart(DateInterval.Second, NewDate).ToString)   'second
        CurrentDate.Minute = UInt16.Parse(DatePart(DateInterval.Minute, NewDate).ToString)   'min
        CurrentDate.Hour = UInt16.Parse(DatePart(DateInterval.Hour, NewDate).ToString)   'hours
        ' DatePart with its default first day of Sunday numbers weekdays 1 to 7, so a Friday is
        ' stored as 6.
        CurrentDate.DayOfWeek = UInt16.Parse(DatePart(DateInterval.Weekday, NewDate).ToString)   'weekday

        SendMessageSystemTime(DTPr_hWnd, DTM_SETSYSTEMTIME, 0, CurrentDate)

    End Sub
    ''' <summary>
    ''' Builds a date-time picker at the top-left of the window whose caption equals pnlDTP_Text,
    ''' sized cWidth by cHeight. It returns the picker's handle, or IntPtr.Zero after showing a
    ''' message box.
    ''' </summary>
    Public Function Load_DTPicker(ByVal FormHandle As IntPtr, ByVal pnlDTP_Text As String, ByVal cWidth As Integer, ByVal cHeight As Integer) As IntPtr
        Dim icc As InitCommonControlsExType
        ' dwSize must hold the size of the structure, which is 8 bytes for its two Integers. The
        ' call must come before CreateWindowEx so that the date classes are registered.
        icc.dwSize = Marshal.SizeOf(icc)
        icc.dwICC = ICC_DATE_CLASSES
        InitCommonControlsEx(icc)
        pnlDateTimePickerText = pnlDTP_Text
        Try
            ' The search starts at the form's first child window, so the form itself is never
            ' matched.
            Dim HWND_WIN As IntPtr = GetWindow(FormHandle, GW_CHILD)
            Dim hParentFormL_test As IntPtr = creeper(HWND_WIN)
            If IntPtr.Zero.Equals(hParentFormL_test) Then
                MsgBox("Can't find parent Form Handle." & _
                "The error no. returned is: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error, MsgBoxStyle.Critical, "WinAPI Error")
                Return IntPtr.Zero
            End If
            ' The style flags are separate bits, so adding them gives the same value as Or. The
            ' class name carries a trailing null because the array goes to the native call as it
            ' stands.
            Dim hDTPicker As IntPtr = CreateWindowEx(0, (DATETIMEPICK_CLASS & vbNullChar).ToCharArray, vbNullChar.ToCharArray, _
                     WS_VISIBLE + WS_CHILD + WS_BORDER, _
             0, 0, cWidth, cHeight, hParentFormL_test, 0, 0, Nothing)
            If IntPtr.Zero.Equals(hDTPicker) Then
                MsgBox("Can't create DTPicker. returned is: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error, MsgBoxStyle.Critical, "WinAPI Error")
                Return IntPtr.Zero
            End If
            Return hDTPicker
        Catch ex As Exception
            MsgBox(ex.Message)
            Return IntPtr.Zero

        End Try

    End Function

    ''' <summary>
    ''' Holds a date as eight UInt16 fields, declared in the order of the Win32 SYSTEMTIME record
    ''' that the date messages read and write.
    ''' </summary>
    Public Class SystemTime
        Public Year, Month, DayOfWeek, Day, Hour, Minute, Second, MilliSecond As UInt16


        ''' <summary>
        ''' Lays the fields out as year-month-day hour:minute:second.millisecond, in the shape of a
        ''' database timestamp.
        ''' </summary>
        Public Function ToDBString() As String
            Dim format As String = "{0:D4}-{1:D2}-{2:D2} {3:D2}:{4:D2}:{5:D2}.{6:D3}"
            Dim result As String
            result = String.Format(format, Year.ToString(), _
                                   Month.ToString(), _
                                   Day.ToString(), _
                                   Hour.ToString(), _
                                   Minute.ToString(), _
                                   Second.ToString(), _
                                   MilliSecond.ToString())
            Return result
        End Function
        ''' <summary>
        ''' Puts the day first when cerun402.Sprache is 0 or the current culture's month-day pattern
        ''' begins with d, and otherwise puts the month first; the year comes last either way. Or
        ''' evaluates both sides, so the culture is queried even when Sprache alone decides.
        ''' </summary>
        Public Function ToDateString() As String
            Dim tmp As String
            If cerun402.Sprache = 0 Or getFirstDayFormatK() = "d" Then
                tmp = String.Format("{0:D4}/{1:D2}/{2:D4}", Day.ToString(), Month.ToString(), Year.ToString())
            Else
                tmp = String.Format("{0:D4}/{1:D2}/{2:D4}", Month.ToString(), Day.ToString(), Year.ToString())
            End If
            Return tmp
        End Function
        ''' <summary>
        ''' Rebuilds the current culture from its name with user overrides turned off, then returns
        ''' the lower-cased first letter of its MonthDayPattern. A pattern such as "MMMM d" yields
        ''' "m" and "d MMMM" yields "d". No return type is declared, so the result is an Object.
        ''' </summary>
        Public Function getFirstDayFormatK()
            Dim ci = System.Globalization.CultureInfo.CurrentCulture.Name()
            Dim DateFormat As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(ci, False).DateTimeFormat()
            Dim FirstDay = LCase(Mid(DateFormat.MonthDayPattern, 1, 1))
            Return FirstDay
        End Function
    End Class

    ''' <summary>
    ''' The argument order differs from Load_DTPicker, because cTop comes before the width and
    ''' height. Handles and failures are returned the same way.
    ''' </summary>
    Public Function Load_DTPicker2(ByVal FormHandle As IntPtr, ByVal pnlDTP_Text As String, ByVal cTop As Integer, ByVal cWidth As Integer, ByVal cHeight As Integer) As IntPtr
        Dim icc As InitCommonControlsExType
        icc.dwSize = Marshal.SizeOf(icc)
        icc.dwICC = ICC_DATE_CLASSES
        InitCommonControlsEx(icc)
        pnlDateTimePickerText = pnlDTP_Text
        Try
            Dim HWND_WIN As IntPtr = GetWindow(FormHandle, GW_CHILD)
            Dim hParentFormL_test As IntPtr = creeper(HWND_WIN)
            If IntPtr.Zero.Equals(hParentFormL_test) Then
                MsgBox("Can't find parent Form Handle." & _
                "The error no. returned is: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error, MsgBoxStyle.Critical, "WinAPI Error")
                Return IntPtr.Zero
            End If
            ' Same search as Load_DTPicker, but builds a month calendar instead of a date picker,
            ' cTop pixels down in the panel.
            Dim hDTPicker As IntPtr = CreateWindowEx(0, (MONTHCAL_CLASS & vbNullChar).ToCharArray, vbNullChar.ToCharArray, _
                     WS_VISIBLE + WS_CHILD + WS_BORDER, _
             0, cTop, cWidth, cHeight, hParentFormL_test, 0, 0, Nothing)
            If IntPtr.Zero.Equals(hDTPicker) Then
                MsgBox("Can't create DTPicker. returned is: " & System.Runtime.InteropServices.Marshal.GetLastWin32Error, MsgBoxStyle.Critical, "WinAPI Error")
                Return IntPtr.Zero
            End If
            Return hDTPicker
        Catch ex As Exception
            MsgBox(ex.Message)
            Return IntPtr.Zero

        End Try

    End Function

    ''' <summary>
    ''' Runs a depth-first search of the window tree. It tests h, then h's first child, then
    ''' recurses into that child's subtree, and moves on to h's next sibling when nothing is found.
    ''' A direct hit is returned at once, while a hit found deeper comes back through H3 and h. When
    ''' the siblings run out, h becomes IntPtr.Zero, which is returned as not found.
    ''' </summary>
    Private Function creeper(ByVal h As IntPtr) As IntPtr
        Dim H2 As IntPtr
        Dim H3 As IntPtr
        Do
            If isDTPicker(h) Then
                creeper = h
                Exit Function
            Else
                H2 = GetWindow(h, GW_CHILD)

                If Not IntPtr.Zero.Equals(H2) Then
                    If isDTPicker(H2) Then
                        creeper = H2
                        Exit Function
                    Else
                        H3 = creeper(H2)
                    End If


                End If
                ' H3 is declared outside the loop and is only nonzero when a deeper call found the
                ' window. That ends the loop at once, so an old value never carries over to the
                ' next sibling.
                If Not IntPtr.Zero.Equals(H3) Then
                    h = H3
                    Exit Do
                End If
                h = GetWindow(h, GW_HWNDNEXT)


            End If
        Loop While Not IntPtr.Zero.Equals(h)
        If IntPtr.Zero.Equals(h) Then
            creeper = IntPtr.Zero
        Else
            creeper = h
        End If
    End Function
    ''' <summary>
    ''' Returns True when the window's caption, read up to 250 characters into a 251-slot buffer,
    ''' compares equal to pnlDateTimePickerText. The comparison uses String.CompareTo, which is
    ''' culture-aware rather than ordinal.
    ''' </summary>
    Private Function isDTPicker(ByVal h As IntPtr) As Boolean
        Dim str_wintext As New System.Text.StringBuilder
        Dim win_text(250) As Char
        Dim tmp As String
        GetWindowText(h, win_text, 250)
        str_wintext.Append(win_text)
        tmp = str_wintext.ToString

        If tmp.CompareTo(pnlDateTimePickerText) = 0 Then
            isDTPicker = True
        Else
            isDTPicker = False
        End If

    End Function

    ''' <summary>
    ''' Mirrors INITCOMMONCONTROLSEX: the size of the record first, then the flags naming which
    ''' control classes to register.
    ''' </summary>
    Public Structure InitCommonControlsExType
        Public dwSize As Integer
        Public dwICC As Integer
    End Structure

End Module
