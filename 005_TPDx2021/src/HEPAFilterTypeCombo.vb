<System.Runtime.InteropServices.ComVisible(False)>
Public Class HEPAFilterTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLHEPAFilterType)

        Dim nType As Integer = 0
        ' Builds one entry per integer from 0 upward, so filter types must be numbered without
        ' gaps from 0.
        Do While BRUKLFuncs.HEPAFilterTypeToString(nType) IsNot ""
            lst.Add(New BRUKLHEPAFilterType(nType))
            nType += 1
        Loop

        DataList = lst
    End Sub
End Class
