Namespace Global
    ''' <summary>
    ''' The device's Windows Forms has no enum Day; the desktop's has, and project imports find
    ''' types before module members, so Day(...) in both programs is led back to VB's own here.
    ''' </summary>
    Public Module DayOfMonth
        Public Function Day(ByVal DateValue As Date) As Integer
            Return Microsoft.VisualBasic.DateAndTime.Day(DateValue)
        End Function
    End Module
End Namespace
