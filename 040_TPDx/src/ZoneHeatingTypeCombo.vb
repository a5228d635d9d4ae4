''' <summary>
''' Grid dropdown with two localized entries, LBL_Radiator then LBL_DirectElectric, returning the
''' selected display string.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ZoneHeatingTypeCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        ' A fresh list per call means the entries match the UI culture at the time of the call.
        Dim _list As New List(Of String)

        _list.Add(rm.GetString("LBL_Radiator"))
        _list.Add(rm.GetString("LBL_DirectElectric"))

        DataList = _list

    End Sub

End Class
