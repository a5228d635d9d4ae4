' A modal editor for the property grid: it gets the Windows Forms editor service, shows
' frmPVEditor built from the value's late-bound profiles member, and returns the same object, so
' any edit must change that object in place.
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Public Class PVEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edSvc IsNot Nothing Then
            Using dlg As New frmPVEditor(value.profiles)
                edSvc.ShowDialog(dlg)
            End Using
        End If
        Return value
    End Function
End Class
