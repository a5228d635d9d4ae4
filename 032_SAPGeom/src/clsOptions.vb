''' <summary>
''' How the data is processed and what is written: set on the Generate page, kept in the setup file.
''' </summary>
Public Class clsOptions
    Public Property SummariseBridges As Boolean = False
    Public Property ExtraBridgingInfo As Boolean = False
    Public Property WireframeImages As Boolean = False
    Public Property PlanAssessorXML As Boolean = False
    Public Property DesignSAPXML As Boolean = False
    Public Property JPADesignerXML As Boolean = False
    Public Property ReExport As Boolean = False
    Public Property CreateZoneGroups As Boolean = False
End Class
