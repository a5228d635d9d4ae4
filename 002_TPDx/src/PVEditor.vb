' Opens a modal dialog from the property grid to edit a PV efficiency profile, handing the form
' the list held by the value being edited.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class PVEditor
    Inherits UITypeEditor
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim service As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If Not service Is Nothing Then

            Using frm As New frmPVEditor(value.profiles)
                service.ShowDialog(frm)
            End Using
        End If

        ' The same object is returned, so any edit has to be made in the list given to the form.
        Return value
    End Function
End Class
