' Stand-in for the host's TBD type library: the rest of TBDDocument as 041 uses it.
Partial Public Class TBDDocument
    ''' <summary>
    ''' Takes the surface shading of the days that the TBD at path holds and this one lacks, for the surfaces of
    ''' the zones both hold (matched by zone GUID and surface number). False when the file cannot be opened.
    ''' </summary>
    Public Function ImportShadingData(path As String) As Boolean
        Dim other As New TBDDocument
        If buildingField Is Nothing OrElse Not other.openReadOnly(path) Then Return False
        buildingField.ImportDaysShades(other.buildingField)
        Return True
    End Function
End Class
