' Stand-in for the host's TPD type library: a design condition of the energy centre.
Public Class DesignConditionLoad
    Inherits TPDComponentBase

    Public Property Type As tpdDesignConditionType
    Public Property StartHour As Integer
    Public Property EndHour As Integer
    Public Property PrecondHours As Integer

    ''' <summary>True for the energy centre's null design condition.</summary>
    Public Property IsNullCondition As Boolean
End Class
