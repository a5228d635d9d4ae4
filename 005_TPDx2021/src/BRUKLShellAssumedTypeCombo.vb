<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLShellAssumedTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLShellAssumedType)

        Dim nType As Integer = 0
        ' Lists every value from 0 upward in numeric order, so the numbering must have no gaps
        ' below the last wanted value.
        Do While BRUKLFuncs.ShellOrCoreToString(nType) IsNot ""
            lst.Add(New BRUKLShellAssumedType(nType))
            nType += 1
        Loop

        DataList = lst
    End Sub
End Class
