' Stand-in for Pocket Outlook (InTheHand.PocketOutlook), which needs the Pocket PC device.
' It keeps the calendar in one plain text file that Month Viewer and monatX share: the path in the
' environment variable POCKETOUTLOOK_CALENDAR, else calendar.txt beside this assembly. One
' appointment a line, tab-separated: Oid, Start, End (yyyy-MM-dd HH:mm), Subject, Categories,
' AllDayEvent (True/False), RecurrenceType. The appointment window, the infrared port and mail are
' not rebuilt: Display, Send and SendToInfrared write to standard output.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace InTheHand.PocketOutlook

    Public Enum ItemType
        Appointment = 1
    End Enum

    Public Enum Folders
        Infrared = 1
    End Enum

    Public Enum RecurrenceType
        NoRecurrence = -1
        Daily = 0
        Weekly = 1
        Monthly = 2
        MonthlyNth = 3
        Yearly = 5
        YearlyNth = 6
    End Enum

    Public Class OutlookApplication
        Implements IDisposable

        ''' <summary>
        ''' The file is read once, when the application object is made. Save and Delete rewrite the
        ''' file but not this list, so Calendar.Items shows their changes only in a new
        ''' OutlookApplication, whereas Pocket Outlook shows them at once.
        ''' </summary>
        Private ReadOnly items As List(Of Appointment) = CalendarFile.Load()
        Public ReadOnly Property Calendar As New Folder(items)
        Public ReadOnly Property Infrared As New Folder(New List(Of Appointment))

        Public Function CreateAppointment() As Appointment
            Return New Appointment()
        End Function

        Public Function GetItemFromOid(ByVal oid As Integer, ByVal type As ItemType) As Appointment
            Dim found = items.FirstOrDefault(Function(a) a.Oid = oid)
            If found Is Nothing Then Throw New ArgumentException("No item with the Oid " & oid & ".")
            Return found
        End Function

        Public Function GetDefaultFolder(ByVal folder As Folders) As Folder
            Return Infrared
        End Function

        Public Sub ReceiveFromInfrared()
            ' There is no infrared port, so nothing arrives.
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Folder
        Implements IDisposable

        Private ReadOnly list As List(Of Appointment)

        Friend Sub New(ByVal list As List(Of Appointment))
            Me.list = list
        End Sub

        Public ReadOnly Property Items As OutlookItemCollection
            Get
                Return New OutlookItemCollection(list)
            End Get
        End Property

        Public Sub AddItemToInfraredFolder(ByVal type As ItemType, ByVal item As Appointment)
            list.Add(item)
        End Sub

        Public Sub SendToInfrared()
            For Each item In list
                item.Send()
            Next
            list.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OutlookItemCollection
        Implements IEnumerable, IDisposable

        Private list As List(Of Appointment)
        Private sortBy As String
        Private descending As Boolean
        Public Property IncludeRecurrences As Boolean

        Friend Sub New(ByVal list As IEnumerable(Of Appointment))
            Me.list = list.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Sub Sort(ByVal [property] As String, ByVal descending As Boolean)
            sortBy = [property].Trim("["c, "]"c)
            Me.descending = descending
            Dim key As Func(Of Appointment, Object) = Function(a) Field(a, sortBy)
            list = If(descending, list.OrderByDescending(key), list.OrderBy(key)).ToList()
        End Sub

        ''' <summary>
        ''' Keeps the items that meet every condition [Property] op "value" of the filter, joined by
        ''' AND. Start and End compare as date and time, the value read in the current culture
        ''' (a date alone is its midnight); other properties compare as text.
        ''' </summary>
        Public Function Restrict(ByVal filter As String) As OutlookItemCollection
            ' Only bracketed conditions with a quoted value are read, and the words between them
            ' are ignored. So OR acts like AND here, unlike Pocket Outlook, and a condition in any
            ' other form is dropped without error.
            Dim conditions = Regex.Matches(filter, "\[(\w+)\]\s*(>=|<=|<>|=|>|<)\s*""([^""]*)""").Cast(Of Match)().
                Select(Function(m) New String() {m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value}).ToList()
            Dim candidates As IEnumerable(Of Appointment) = list
            If IncludeRecurrences Then candidates = list.SelectMany(Function(a) Occurrences(a, conditions))
            Dim result As New OutlookItemCollection(candidates.Where(Function(a) conditions.All(Function(c) Meets(a, c))))
            result.IncludeRecurrences = IncludeRecurrences
            If sortBy IsNot Nothing Then result.Sort(sortBy, descending)
            Return result
        End Function

        ' A recurring appointment gives each occurrence up to the last Start the filter allows.
        Private Shared Function Occurrences(ByVal a As Appointment, ByVal conditions As List(Of String())) As IEnumerable(Of Appointment)
            Dim limits = conditions.Where(Function(c) c(0) = "Start" AndAlso c(1).StartsWith("<")).Select(Function(c) CDate(c(2))).ToList()
            Dim result As New List(Of Appointment) From {a}
            ' Occurrences are made only when the filter bounds Start from above. They run from the
            ' first Start with no interval, end date or exceptions, which Pocket Outlook
            ' recurrence patterns do have.
            If a.RecurrencePattern.RecurrenceType = RecurrenceType.NoRecurrence OrElse limits.Count = 0 Then Return result
            Dim last = limits.Min()
            Dim n = 1
            Do
                Dim start As Date
                Select Case a.RecurrencePattern.RecurrenceType
                    Case RecurrenceType.Daily : start = a.Start.AddDays(n)
                    Case RecurrenceType.Weekly : start = a.Start.AddDays(7 * n)
                    ' MonthlyNth and YearlyNth repeat on the same date here, rather than on a
                    ' given weekday of the month as in Pocket Outlook.
                    Case RecurrenceType.Monthly, RecurrenceType.MonthlyNth : start = a.Start.AddMonths(n)
                    Case Else : start = a.Start.AddYears(n)
                End Select
                If start > last Then Return result
                result.Add(a.Occurrence(start))
                n += 1
            Loop
        End Function

        Private Shared Function Meets(ByVal a As Appointment, ByVal condition As String()) As Boolean
            Dim value As Object = Field(a, condition(0))
            Dim other As Object = condition(2)
            If TypeOf value Is Date Then other = CDate(other)
            Dim order = Comparer.Default.Compare(value, other)
            Select Case condition(1)
                Case ">=" : Return order >= 0
                Case "<=" : Return order <= 0
                Case "=" : Return order = 0
                Case "<>" : Return order <> 0
                Case ">" : Return order > 0
                Case Else : Return order < 0
            End Select
        End Function

        Private Shared Function Field(ByVal a As Appointment, ByVal name As String) As Object
            Select Case name
                Case "Start" : Return a.Start
                Case "End" : Return a.End
                Case "Subject" : Return If(a.Subject, "")
                Case "Categories" : Return If(a.Categories, "")
                ' Only these four properties can be filtered or sorted on here; any other name
                ' throws, while Pocket Outlook accepts more, such as Location.
                Case Else : Throw New ArgumentException("Unknown property " & name & ".")
            End Select
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class RecurrencePattern
        Public Property RecurrenceType As RecurrenceType = RecurrenceType.NoRecurrence
    End Class

    Public Class Appointment
        Implements IDisposable

        Public Property Oid As Integer
        Public Property Subject As String = ""
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Categories As String = ""
        Public Property AllDayEvent As Boolean
        Public ReadOnly Property RecurrencePattern As New RecurrencePattern

        Friend Function Occurrence(ByVal start As Date) As Appointment
            Dim copy = DirectCast(MemberwiseClone(), Appointment)
            copy.Start = start
            copy.End = start + (Me.End - Me.Start)
            Return copy
        End Function

        ''' <summary>A new appointment gets the next free Oid; the calendar file is written anew.</summary>
        Public Sub Save()
            Dim all = CalendarFile.Load()
            If Oid = 0 Then Oid = all.Select(Function(a) a.Oid).DefaultIfEmpty(0).Max() + 1
            all.RemoveAll(Function(a) a.Oid = Oid)
            all.Add(Me)
            CalendarFile.Write(all)
        End Sub

        Public Sub Delete()
            Dim all = CalendarFile.Load()
            all.RemoveAll(Function(a) a.Oid = Oid)
            CalendarFile.Write(all)
        End Sub

        Public Sub Display()
            Console.WriteLine("Appointment: " & Subject & ", " & Start.ToString("g") & " - " & [End].ToString("g"))
        End Sub

        Public Sub Send()
            Console.WriteLine("Sent: " & Subject & ", " & Start.ToString("g") & " - " & [End].ToString("g"))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Contact
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Task
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Module CalendarFile
        Private Const Stamp As String = "yyyy-MM-dd HH:mm"

        Private Function Path() As String
            Dim name = Environment.GetEnvironmentVariable("POCKETOUTLOOK_CALENDAR")
            If String.IsNullOrEmpty(name) Then name = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CalendarFile).Assembly.Location), "calendar.txt")
            Return name
        End Function

        Function Load() As List(Of Appointment)
            Dim result As New List(Of Appointment)
            If Not File.Exists(Path()) Then Return result
            For Each line In File.ReadAllLines(Path())
                If line.Trim() = "" Then Continue For
                Dim f = (line & New String(ControlChars.Tab, 6)).Split(ControlChars.Tab)
                Dim a As New Appointment With {
                    .Oid = Integer.Parse(f(0)),
                    .Start = Date.ParseExact(f(1), Stamp, CultureInfo.InvariantCulture),
                    .End = Date.ParseExact(f(2), Stamp, CultureInfo.InvariantCulture),
                    .Subject = f(3), .Categories = f(4), .AllDayEvent = f(5) = "True"}
                If f(6) <> "" Then a.RecurrencePattern.RecurrenceType = CType([Enum].Parse(GetType(RecurrenceType), f(6)), RecurrenceType)
                result.Add(a)
            Next
            Return result
        End Function

        Sub Write(ByVal items As IEnumerable(Of Appointment))
            File.WriteAllLines(Path(), items.OrderBy(Function(a) a.Oid).Select(Function(a) String.Join(ControlChars.Tab,
                a.Oid, a.Start.ToString(Stamp, CultureInfo.InvariantCulture), a.End.ToString(Stamp, CultureInfo.InvariantCulture),
                a.Subject, a.Categories, a.AllDayEvent, a.RecurrencePattern.RecurrenceType)))
        End Sub
    End Module

End Namespace
