''' <summary>
''' Member type for npoPTAC that only passes its parent to npoOneZoneCAVMember.
''' </summary>
Public Class npoPTACMember
    Inherits npoOneZoneCAVMember

    Public Sub New(ByVal parent As npoPTAC)
        MyBase.New(parent)
    End Sub

End Class
