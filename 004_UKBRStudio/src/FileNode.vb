Imports EDSL.Controls.Tree
''' <summary>
''' Tree node for one report file. ReportType and BuildingType hold enum values stored as Integer.
''' </summary>
Friend Class FileNode
    Inherits Node
    ''' <summary>Gets/sets the date/times the file was last modified</summary>
    ''' <returns></returns>
    Public Property Modified As Date
    ''' <summary>Gets/sets the ReportType enum type (General, HOR etc)</summary>
    ''' <returns></returns>
    Public Property ReportType As Integer
    ''' <summary>Gets/sets the BuildingType enum type (Domestic, School, Shop etc)</summary>
    ''' <returns></returns>
    Public Property BuildingType As Integer

End Class
