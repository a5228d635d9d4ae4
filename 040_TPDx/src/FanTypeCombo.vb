' Supplies the drop-down list for the fan flow-rate unit property in a property grid.
' RetrieveDataList builds three FanTypeItem entries, each holding the grid reached through the
' editor service. GetDataObjectSelected hands back whichever entry the user picked, and the
' property setter then receives it.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FanTypeCombo
    Inherits GridComboBox
#Region "Public Instance Constructors"
    ''' <devdoc>
    '''  Creates a new UITypeEditor.
    ''' </devdoc>
    Public Sub New()
    End Sub
#End Region

#Region "Public Instancec Methods"
    ''' <devdoc>
    '''  Returns the item selected in the list.
    ''' </devdoc>
    Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <devdoc>
    '''  Creates the value list for this type.
    ''' </devdoc>
    Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)

        Dim service As IWindowsFormsEditorService = DirectCast(context.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        ' Reads the service's Parent property by reflection to reach the hosting PropertyGrid, so
        ' an item can refresh that grid after the type changes.
        Dim grid As PropertyGrid = DirectCast(service.GetType.GetProperty("Parent").GetValue(service, Nothing), PropertyGrid)

        Dim myList As New List(Of FanTypeItem)

        myList.Add(New FanTypeItem(tpdxEnums.FanType.LitrePerSec, grid))
        myList.Add(New FanTypeItem(tpdxEnums.FanType.LitrePerSecPerMetreSq, grid))
        myList.Add(New FanTypeItem(tpdxEnums.FanType.AirChangesPerHour, grid))

        DataList = myList

    End Sub
#End Region

End Class
