''' <summary>
''' Grid dropdown with two localized entries, LBL_Bypass then LBL_On; the selected value is the
''' displayed string itself.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CoolingTowerOffFlowMethodCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' List order is the display order, and the entries come from the current UI culture's
        ' resources.
        _list.Add(rm.GetString("LBL_Bypass"))
        _list.Add(rm.GetString("LBL_On"))

        DataList = _list

    End Sub

End Class
