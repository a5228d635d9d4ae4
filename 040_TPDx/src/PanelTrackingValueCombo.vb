''' <summary>
''' Grid dropdown whose entries depend on LaunchClient: LBL_SunTracking then LBL_Value normally,
''' LBL_Value alone for UKBRStudio.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PanelTrackingValueCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' Leaving out the first entry puts LBL_Value at position zero for UKBRStudio, so entry
        ' positions differ between clients.
        If LaunchClient <> LaunchClientType.UKBRStudio Then
            _list.Add(rm.GetString("LBL_SunTracking"))
        End If
        _list.Add(rm.GetString("LBL_Value"))

        DataList = _list

    End Sub

End Class
