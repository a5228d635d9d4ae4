' Stand-in for the host's TAS3D 3D model library: the rest of T3DDocument as 041 uses it: the licence call, the
' daylight calculation (no physics: plain ground lux from the sky settings and a plain grid of points per included
' zone, lux = 2 % of ground lux), its stored results and CBDM calculations, kept with the model.
Imports System.Globalization
Imports System.Linq
Imports System.Xml.Linq

Partial Public Class T3DDocument
    Implements ITAS3D

    Private Const PlainDaylightFactor As Double = 0.02
    Private ReadOnly excludedZones As New HashSet(Of Zone)
    Private ReadOnly zoneGroundLux As New Dictionary(Of Zone, Double)
    Private ReadOnly zoneLux As New Dictionary(Of Zone, Double(,))
    Private cbdmData As WrCBDM_Data
    Private ReadOnly groups As New List(Of WrLW_GroupCalculation)
    Private calcDay As Integer = 1, calcHour As Integer = 12, calcMinutes As Integer
    Private calcCloudiness As Global.TAS3D.DaylightSkyCloudiness = Global.TAS3D.DaylightSkyCloudiness.t3dOvercast
    Private calcSunSky As Global.TAS3D.DaylightSunSky = Global.TAS3D.DaylightSunSky.t3dSkyOnly
    Private gridSize As Single = 0.5F, gridMargin As Single = 0.5F, gridHeight As Single = 0.85F
    Private currentGroundLux As Double

    Private ReadOnly Property ITAS3D_Building As Building Implements ITAS3D.Building
        Get
            Return buildingField
        End Get
    End Property

    ''' <summary>The host's licence call: the stand-in has no licence to give and always refuses.</summary>
    Public Function SetProcessIdle(key As String) As Boolean
        Return False
    End Function

    ''' <summary>Starts a new calculation: every zone included again.</summary>
    Public Function DaylightInitCalculation(a As Integer, b As Integer, c As Integer, d As Integer) As Boolean
        excludedZones.Clear()
        Return buildingField IsNot Nothing
    End Function

    Public Sub DaylightCalculationTime(day As Integer, hour As Integer, minutes As Integer)
        calcDay = day : calcHour = hour : calcMinutes = minutes
    End Sub

    Public Sub DaylightSkyCloudiness(cloudiness As Global.TAS3D.DaylightSkyCloudiness)
        calcCloudiness = cloudiness
    End Sub

    Public Sub DaylightSkyandSun(sunSky As Global.TAS3D.DaylightSunSky)
        calcSunSky = sunSky
    End Sub

    Public Sub DaylightSkyType(skyType As Global.TAS3D.DaylightSkyType)
    End Sub

    Public Sub DaylightAccuracy(accuracy As Global.TAS3D.DaylightAccuracyType, value As Integer)
    End Sub

    Public Sub DaylightGrid(size As Single, margin As Single, height As Single, buildingAngle As Boolean)
        gridSize = size : gridMargin = margin : gridHeight = height
    End Sub

    ''' <summary>include 0 leaves the zone out of the calculation.</summary>
    Public Sub DaylightIncludeZone(zone As Zone, include As Integer)
        If include = 0 Then excludedZones.Add(zone) Else excludedZones.Remove(zone)
    End Sub

    ''' <summary>
    ''' Works out the ground lux of the set time and sky, and a grid of points (x, y, z, lux) for each included
    ''' zone; then reports completion to the message window whose handle is given (0: none).
    ''' </summary>
    Public Function DaylightCalculation(hwnd As Integer) As Boolean
        Dim season As Double = 0.5 * (1 - Math.Cos(2 * Math.PI * (calcDay - 355) / 365.0))
        Dim daylight As Double = Math.Max(0, Math.Sin(Math.PI * (calcHour + calcMinutes / 60.0 - 6) / 12.0))
        Dim withSun As Boolean = calcSunSky <> Global.TAS3D.DaylightSunSky.t3dSkyOnly AndAlso calcCloudiness <> Global.TAS3D.DaylightSkyCloudiness.t3dOvercast
        currentGroundLux = ((5000 + 15000 * season) + If(withSun, 10000 + 40000 * season, 0)) * daylight
        For Each z In buildingField.Zones
            If excludedZones.Contains(z) Then Continue For
            Dim pts = GridPoints(z)
            Dim lux(pts.Count - 1, 3) As Double
            For i = 0 To pts.Count - 1
                lux(i, 0) = pts(i)(0) : lux(i, 1) = pts(i)(1) : lux(i, 2) = pts(i)(2)
                lux(i, 3) = currentGroundLux * PlainDaylightFactor
            Next
            zoneGroundLux(z) = currentGroundLux
            zoneLux(z) = lux
        Next
        If hwnd <> 0 Then PostProgress(hwnd, 100, 100)
        Return True
    End Function

    ' Points at working-plane height over the zone's plan extent, gridSize apart and gridMargin in from its edge.
    Private Function GridPoints(z As Zone) As List(Of Double())
        Dim all = z.Faces.SelectMany(Function(f) f.Points).ToList()
        If all.Count = 0 Then Return New List(Of Double()) From {New Double() {0, 0, gridHeight}}
        Dim x0 = all.Min(Function(p) p(0)) + gridMargin, x1 = all.Max(Function(p) p(0)) - gridMargin
        Dim y0 = all.Min(Function(p) p(1)) + gridMargin, y1 = all.Max(Function(p) p(1)) - gridMargin
        Dim zPlane = all.Min(Function(p) p(2)) + gridHeight
        If x1 < x0 Then x0 = (x0 + x1) / 2 : x1 = x0
        If y1 < y0 Then y0 = (y0 + y1) / 2 : y1 = y0
        Dim pts As New List(Of Double())
        Dim stepSize = Math.Max(gridSize, 0.01)
        For x = x0 To x1 + 0.000001 Step stepSize
            For y = y0 To y1 + 0.000001 Step stepSize
                pts.Add(New Double() {x, y, zPlane})
            Next
        Next
        Return pts
    End Function

    ' The managed equivalent of posting the window message: hands it to the controls library's message window
    ' that owns the handle, when the program has one.
    Private Shared Sub PostProgress(hwnd As Integer, wParam As Integer, lParam As Integer)
        Dim interceptor As Type = AppDomain.CurrentDomain.GetAssemblies().
            Select(Function(a) a.GetType("EDSL.Controls.WinMessageInterceptor", False)).FirstOrDefault(Function(t) t IsNot Nothing)
        If interceptor Is Nothing Then Return
        interceptor.GetMethod("Send").Invoke(Nothing, New Object() {New IntPtr(hwnd), &H401, New IntPtr(wParam), New IntPtr(lParam)})
    End Sub

    ''' <summary>The results stay with the model (they are written when it is saved).</summary>
    Public Function DaylightSaveCalculation(mode As Integer) As Boolean
        Return True
    End Function

    ''' <summary>The ground lux of the last calculation.</summary>
    Public Function GetCurrentGroundLux() As Double
        Return currentGroundLux
    End Function

    ''' <summary>The ground lux stored for the zone; 0 when it has no results.</summary>
    Public Function GetGroundLux(zone As Zone) As Double
        Dim v As Double
        zoneGroundLux.TryGetValue(zone, v)
        Return v
    End Function

    ''' <summary>The zone's points, one row each: x, y, z, lux (no rows when it has no results).</summary>
    Public Function GetLuxResults(zone As Zone) As Double(,)
        Dim v As Double(,) = Nothing
        If zoneLux.TryGetValue(zone, v) Then Return v
        Return New Double(-1, 3) {}
    End Function

    Public Function GetCurrentLuxResults(zone As Zone) As Double(,)
        Return GetLuxResults(zone)
    End Function

    Public Sub SetLuxResults(zone As Zone, unused As Object, lux As Double(,), groundLux As Double)
        zoneLux(zone) = lux
        zoneGroundLux(zone) = groundLux
    End Sub

    ''' <summary>The CBDM store: index -1 makes it when absent; another index gives Nothing when there is none.</summary>
    Public Function GetCBDMData(index As Integer) As WrCBDM_Data Implements ITAS3D.GetCBDMData
        If cbdmData Is Nothing AndAlso index = -1 Then cbdmData = New WrCBDM_Data
        Return cbdmData
    End Function

    Public Function AddDaylightCalculation() As WrLW_Calculation
        Return New WrLW_Calculation
    End Function

    Public Function AddDaylightCalculationGroup() As WrLW_GroupCalculation
        Dim g As New WrLW_GroupCalculation
        groups.Add(g)
        Return g
    End Function

    ''' <summary>The group at index (from 1); Nothing past the last.</summary>
    Public Function GetDaylightCalculationGroup(index As Integer) As ILW_GroupCalculation Implements ITAS3D.GetDaylightCalculationGroup
        If index < 1 OrElse index > groups.Count Then Return Nothing
        Return groups(index - 1)
    End Function

    ''' <summary>Export into the TBD at tbdPath with day and zone-group options; the options are taken as given and the whole model is written.</summary>
    Public Function ExportNew(p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, p5 As Integer, p6 As Integer, tbdPath As String, p8 As Integer, p9 As Integer, p10 As Integer) As Boolean
        Return Export(p1, p2, p3, p4, p5, p6, tbdPath, p8)
    End Function

    ' Writes the site, zone GUIDs, daylight results and CBDM calculations into the model's XML.
    Friend Sub SaveExtras(x As XElement)
        Dim c = CultureInfo.InvariantCulture
        Dim b = buildingField
        x.Add(New XAttribute("latitude", b.latitude.ToString("R", c)), New XAttribute("longitude", b.longitude.ToString("R", c)),
              New XAttribute("timeZone", b.timeZone.ToString("R", c)), New XAttribute("year", b.year))
        Dim zoneXml = x.Elements("Zone").ToList()
        For i = 0 To b.Zones.Count - 1
            Dim z = b.Zones(i)
            zoneXml(i).Add(New XAttribute("GUID", z.GUID))
            If zoneLux.ContainsKey(z) Then
                zoneXml(i).Add(New XElement("DaylightResult", New XAttribute("groundLux", zoneGroundLux(z).ToString("R", c)), Table(zoneLux(z))))
            End If
        Next
        If cbdmData IsNot Nothing Then
            For Each calc In cbdmData.Calcs
                Dim ce As New XElement("CBDMCalc", New XAttribute("name", calc.name), New XAttribute("description", calc.description),
                    New XAttribute("weatherFileName", calc.weatherFileName), New XAttribute("timeStamp", calc.timeStamp),
                    New XAttribute("acceptableLuxLevel", calc.acceptableLuxLevel.ToString("R", c)), New XAttribute("targetLuxLevel", calc.targetLuxLevel.ToString("R", c)),
                    New XAttribute("excessiveLuxLevel", calc.excessiveLuxLevel.ToString("R", c)), New XAttribute("gridSize", calc.gridSize.ToString("R", c)),
                    New XAttribute("areaMargin", calc.areaMargin.ToString("R", c)), New XAttribute("workingPlaneHeight", calc.workingPlaneHeight.ToString("R", c)),
                    New XAttribute("accuracy", calc.accuracy))
                For Each r In calc.Results
                    ce.Add(New XElement("Result", New XAttribute("zone", r.Key), Table(r.Value)))
                Next
                x.Add(ce)
            Next
        End If
    End Sub

    Friend Sub LoadExtras(x As XElement, b As Building)
        Dim c = CultureInfo.InvariantCulture
        If x.Attribute("latitude") IsNot Nothing Then
            b.latitude = Single.Parse(CStr(x.Attribute("latitude")), c) : b.longitude = Single.Parse(CStr(x.Attribute("longitude")), c)
            b.timeZone = Single.Parse(CStr(x.Attribute("timeZone")), c) : b.year = CInt(x.Attribute("year"))
        End If
        Dim zoneXml = x.Elements("Zone").ToList()
        For i = 0 To zoneXml.Count - 1
            If zoneXml(i).Attribute("GUID") IsNot Nothing Then b.Zones(i).GUID = CStr(zoneXml(i).Attribute("GUID"))
            Dim r = zoneXml(i).Element("DaylightResult")
            If r IsNot Nothing Then
                zoneGroundLux(b.Zones(i)) = Double.Parse(CStr(r.Attribute("groundLux")), c)
                zoneLux(b.Zones(i)) = ReadTable(r)
            End If
        Next
        cbdmData = Nothing
        For Each ce In x.Elements("CBDMCalc")
            Dim calc = GetCBDMData(-1).AddCBDM_Calc()
            calc.name = CStr(ce.Attribute("name")) : calc.description = CStr(ce.Attribute("description"))
            calc.weatherFileName = CStr(ce.Attribute("weatherFileName")) : calc.timeStamp = CStr(ce.Attribute("timeStamp"))
            calc.acceptableLuxLevel = Double.Parse(CStr(ce.Attribute("acceptableLuxLevel")), c)
            calc.targetLuxLevel = Double.Parse(CStr(ce.Attribute("targetLuxLevel")), c)
            calc.excessiveLuxLevel = Double.Parse(CStr(ce.Attribute("excessiveLuxLevel")), c)
            calc.gridSize = Single.Parse(CStr(ce.Attribute("gridSize")), c) : calc.areaMargin = Single.Parse(CStr(ce.Attribute("areaMargin")), c)
            calc.workingPlaneHeight = Single.Parse(CStr(ce.Attribute("workingPlaneHeight")), c) : calc.accuracy = CInt(ce.Attribute("accuracy"))
            For Each re In ce.Elements("Result")
                calc.Results(CStr(re.Attribute("zone"))) = ReadTable(re)
            Next
        Next
    End Sub

    ' A table as attributes: rows, columns and the values row by row.
    Private Shared Function Table(values As Double(,)) As Object()
        Dim c = CultureInfo.InvariantCulture
        Dim flat As New List(Of String)
        For i = 0 To values.GetUpperBound(0)
            For j = 0 To values.GetUpperBound(1)
                flat.Add(values(i, j).ToString("R", c))
            Next
        Next
        Return {New XAttribute("rows", values.GetLength(0)), New XAttribute("columns", values.GetLength(1)), New XAttribute("values", String.Join(" ", flat))}
    End Function

    Private Shared Function ReadTable(e As XElement) As Double(,)
        Dim rows = CInt(e.Attribute("rows")), cols = CInt(e.Attribute("columns"))
        Dim flat = CStr(e.Attribute("values")).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim t(rows - 1, cols - 1) As Double
        For k = 0 To flat.Length - 1
            t(k \ cols, k Mod cols) = Double.Parse(flat(k), CultureInfo.InvariantCulture)
        Next
        Return t
    End Function
End Class
