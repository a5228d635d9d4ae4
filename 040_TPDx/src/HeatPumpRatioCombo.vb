''' <summary>
''' Grid dropdown offering four localized entries, LBL_CoolingOnly, LBL_HeatingOnly, LBL_NotUsed and
''' LBL_Value, in that order.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class HeatPumpRatioCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        ' The value handed back is the displayed entry, so it changes with the UI language rather
        ' than being a fixed key.
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        _list.Add(rm.GetString("LBL_CoolingOnly"))
        _list.Add(rm.GetString("LBL_HeatingOnly"))
        _list.Add(rm.GetString("LBL_NotUsed"))
        _list.Add(rm.GetString("LBL_Value"))

        DataList = _list

    End Sub

End Class
