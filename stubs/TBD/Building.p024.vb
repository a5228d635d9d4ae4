' Stand-in for the host's TBD type library: the building's general details (for 024).
Partial Public Class Building
    <DataMember> Private generalDetailsField As GeneralDetails

    Public Function GetGeneralDetails() As GeneralDetails
        If generalDetailsField Is Nothing Then generalDetailsField = New GeneralDetails()
        Return generalDetailsField
    End Function
End Class
