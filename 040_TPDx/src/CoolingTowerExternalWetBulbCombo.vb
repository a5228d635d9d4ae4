''' <summary>
''' Grid dropdown listing the localized strings for LBL_PeakExternal, LBL_MaxOperating and
''' LBL_Value, in that order.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CoolingTowerExternalWetBulbCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' ResourceManager.GetString reads the current UI culture and yields Nothing for a missing
        ' key, which would still be added to the list.
        _list.Add(rm.GetString("LBL_PeakExternal"))
        _list.Add(rm.GetString("LBL_MaxOperating"))
        _list.Add(rm.GetString("LBL_Value"))

        DataList = _list

    End Sub

End Class
