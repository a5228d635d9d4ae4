' Stores a special day period from an IDF input: a day type, a duration, and a start date kept
' both as the original text and as separate numeric parts. The class never parses StartDateString
' into the month, day, year-day, week-day or ordinal fields. Whichever code fills those fields
' decides which of them are meaningful.
Option Strict Off
Option Explicit On
Public Class clsIDFSpecialDay
    Private myName As String
    Private myDayTypeName As String
    ''' <summary>
    ''' The duration is stored as given, with no check for zero or negative values.
    ''' </summary>
    Private myDuration As Long
    Private myStartDateString As String
    Private myStartMonth As Long
    Private myStartMonthDay As Long
    ''' <summary>
    ''' StartOrdinal starts at -1 while every other numeric field starts at 0, so an ordinal that
    ''' was never set can be told apart from a valid zero.
    ''' </summary>
    Private myStartOrdinal As Long = -1
    Private myStartYearDay As Long
    Private myStartWeekDay As Long

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property DayTypeName As String
        Get
            DayTypeName = myDayTypeName
        End Get
        Set(value As String)
            myDayTypeName = value
        End Set
    End Property
    Public Property Duration As Long
        Get
            Duration = myDuration
        End Get
        Set(value As Long)
            myDuration = value
        End Set
    End Property
    Public Property StartDateString As String
        Get
            StartDateString = myStartDateString
        End Get
        Set(value As String)
            myStartDateString = value
        End Set
    End Property
    Public Property StartMonth As Long
        Get
            StartMonth = myStartMonth
        End Get
        Set(value As Long)
            myStartMonth = value
        End Set
    End Property
    Public Property StartOrdinal As Long
        Get
            StartOrdinal = myStartOrdinal
        End Get
        Set(value As Long)
            myStartOrdinal = value
        End Set
    End Property
    Public Property StartMonthDay As Long
        Get
            StartMonthDay = myStartMonthDay
        End Get
        Set(value As Long)
            myStartMonthDay = value
        End Set
    End Property
    Public Property StartWeekDay As Long
        Get
            StartWeekDay = myStartWeekDay
        End Get
        Set(value As Long)
            myStartWeekDay = value
        End Set
    End Property
    Public Property StartYearDay As Long
        Get
            StartYearDay = myStartYearDay
        End Get
        Set(value As Long)
            myStartYearDay = value
        End Set
    End Property
End Class
