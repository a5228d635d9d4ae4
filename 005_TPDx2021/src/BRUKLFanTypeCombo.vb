<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLFanTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Fixed list, shown in the order added, so reordering these lines reorders the picker. A fan
    ''' type appears only if it is added here.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLFanType)
        lst.Add(New BRUKLFanType(hvacTypeFan.NBcmvhc))
        lst.Add(New BRUKLFanType(hvacTypeFan.NBaocs))
        lst.Add(New BRUKLFanType(hvacTypeFan.NBcmvho))
        lst.Add(New BRUKLFanType(hvacTypeFan.NoCentralMechVentAssociated))
        lst.Add(New BRUKLFanType(hvacTypeFan.NoEquivalentSystem))
        lst.Add(New BRUKLFanType(hvacTypeFan.NoCentralMechVentNoEquivalentSystem))
        DataList = lst
    End Sub
End Class
