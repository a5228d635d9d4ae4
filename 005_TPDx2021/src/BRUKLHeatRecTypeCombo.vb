<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLHeatRecTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Fixed list, shown in the order added: four recovery kinds, then the three "no heat recovery"
    ''' or "no equivalent" options. A new type appears only if it is added here.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLHeatRecType)
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.PHE))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.HP))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.TW))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.RAC))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.NoHeatRecAssociated))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.NoEquivalentSystem))
        lst.Add(New BRUKLHeatRecType(hvacTypeHeatRec.NoHeatRecNoEquivalentSystem))
        DataList = lst
    End Sub
End Class
