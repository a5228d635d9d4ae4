''' <summary>
''' Abstract attribute base for properties and fields, adding no members itself.
''' </summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class ListAttribute
    Inherits Attribute

End Class
