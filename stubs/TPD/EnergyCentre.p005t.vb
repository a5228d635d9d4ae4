' Stand-in for the host's TPD type library: the energy centre's import of a results set (TSD) with progress to a window (for 005).
Partial Public Class EnergyCentre
    ''' <summary>Reads the results file (the TSD stand-in's XML: building path, zones, design days) into a new results set, then posts
    ''' message 1126 with wParam 7 (import done) to the window hwnd, as the host does after each TSD import.</summary>
    Public Function AddTSDData(tsdPath As String, hwnd As Integer) As TSDData
        Dim tsd = XDocument.Load(tsdPath).Root
        Dim data = AddTSDData(tsdPath, CStr(tsd.Attribute("buildingPath")))
        For Each z In tsd.Element("BuildingData").Elements("ZoneData")
            Dim load = data.AddZoneLoad(CStr(z.Attribute("name")), CStr(z.Attribute("zoneGUID")))
            load.FloorArea = Val(CStr(z.Attribute("floorArea")))
            load.Volume = Val(If(CStr(z.Attribute("volume")), "0"))
        Next
        ' the design days simulated become the document's design conditions (hours 0 to 23)
        For Each d In tsd.Elements().Where(Function(x) x.Name.LocalName = "HeatingDesignData" OrElse x.Name.LocalName = "CoolingDesignData")
            Dim condition = AddDesignCondition()
            condition.Name = CStr(d.Attribute("name"))
            condition.Type = If(d.Name.LocalName = "HeatingDesignData", tpdDesignConditionType.tpdDCLTypeDesignDayHeating, tpdDesignConditionType.tpdDCLTypeDesignDayCooling)
            condition.EndHour = 23
        Next
        Dim target = Global.System.Windows.Forms.Control.FromHandle(New IntPtr(hwnd))
        If target IsNot Nothing Then
            target.BeginInvoke(New Action(Sub()
                                              Dim m = Global.System.Windows.Forms.Message.Create(target.Handle, 1126, New IntPtr(7), IntPtr.Zero)
                                              target.WindowTarget.OnMessage(m)
                                          End Sub))
        End If
        Return data
    End Function
End Class
