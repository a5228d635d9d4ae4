Imports System.Windows.Forms.Design
Imports System.Drawing.Design

''' <summary>
''' Grid editor of a chiller group's profiles: value exposes Project and profiles, which
''' frmChillerProfileEditor edits in place.
''' </summary>
Public Class ChillerProfileEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edSvc IsNot Nothing Then
            Using frm As New frmChillerProfileEditor(value.Project, value.profiles)
                edSvc.ShowDialog(frm)
            End Using
        End If
        Return value
    End Function
End Class
