<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLZoneFanTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Fixed list, shown in the order added, with the "no zonal air distribution" option last. A
    ''' zone fan type appears in the picker only if it is added here. The chosen wrapper itself is
    ''' returned as the value.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLZoneFanType)
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBlsevssa))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBzssfrz))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBzesfrz))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBzsevsrzhhr))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBlsevssahhr))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBolvu))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBfatVAVu))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBfcu))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NBzesfrzgf))
        lst.Add(New BRUKLZoneFanType(hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem))
        DataList = lst
    End Sub
End Class
