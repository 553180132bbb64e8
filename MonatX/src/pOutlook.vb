' Gives access to Pocket Outlook through InTheHand. Module fields hold one shared
' OutlookApplication and the current appointment, contact and task items. setNeu creates, saves
' and shows a new appointment for a given day, and poLogOut disposes the shared objects.
#Region "Option Statements"

Option Explicit On

#End Region

Imports InTheHand
Imports InTheHand.PocketOutlook
Imports System.Drawing
Imports System.Windows.Forms

Module pOutlook

#Region "Fields..."

    Public pApp As New OutlookApplication()
    ''' <offentlich>Termine</offentlich>
    Public pAppt As Appointment
    ''' <offentlich>Kontakte</offentlich>
    Public pCont As Contact
    ''' <offentlich>Aufgaben</offentlich>
    Public pTask As Task
    ''' <offentlich>Kontakte 2</offentlich>
    Public pCont2 As Contact
    ''' <offentlich>Aufgaben 2</offentlich>
    Public pTask2 As Task
    Public geb As Boolean
    Public jah As Boolean

#End Region

    Public Sub setNeu(ByVal was As Object, ByVal datum As Object)
        Dim nam As String
        If Sprache = 0 Then
            nam = "Neu..."
        Else
            nam = "New..."
        End If
        ' Fixed times are appended as text to the short date, and CDate parses them back below,
        ' giving an 8 AM to 4 PM slot on that day.
        Dim anfg As Object = FormatDateTime(datum, DateFormat.ShortDate) + " 08:00:00 AM"
        Dim ende As Object = FormatDateTime(datum, DateFormat.ShortDate) + " 04:00:00 PM"
        ' Only was = 1 creates an item; any other value leaves the sub doing nothing.
        Select Case was
            Case 1
                Dim ol As New OutlookApplication()
                Dim appo As Appointment = ol.CreateAppointment()
                appo.Subject = nam
                appo.Start = CDate(anfg)
                appo.End = CDate(ende)
                appo.Save()
                appo.Display()
                appo.Dispose()
                appo = Nothing
                ol.Dispose()
                ol = Nothing
        End Select
    End Sub

    Public Sub poLogOut()
        ' Resume Next lets disposal go on past fields that were never assigned.
        On Error Resume Next
        pAppt.Dispose()
        pCont.Dispose()
        pTask.Dispose()
        pCont2.Dispose()
        pTask2.Dispose()
        pApp.Dispose()
    End Sub
End Module
