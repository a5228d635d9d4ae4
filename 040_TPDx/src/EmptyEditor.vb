' Property-grid editor that reports edit style None, so properties using it get no dropdown or
' dialog button in the grid.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports EDSL.Controls
<System.Runtime.InteropServices.ComVisible(False)>
Public Class EmptyEditor
    Inherits UITypeEditor
    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.None
    End Function
End Class
