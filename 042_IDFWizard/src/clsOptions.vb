''' <summary>
''' Collects the settings that drive a run as public fields. These are on/off switches for the
''' import and export features, site location and time zone values, an additional heat-transfer
''' value, and paths to the EPW weather file and the surface shading CSV. The parameterless
''' constructor leaves every field at its default: False, 0 or Nothing.
''' </summary>
Public Class clsOptions
    Public Automation As Boolean
    Public DaylightFactorsBRE As Boolean
    Public GroupICs As Boolean
    Public InternalConditions As Boolean
    Public InternalMass As Boolean
    Public OpenTasFile As Boolean
    Public ReExportZeroThicknessBE As Boolean
    Public RunningFromTas3D As Boolean
    Public SurfaceShadingEP As Boolean
    Public ThermalBridging As Boolean
    Public UnusedConstructions As Boolean
    Public WeatherEPW As Boolean
    Public WeatherGALDAVIA As Boolean

    Public AdditionalHeatTransfer As Single
    Public Latitude As Single
    Public Longitude As Single
    Public TimeZone As Single

    Public FilePathEPW As String
    Public FilePathSurfaceShadingCSV As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies every field from copyOptions one by one. A field added to the class must also be
    ''' added here, or copies will leave it at its default.
    ''' </summary>
    Public Sub New(copyOptions As clsOptions)
        Automation = copyOptions.Automation
        DaylightFactorsBRE = copyOptions.DaylightFactorsBRE
        GroupICs = copyOptions.GroupICs
        InternalConditions = copyOptions.InternalConditions
        InternalMass = copyOptions.InternalMass
        OpenTasFile = copyOptions.OpenTasFile
        ReExportZeroThicknessBE = copyOptions.ReExportZeroThicknessBE
        RunningFromTas3D = copyOptions.RunningFromTas3D
        SurfaceShadingEP = copyOptions.SurfaceShadingEP
        ThermalBridging = copyOptions.ThermalBridging
        UnusedConstructions = copyOptions.UnusedConstructions
        WeatherEPW = copyOptions.WeatherEPW
        WeatherGALDAVIA = copyOptions.WeatherGALDAVIA

        AdditionalHeatTransfer = copyOptions.AdditionalHeatTransfer
        Latitude = copyOptions.Latitude
        Longitude = copyOptions.Longitude
        TimeZone = copyOptions.TimeZone

        FilePathEPW = copyOptions.FilePathEPW
        FilePathSurfaceShadingCSV = copyOptions.FilePathSurfaceShadingCSV

    End Sub

End Class
