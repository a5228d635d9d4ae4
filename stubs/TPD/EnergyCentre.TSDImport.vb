' Stand-in for the host's TPD type library: the energy centre (plant rooms and the results sets used).
Partial Public Class EnergyCentre
    ''' <summary>Imports a results file into a new results set, as the host does when a plug-in hands it a window:
    ''' one zone load per zone of the results (name, GUID, floor area), with volume and surfaces from the building
    ''' the results name, and a design condition per design day of the building; then posts the host's "results imported" message (1126, stage 7) to that window.</summary>
    Public Function AddTSDData(tsdPath As String, messageWindow As Integer) As TSDData
        Dim tsd As Object = Activator.CreateInstance(Global.System.Type.GetType("TSD.TSDDocument, TSD", True))
        tsd.openReadOnly(tsdPath)
        Dim tbdPath As String = tsd.SimulationData.buildingPath
        Dim data As TSDData = AddTSDData(tsdPath, tbdPath)
        Dim tbd As Object = Activator.CreateInstance(Global.System.Type.GetType("TBD.TBDDocument, TBD", True))
        tbd.openReadOnly(tbdPath)
        Dim results As Object = tsd.SimulationData.GetBuildingData()
        Dim i As Integer = 1
        While results.GetZoneData(i) IsNot Nothing
            Dim zoneData As Object = results.GetZoneData(i)
            Dim load As ZoneLoad = data.AddZoneLoad(zoneData.name, zoneData.zoneGUID)
            load.FloorArea = zoneData.floorArea
            Dim zone As Object = tbd.Building.FindZoneNoCreate(zoneData.zoneGUID)
            If zone IsNot Nothing Then
                load.Volume = zone.volume
                load.SetResultsData(ZoneLoad.OccupiedHoursSeries, OccupiedHours(tbd.Building, zone))
                Dim j As Integer = 0
                While zone.GetSurface(j) IsNot Nothing
                    Dim surface As Object = zone.GetSurface(j)
                    Dim surfaceLoad As SurfaceLoad = load.AddSurface(surface.number, surface.area)
                    surfaceLoad.OutputSpec = 1
                    If surface.buildingElement IsNot Nothing Then surfaceLoad.BEName = surface.buildingElement.name
                    j += 1
                End While
            End If
            i += 1
        End While
        ' the building's design days become the document's design conditions (once per name and kind)
        For Each kind In {tpdDesignConditionType.tpdHeatingDesignDay, tpdDesignConditionType.tpdCoolingDesignDay}
            Dim d As Integer = 0
            Dim day As Object = If(kind = tpdDesignConditionType.tpdHeatingDesignDay, tbd.Building.GetHeatingDesignDay(d), tbd.Building.GetCoolingDesignDay(d))
            While day IsNot Nothing
                Dim dayName As String = day.name
                If Not Children.OfType(Of DesignConditionLoad)().Any(Function(c) c.Name = dayName AndAlso c.Type = kind) Then
                    Dim condition As DesignConditionLoad = AddDesignCondition()
                    condition.Name = dayName
                    condition.Type = kind
                    condition.EndHour = 23
                End If
                d += 1
                day = If(kind = tpdDesignConditionType.tpdHeatingDesignDay, tbd.Building.GetHeatingDesignDay(d), tbd.Building.GetCoolingDesignDay(d))
            End While
        Next
        tsd.close()
        tbd.close()
        ' the host posts to the plug-in's window; a window of this process gets it through its own message queue
        Dim target As Global.System.Windows.Forms.Control = HostWindow.ControlOf(messageWindow, 1126, 7)
        If target IsNot Nothing Then
            Dim m As Global.System.Windows.Forms.Message = Global.System.Windows.Forms.Message.Create(target.Handle, 1126, New IntPtr(7), IntPtr.Zero)
            target.BeginInvoke(New Global.System.Windows.Forms.MethodInvoker(Sub() target.WindowTarget.OnMessage(m)))
        End If
        Return data
    End Function

    ''' <summary>1 in the hours of the year (hour 1 first) in which an internal condition of the zone that applies on the
    ''' calendar's day type has occupants (its occupancy sensible gain profile above 0), else 0.</summary>
    Private Shared Function OccupiedHours(building As Object, zone As Object) As Single()
        Dim hours(8759) As Single
        Dim calendar As Object = building.GetCalendar()
        Dim dayTypes As New List(Of Object)
        For d = 1 To 365
            dayTypes.Add(calendar.days(d).dayType)
        Next
        Dim i As Integer = 0
        While zone.GetIC(i) IsNot Nothing
            Dim ic As Object = zone.GetIC(i)
            Dim applies As New List(Of Object)
            While ic.GetDayType(applies.Count) IsNot Nothing
                applies.Add(ic.GetDayType(applies.Count))
            End While
            Dim occupancy As Object = ic.GetInternalGain().GetProfile(10)
            Dim kind As Integer = CInt(occupancy.type)
            Dim factor As Single = occupancy.factor
            Dim value As Single = occupancy.value
            Dim values As Array = occupancy.GetYearlyValues()
            For d = 1 To 365
                If applies.Contains(dayTypes(d - 1)) Then
                    For h = 1 To 24
                        Dim v As Single
                        Select Case kind
                            Case 0 ' no profile
                                v = 0
                            Case 2 ' 24 hourly values
                                v = CSng(values.GetValue(h))
                            Case 3 ' 8760 values
                                v = CSng(values.GetValue((d - 1) * 24 + h))
                            Case Else
                                v = value
                        End Select
                        If v * factor > 0 Then hours((d - 1) * 24 + h - 1) = 1
                    Next
                End If
            Next
            i += 1
        End While
        Return hours
    End Function
End Class
