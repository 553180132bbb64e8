' Shared module state plus a week-number helper: WocheX turns a date into a calendar week using
' the first-four-day rule, with the week start picked by Sprache and first.
Imports System.Windows.Forms

Module Module1
Public lz(64) As ListView
Public schrift, Jahr, Monat, first
Public CM As New ContextMenu

    Public Function WocheX(ByVal Thisdate As Date)
        On Error Resume Next
        Dim MyCal As Globalization.Calendar = New Globalization.GregorianCalendar
        Dim dow
        Select Case Sprache
            Case 0
                dow = DayOfWeek.Monday
            Case 1
                dow = DayOfWeek.Sunday
        End Select

        If Sprache = 1 And first = True Then
            dow = DayOfWeek.Monday
        End If
        Dim TheWeek As Integer = MyCal.GetWeekOfYear(Thisdate, Globalization.CalendarWeekRule.FirstFourDayWeek, dow)
        ' With Sprache = 1 the reported week is one higher than the computed week.
        If Sprache = 1 Then TheWeek += 1
        Return TheWeek
    End Function
End Module
