''' <summary>
''' Grid dropdown with two localized entries, LBL_AsGroundWaterTemperature then LBL_Value, returning
''' the selected display string.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OutdoorAirtempCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' GetString resolves each key against the current UI culture; a missing key adds Nothing.
        _list.Add(rm.GetString("LBL_AsGroundWaterTemperature"))
        _list.Add(rm.GetString("LBL_Value"))

        DataList = _list

    End Sub

End Class
