''' <summary>
''' A sample day of the year and an hour of that day; equal when both are equal (a dictionary key).
''' </summary>
Public Structure DayHour
    Public ReadOnly Day As Integer
    Public ReadOnly Hour As Integer

    Public Sub New(ByVal day As Integer, ByVal hour As Integer)
        Me.Day = day
        Me.Hour = hour
    End Sub
End Structure
