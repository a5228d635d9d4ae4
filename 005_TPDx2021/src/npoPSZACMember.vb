''' <summary>
''' Member type for npoPSZAC that only passes its parent to npoOneZoneCAVMember.
''' </summary>
Public Class npoPSZACMember
    Inherits npoOneZoneCAVMember

    Public Sub New(ByVal parent As npoPSZAC)
        MyBase.New(parent)
    End Sub

End Class
