' Stand-in for the host's TAS3D 3D model library: the document's store of CBDM calculations, numbered from 0.
Public Class WrCBDM_Data
    Implements IWrCBDM_Data

    Public ReadOnly Calcs As New List(Of WrCBDM_Calc)

    Public Function AddCBDM_Calc() As WrCBDM_Calc Implements IWrCBDM_Data.AddCBDM_Calc
        Dim c As New WrCBDM_Calc
        Calcs.Add(c)
        Return c
    End Function

    ''' <summary>The calculation at index (from 0); Nothing past the last.</summary>
    Public Function GetCBDM_Calc(index As Integer) As WrCBDM_Calc Implements IWrCBDM_Data.GetCBDM_Calc
        If index < 0 OrElse index >= Calcs.Count Then Return Nothing
        Return Calcs(index)
    End Function
End Class
