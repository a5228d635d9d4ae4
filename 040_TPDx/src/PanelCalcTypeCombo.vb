''' <summary>
''' Property-grid combo box that offers two localized calculation choices read from resources and
''' hands back whichever string is selected in its list.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PanelCalcTypeCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        ' The value returned is the displayed localized string itself, not an index.
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Two localized choices: use the zone surface, or specify values directly.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        _list.Add(rm.GetString("LBL_UseZoneSurface"))
        _list.Add(rm.GetString("LBL_SpecifyValues"))

        ' The list is rebuilt on each call, so the strings follow the current UI culture.
        DataList = _list

    End Sub

End Class
