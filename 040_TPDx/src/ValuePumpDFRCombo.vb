''' <summary>
''' Grid dropdown offering the localized LBL_AsPumpDesignFlowRate and LBL_Value entries, returning
''' whichever display string is selected.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ValuePumpDFRCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' Order matters: the first resource string is listed first, and a missing key contributes
        ' Nothing.
        _list.Add(rm.GetString("LBL_AsPumpDesignFlowRate"))
        _list.Add(rm.GetString("LBL_Value"))

        DataList = _list

    End Sub

End Class
