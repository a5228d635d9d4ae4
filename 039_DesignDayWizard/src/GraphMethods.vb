''' <summary>
''' Fills a ProEssentials graph control with one day's hourly weather and redraws it. Global and
''' diffuse radiation go against the left Y axis, and dry-bulb temperature goes against the right Y
''' axis. Before each value is stored, a TasUnit converter turns it from SI into a display value.
''' All titles and labels come from resource strings.
''' </summary>
Public Module GraphMethods
    ''' <summary>
    ''' Hours 1 to 24 are read from selectedDay's arrays, so each array must accept index 24. They
    ''' are written to zero-based points 0 to 23.
    ''' </summary>
    Public Sub createGraph(ByRef PegoWeather As Gigasoft.ProEssentials.Pego, selectedDay As WeatherDayForGraphs, graphTitle As String)
        Dim UtilTemp = New TasConv.TasUnit()
        Dim UtilRad = New TasConv.TasUnit()

        ' Each converter turns a value passed to SetSIVal into its own display unit. GetUnitString
        ' gives the unit text that is used in the labels.
        UtilTemp.Init(0, UnitTypes.Temparature)
        UtilRad.Init(0, UnitTypes.Radiation)

        PegoWeather.PeString.MainTitle = RM.GetString("pnlCDDWeather_GraphTitle") & " " & graphTitle
        PegoWeather.PeString.SubTitle = ""

        ' The subset order is fixed: 0 is global radiation, 1 is diffuse radiation and 2 is dry
        ' bulb. The right-axis setting below depends on dry bulb being last.
        PegoWeather.PeData.Subsets = 3
        PegoWeather.PeData.Points = 24

        For i = 1 To 24 Step 1
            ' Each converter is reused for every reading, so every SetSIVal must come straight
            ' before its own GetDisplayVal.
            UtilRad.SetSIVal(selectedDay.GlobalRadiation(i))
            PegoWeather.PeData.Y(0, i - 1) = UtilRad.GetDisplayVal
            UtilRad.SetSIVal(selectedDay.DiffuseRadiation(i))
            PegoWeather.PeData.Y(1, i - 1) = UtilRad.GetDisplayVal
            UtilTemp.SetSIVal(selectedDay.DryBulb(i))
            PegoWeather.PeData.Y(2, i - 1) = UtilTemp.GetDisplayVal
            ' For example, hour 1 becomes point 0 with the label "1".
            PegoWeather.PeString.PointLabels(i - 1) = i
        Next
        PegoWeather.PeString.SubsetLabels(0) = Misc.FmtStr("pnlCDDWeather_Graph_GlobalRad", UtilRad.GetUnitString.ToString)
        PegoWeather.PeString.SubsetLabels(1) = Misc.FmtStr("pnlCDDWeather_Graph_DiffuseRad", UtilRad.GetUnitString.ToString)
        PegoWeather.PeString.SubsetLabels(2) = Misc.FmtStr("pnlCDDWeather_Graph_DBT", UtilTemp.GetUnitString.ToString)


        PegoWeather.PeString.XAxisLabel = RM.GetString("pnlCDDWeather_Graph_Hour")
        PegoWeather.PeString.YAxisLabel = Misc.FmtStr("pnlCDDWeather_Graph_Radiation", UtilRad.GetUnitString.ToString)
        ' One comparison subset moves the last subset, dry bulb, onto the right Y axis. That is
        ' why the right axis carries the temperature unit.
        PegoWeather.PePlot.RYAxisComparisonSubsets = 1
        PegoWeather.PeString.RYAxisLabel = Misc.FmtStr("pnlCDDWeahter_Graph_Temp", UtilTemp.GetUnitString.ToString)

        PegoWeather.PePlot.MethodII = Gigasoft.ProEssentials.Enums.GraphPlottingMethodII.PointsPlusLine
        PegoWeather.PeColor.BitmapGradientMode = False
        PegoWeather.PeColor.QuickStyle = Gigasoft.ProEssentials.Enums.QuickStyle.LightShadow

        PegoWeather.PeTable.Show = Gigasoft.ProEssentials.Enums.GraphPlusTable.Both

        PegoWeather.PeData.Precision = Gigasoft.ProEssentials.Enums.DataPrecision.OneDecimal
        PegoWeather.PeFont.Label.Bold = True
        PegoWeather.PePlot.Method = Gigasoft.ProEssentials.Enums.GraphPlottingMethod.Area
        PegoWeather.PeFont.FontSize = Gigasoft.ProEssentials.Enums.FontSize.Medium
        PegoWeather.PeUserInterface.HotSpot.Data = False
        PegoWeather.PeLegend.Location = Gigasoft.ProEssentials.Enums.LegendLocation.Bottom
        PegoWeather.PePlot.Option.BarGlassEffect = True
        PegoWeather.PePlot.Option.GradientBars = Gigasoft.ProEssentials.Enums.GradientBars.Precious
        PegoWeather.PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None
        ' Any Y value equal to -9999 is treated as missing and is not plotted.
        PegoWeather.PeData.NullDataValue = -9999
        PegoWeather.PeConfigure.RenderEngine = Gigasoft.ProEssentials.Enums.RenderEngine.Gdi
        PegoWeather.PeConfigure.AntiAliasGraphics = True
        PegoWeather.PeConfigure.AntiAliasText = True

        PegoWeather.PeUserInterface.Menu.PlotMethod = Gigasoft.ProEssentials.Enums.MenuControl.Hide
        PegoWeather.PeUserInterface.Menu.BorderType = Gigasoft.ProEssentials.Enums.MenuControl.Hide
        PegoWeather.PeUserInterface.Menu.DataShadow = Gigasoft.ProEssentials.Enums.MenuControl.Hide
        PegoWeather.PeUserInterface.Menu.CustomizeDialog = Gigasoft.ProEssentials.Enums.MenuControl.Hide

        ' This call comes after every property is set, so the control rebuilds its image from the
        ' final settings. Refresh then repaints it.
        PegoWeather.PeFunction.ReinitializeResetImage()
        PegoWeather.Refresh()

    End Sub
End Module
