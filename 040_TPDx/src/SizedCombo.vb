''' <summary>
''' Grid dropdown whose localized entries depend on LaunchClient; the selected value is the
''' displayed string itself.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SizedCombo
    Inherits GridComboBox

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As System.ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    Protected Overrides Sub RetrieveDataList(context As System.ComponentModel.ITypeDescriptorContext)
        Dim _list As New List(Of String)

        ' Systems and NPOStudio get LBL_Sized then LBL_Value; UKBRStudio gets LBL_Sized alone; any
        ' other client gets an empty list, since Case Else adds nothing.
        Select Case LaunchClient
            Case LaunchClientType.Systems, LaunchClientType.NPOStudio
                _list.Add(rm.GetString("LBL_Sized"))
                _list.Add(rm.GetString("LBL_Value"))
            Case LaunchClientType.UKBRStudio
                _list.Add(rm.GetString("LBL_Sized"))
            Case Else
        End Select

        DataList = _list

    End Sub

End Class
