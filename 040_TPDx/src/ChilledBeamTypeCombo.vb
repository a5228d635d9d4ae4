''' <summary>
''' Grid dropdown whose entries are the localized strings for LBL_Passive, LBL_Active and
''' LBL_ActiveWithHeating, in that order.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ChilledBeamTypeCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        ' The chosen value is the displayed entry itself, a localized string rather than an index.
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        _list.Add(rm.GetString("LBL_Passive"))
        _list.Add(rm.GetString("LBL_Active"))
        _list.Add(rm.GetString("LBL_ActiveWithHeating"))

        DataList = _list

    End Sub

End Class
