''' <summary>
''' Grid dropdown with two localized entries, LBL_MinimumFreshAir then LBL_DeltaT; the selected
''' value is the displayed string.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TerminalFanSizeTypeCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' Entries are read from resources on every call, so they follow the current UI culture.
        _list.Add(rm.GetString("LBL_MinimumFreshAir"))
        _list.Add(rm.GetString("LBL_DeltaT"))

        DataList = _list

    End Sub

End Class
