''' <summary>
''' Member type for npoPTHP that only passes its parent to npoOneZoneCAVMember.
''' </summary>
Public Class npoPTHPMember
   Inherits npoOneZoneCAVMember

    Public Sub New(ByVal parent As npoPTHP)
        MyBase.New(parent)
    End Sub


End Class
