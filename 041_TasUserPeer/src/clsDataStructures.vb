Imports TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers.Enums

'This class contains UserPeer wizard data that needs to be saved for re-use between loading char files
Public Class WizardData

    Public Property UNCDirectory As String
    Public Property FileShareMode As FileSharingMode

    Public Property GALDAVIAPath As String

    Public Property DaylightSettings As New DaylightSettings

#Region "Illuminance mapping window objects (storing for session, UPGM needs to know the CBDM Object which has these properties"

    Public Property Weather As New WeatherData

    Public Property ZoneGroupSize As Integer = 5

    Public Property ZoneGuids As New System.Collections.ObjectModel.Collection(Of Guid)

    ' Calibration values (lux)
    Public Property AcceptableIlluminanceLevel As Double = 100.0
    Public Property TargetIlluminanceLevel As Double = 300.0
    Public Property ExcessiveIlluminanceLevel As Double = 3000.0

    ' Calibration percentages
    Public Property MapDiffuseEff As Double = 155
    Public Property MapDirectEff As Double = 145

    Public Property tbdRootPath As String
    Public Property tbdRootDoc As TBD.TBDDocument = Nothing

    Public Property t3dRootPath As String

    Public Property CBDMCalculationType As CBDMCalcType = CBDMCalcType.PrioritySchool

#End Region

#Region "CBDM Wizard page 3 (Set simulation time)"

    Public Property intStartDay As Integer = 1                                 ' Day on which to start the CBDM
    Public Property intEndDay As Integer = 365                               ' Day on which to end the CBDM
    Public Property intStepSize As Integer = 15                                ' Number of days to skip in between calculation days
    ''' <summary>
    ''' 1 is CalcDistribution.PeerNetwork.
    ''' </summary>
    Public Property Distribute As CalcDistribution = 1                        ' Where calc is to run

    Public Property iDay As Integer = 1                                       ' Value container for sim day
    Public Property iMonth As Integer = 1                                     ' Value container for sim month
    Public Property iYear As Integer = 2000                                   ' Value container for sim year

    Public Property strCBDMName As String = ""                                ' String to save name of a CBDM
    Public Property strCBDMDescription As String = ""                         ' String to save the description of a CBDM

#End Region

#Region "CBDM Wizard page 4 (Calculation Parameters)"

    Private startTime As New TimeSpan(9, 0, 0)                                 ' Start hour of interpolation
    Private endTime As New TimeSpan(16, 0, 0)                                  ' Stop hour of interpolation
    Private timeFractionField As Double = 0.5                                 ' Time fraction from total simulation day to average over

    Public ReadOnly Property StartHour As TimeSpan
        Get
            Return startTime
        End Get
    End Property

    Public ReadOnly Property EndHour As TimeSpan
        Get
            Return endTime
        End Get
    End Property

    Public Property TimeFraction As Double
        Get
            Return timeFractionField * 1.0E+02
        End Get
        Set(value As Double)
            ' Stored as a fraction but shown as a percent. The default 0.5 reads as 50, and
            ' setting 25 stores 0.25.
            timeFractionField = value / 1.0E+02
        End Set
    End Property

    Public Property InterpolationIntervalMinutes As Integer = 60

    ''' <summary>
    ''' This is the only way to change the hours. Equal hours are rejected as well, and on a
    ''' throw neither value changes.
    ''' </summary>
    Public Sub setStartEndHour(StartHour As TimeSpan, EndHour As TimeSpan)
        If EndHour <= StartHour Then Throw New System.Exception("End hour must be after start hour.")
        startTime = StartHour
        endTime = EndHour

    End Sub

#End Region

    Public Enum CalcDistribution
        PeerNetwork = 1
        LocalMachine = 2
    End Enum

    Public Enum jobStages
        idle
        sendingJobs
        performingCalcs
        interpolatingResults
    End Enum

End Class

''' <summary>
''' Hourly weather for one site, together with the calibration lists built from it.
''' </summary>
Public Class WeatherData

    Public Property Name As String
    Public Property Latitude As Single 'Equivalent to T3DBuilding "SITELATITUDE"
    Public Property Longitude As Single 'Equivalent to T3DBuilding "SITELONGITUDE"
    Public Property TimeZone As Single 'Equivalent to T3DBuilding "TIMEZONE"
    Public Property Year As Single ' Equivalent to T3DBuilding "YEAR"
    Private Property GlobalRadiationArray As Array 'Equivalent to TBD "ILOG" where Type=3
    Private Property DiffuseRadiationArray As Array 'Equivalent to TBD "ILOG" where Type=8
    Private Property CloudCoverArray As Array 'Equivalent to TBD "ILOG" where Type=9

    Public Property GlobalRadiation As Single()
        Get
            Return GlobalRadiationArray
        End Get
        Set(value As Single())
            GlobalRadiationArray = value
        End Set
    End Property

    Public Property DiffuseRadiation As Single()
        Get
            Return DiffuseRadiationArray
        End Get
        Set(value As Single())
            DiffuseRadiationArray = value
        End Set
    End Property

    Public Property CloudCover As Single()
        Get
            Return CloudCoverArray
        End Get
        Set(value As Single())
            CloudCoverArray = value
        End Set
    End Property

    Public Property DirectMapped As New System.Collections.ObjectModel.Collection(Of CaliItem) 'Used to hold the Direct from Beam values
    Public Property DirectSky As New System.Collections.ObjectModel.Collection(Of CaliItem) 'Used to hold the Direct from Beam values
    Public Property DiffuseMapped As New System.Collections.ObjectModel.Collection(Of CaliItem) 'Used to hold the Diffuse from Cloud values
    Public Property DiffuseSky As New System.Collections.ObjectModel.Collection(Of CaliItem) 'Used to hold the Diffuse Sky values

    ''' <summary>
    ''' Both start at Double.MinValue, so the mapping filter rejects every hour until
    ''' SetSkyArrays sets them.
    ''' </summary>
    Public Property MaxSunSkyRatio As Double = [Double].MinValue 'Holds the maximum ratio of exterior sun level to exterior sky level
    Public Property MinSunSkyRatio As Double = [Double].MinValue 'Holds the minimum ratio of exterior sun level to exterior sky level

    Public Sub SetDirectMapped(ByVal mapDirectEff As Double)

        ' The shared wizard data keeps the last efficiency used, even when this object is not
        ' the wizard's own Weather.
        TasUserPeerGlobals.theApp.WzdData.MapDirectEff = mapDirectEff

        DirectMapped.Clear() 'Must clear the array for everytime that a new mapping efficiency is input.

        ' This reads indexes 1 to 8760, so each radiation array needs at least 8761 elements,
        ' and index 0 is never read.
        For x As Integer = 1 To 8760
            Dim SunSkyRatio As Double = (GlobalRadiation.GetValue(x) - DiffuseRadiation.GetValue(x)) / DiffuseRadiation.GetValue(x) 'Calculates the ratio of the sun level to the sky level

            ' When both radiations are zero, 0/0 gives NaN. It becomes 0, which then passes
            ' only if MinSunSkyRatio is below zero.
            If Double.IsNaN(SunSkyRatio) Then SunSkyRatio = 0.0

            ' The bounds are read from the shared wizard's Weather object, not necessarily
            ' from this instance. Before SetSkyArrays has run, both bounds are
            ' Double.MinValue, so Max * 1.33 overflows to negative infinity and no hour
            ' passes. Example: with Min 0.5 and Max 4, an hour with ratio 3 passes because 3 <
            ' 5.32.
            If SunSkyRatio > TasUserPeerGlobals.theApp.WzdData.Weather.MinSunSkyRatio And SunSkyRatio < TasUserPeerGlobals.theApp.WzdData.Weather.MaxSunSkyRatio * 1.33 Then 'If the ratio is between the minimum and the scaled maximum ratio, then include the point in the array, otherwise the point is excluded
                Dim dirMap As New CaliItem(x, (GlobalRadiation.GetValue(x) - DiffuseRadiation.GetValue(x)) * mapDirectEff)
                DirectMapped.Add(dirMap)
            End If
        Next

    End Sub

    Public Sub SetDiffuseMapped(ByVal mapDiffuseEff As Double)

        ' The shared wizard data keeps the last efficiency used, even when this object is not
        ' the wizard's own Weather.
        TasUserPeerGlobals.theApp.WzdData.MapDiffuseEff = mapDiffuseEff

        DiffuseMapped.Clear() 'Must clear the array for everytime that a new mapping efficiency is input.

        For x As Integer = 1 To 8760
            ' Keeps only hours where global is more than twice diffuse, meaning the direct
            ' part is larger than the diffuse part. Example: 500 global with 200 diffuse
            ' passes and maps to 200 * mapDiffuseEff.
            If GlobalRadiation.GetValue(x) > 2 * DiffuseRadiation.GetValue(x) Then 'If the global radiation is more than twice the diffuse radiation
                Dim diffMap As New CaliItem(x, DiffuseRadiation.GetValue(x) * mapDiffuseEff)
                DiffuseMapped.Add(diffMap)
            End If
        Next

    End Sub

    Public Sub SetSkyArrays()

        Dim t3dUser As TAS3D.T3DDocument
        DirectSky.Clear() 'Must clear the array just in case new mapping arrays have been collected.
        DiffuseSky.Clear() 'Must clear the array just in case new mapping arrays have been collected.

        ' A new GUID name on every call keeps copies from clashing in a shared directory.
        Dim calibrationT3D As String = Guid.NewGuid.ToString & ".t3d"
        Dim uncPath As String = TasUserPeerGlobals.theApp.WzdData.UNCDirectory

        ' Falls back to the local temp folder when the share is not reachable.
        If Not IO.Directory.Exists(uncPath) Then uncPath = IO.Path.GetTempPath
        Dim fullT3DPath As String = IO.Path.Combine(uncPath, calibrationT3D)

        Using s As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("TasUserPeer.calibration.t3d")
            Dim buffer As Byte() = New Byte(CInt(s.Length) - 1) {}
            s.Read(buffer, 0, buffer.Length)
            IO.File.WriteAllBytes(fullT3DPath, buffer)
        End Using

        t3dUser = AutomationHelper.CreateInstanceT3D(10, 50)
        If Not t3dUser.Open(fullT3DPath) Then Throw New Exception("Failed to open calibration T3D")

        ' t3d will only pull latitude and longitude from the t3d file that it gets, so anything that is going to these files need to have this information placed correctly
        t3dUser.Building.latitude = Latitude 'Must set the defined latitude here, otherwise the calculation time will be in local time
        t3dUser.Building.longitude = Longitude 'Must set the defined longitude here, otherwise the calculation time will be in local time
        t3dUser.Building.timeZone = TimeZone 'Must set the defined time zone here, otherwise the calculation time will be in local time
        t3dUser.Building.year = Year 'Must set the defined year here, otherwise the calculation time will be in local time

        Dim iterationValue As Integer
        iterationValue = 4

        ' Reset to opposite extremes so that the first sample sets both.
        MaxSunSkyRatio = [Double].MinValue
        MinSunSkyRatio = [Double].MaxValue

        ' Generate Direct Sky and Diffuse Sky Arrays Here
        For x As Long = 1 To 365 Step iterationValue
            t3dUser.DaylightCalculationTime(x, 12, 0)
            t3dUser.DaylightSkyCloudiness(TAS3D.DaylightSkyCloudiness.CloudinessCalibrationClearDay) 'Clearest day should be cloudiness free, good for getting lexan pt
            t3dUser.DaylightAccuracy(TAS3D.DaylightAccuracyType.DaylightAccuCalibrationRough, -1)
            t3dUser.DaylightSkyandSun(TAS3D.DaylightSunSky.DaylightSunSkyCalibrationSkyandSunRadiance)
            t3dUser.DaylightInitCalculation(1, 1, 1, 0)
            t3dUser.DaylightCalculation(0)

            Dim DirCal = t3dUser.GetCurrentGroundLux
            ' This is noon of day x as an hour of the year, so day 5 gives 108.
            Dim DirSky As New CaliItem((x - 1) * 24 + 12, DirCal)
            DirectSky.Add(DirSky)


            t3dUser.DaylightCalculationTime(x, 12, 0)
            t3dUser.DaylightSkyCloudiness(TAS3D.DaylightSkyCloudiness.CloudinessCalibrationClearDay) 'Clearest day should be cloudiness free, good for getting lexan pt
            t3dUser.DaylightAccuracy(TAS3D.DaylightAccuracyType.DaylightAccuCalibrationRough, -1)
            ' Same time and settings as above but sky only, so DirCal / DifCal is the ratio of
            ' sun-plus-sky to sky alone.
            t3dUser.DaylightSkyandSun(TAS3D.DaylightSunSky.DaylightSunSkyCalibrationSkyOnly)
            t3dUser.DaylightInitCalculation(1, 1, 1, 0)
            t3dUser.DaylightCalculation(0)

            Dim DifCal = t3dUser.GetCurrentGroundLux
            Dim DifSky As New CaliItem((x - 1) * 24 + 12, DifCal)
            DiffuseSky.Add(DifSky)

            If DirCal / DifCal > MaxSunSkyRatio Then MaxSunSkyRatio = DirCal / DifCal
            If DirCal / DifCal < MinSunSkyRatio Then MinSunSkyRatio = DirCal / DifCal
        Next

        ' The document has this file open, so it is released before the file is deleted.
        EDSL.Controls.FileAccess.ClearCOMObject(t3dUser)

        If IO.File.Exists(fullT3DPath) Then My.Computer.FileSystem.DeleteFile(fullT3DPath)
    End Sub
    Public Function getClearestDayNearestTo(ByVal day As Integer, ByVal range As Integer) As Integer
        If day < 1 Or day > 365 Then Throw New ArgumentException("The day number needs to be between 1 and 365.")
        If range <= 0 Then Throw New ArgumentException("The range cannot be less than or equal to zero.")
        If Me.CloudCover Is Nothing Then Throw New NullReferenceException("Cannot calculate the nearest clear day if the cloud cover array has not been populated.")

        Dim clearestDay As Integer = 0
        Dim lowestCount As Double = 9999

        ' VB Mod keeps the sign, so a negative start is moved back into the year. Example: day
        ' 3 with range 10 gives start -7, then 358, and end 13, so the window wraps.
        Dim start As Integer = (day - range) Mod (365)
        Dim endVal As Integer = (day + range) Mod (365)
        If start < 1 Then start += 365

        If start < endVal Then 'No progression to next year
            clearestDay = ForLoopForFindingMinimumCloudCover(start, endVal, lowestCount)
        ElseIf start > endVal Then  'Progression to next year has occured
            Dim firstPortion As Integer = 0
            Dim secondPortion As Integer = 0
            Dim firstPortionLowestCloudCover As Double = 9999
            Dim secondPortionLowestCloudCover As Double = 9999
            ' The two parts of a wrapped window are scanned apart, and on equal cloud cover
            ' the first part wins. When day + range is exactly 365, endVal is 0 and the second
            ' loop is empty.
            firstPortion = ForLoopForFindingMinimumCloudCover(start, 365, firstPortionLowestCloudCover)
            secondPortion = ForLoopForFindingMinimumCloudCover(1, endVal, secondPortionLowestCloudCover)
            If firstPortionLowestCloudCover <= secondPortionLowestCloudCover Then
                clearestDay = firstPortion
            Else
                clearestDay = secondPortion
            End If
        Else
            'the values are equal...nothing to do
        End If

        ' Zero means either no window was scanned because start equals endVal, or no sampled
        ' cloud cover fell below 9999.
        If clearestDay = 0 Then Throw New Exception("Clearest Day could not be calculated!")

        Return clearestDay

    End Function

    Private Function ForLoopForFindingMinimumCloudCover(ByVal start As Integer, endVal As Integer, ByRef lowestCloudCover As Double) As Integer
        Dim clearestDay As Integer = 0
        For n As Integer = start To endVal
            ' This takes one sample per day at index (n-1)*24+9, so day 2 reads index 33.
            Dim arrayIndex As Integer = (n - 1) * 24 + 9
            ' Strict less-than keeps the earliest day on ties. lowestCloudCover is ByRef so
            ' the caller can compare the two portions.
            If Me.CloudCover(arrayIndex) < lowestCloudCover Then
                lowestCloudCover = Me.CloudCoverArray(arrayIndex)
                clearestDay = n
            End If
        Next
        Return clearestDay

    End Function

End Class
Public Class CaliItem

    ''' <summary>
    ''' hr is an hour-of-year index, built as (day-1)*24+12 in SetSkyArrays and as the loop hour
    ''' in the mapping methods. New items start included.
    ''' </summary>
    Public Sub New(ByVal hr As Integer, ByVal lux As Single)
        hourField = hr
        luxValueField = lux
        isIncludedField = True
    End Sub
    Private luxValueField As Single
    Private hourField As Integer
    Private isIncludedField As Boolean
    Public ReadOnly Property luxValue As Single
        Get
            Return luxValueField
        End Get
    End Property

    Public ReadOnly Property Hour As Integer
        Get
            Return hourField
        End Get
    End Property

    Public Property IsIncluded As Boolean
        Get
            Return isIncludedField
        End Get
        Set(ByVal value As Boolean)
            isIncludedField = value
        End Set
    End Property

End Class
