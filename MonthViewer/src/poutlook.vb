' Shares Pocket Outlook objects across the program; setNeu opens a new prefilled appointment for a
' given day, and poLogOut releases the shared objects.
Imports InTheHand.PocketOutlook

Module pOutlook
    Public pAppt As Appointment
    Public pCont As Contact
    Public pTask As Task
    Public pApp As New OutlookApplication
    Public pCont2 As Contact
    Public pTask2 As Task
    Public geb, jah As Boolean


    Public Sub setNeu(ByVal was, ByVal datum)
        Dim dStart
        Dim dEnde
        Dim dsubj As String
        If Sprache = 0 Then
            dsubj = "Neu..."
        Else
            dsubj = "New..."
        End If

        ' Only the date part of datum is kept and the time is fixed, so a new appointment runs
        ' from 08:00 to 16:00 on that day.
        dStart = FormatDateTime(datum, DateFormat.ShortDate) & " 08:00:00 AM"
        dEnde = FormatDateTime(datum, DateFormat.ShortDate) & " 04:00:00 PM"
        Dim pa As InTheHand.PocketOutlook.OutlookApplication
        Dim ap As InTheHand.PocketOutlook.Appointment
        ' Only was = 1 does anything; any other value leaves the sub with no effect.
        Select Case was
            Case 1
                pa = New OutlookApplication
                ap = pa.CreateAppointment()

                ap.Subject = dsubj
                ap.Start = dStart
                ap.End = dEnde
                ap.Save()
                ap.Display()
                ap.Dispose()
                ap = Nothing
                pa.Dispose()
                pa = Nothing
        End Select



    End Sub

    Public Sub poLogOut()
        ' A field that is still Nothing would raise an error, so resuming lets the remaining
        ' objects be disposed anyway.
        On Error Resume Next
        pAppt.Dispose()
        pCont.Dispose()
        pTask.Dispose()
        pCont2.Dispose()
        pTask2.Dispose()
        pApp.Dispose()
    End Sub
End Module
