''' <summary>
''' Grid dropdown offering three localized entries, LBL_DesignFlowRate, LBL_AllLoadAllAttached and
''' LBL_AllLoadLocal, and returning the selected display string.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CoolingTowerFlowMethodCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        _list.Add(rm.GetString("LBL_DesignFlowRate"))
        _list.Add(rm.GetString("LBL_AllLoadAllAttached"))
        _list.Add(rm.GetString("LBL_AllLoadLocal"))

        ' A new list is built on each call, so the entries follow the UI culture current at that
        ' moment.
        DataList = _list

    End Sub

End Class
