''' <summary>
''' Shows the air-flow regulation types in a grid drop-down. RetrieveDataList builds the list from
''' type number 0 upward, stopping at the first number whose text tests as empty. The selection is
''' read back from ListBox.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLAirFlowRegulationTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLAirFlowRegulationType)

        Dim nType As Integer = 0
        Do While New BRUKLAirFlowRegulationType(nType).ToString IsNot ""
            lst.Add(New BRUKLAirFlowRegulationType(nType))
            nType += 1
        Loop

        DataList = lst
    End Sub
End Class
