''' <summary>
''' Shows the exchanger list in a grid bound to thisExchList and shades each row's check-box columns
''' by the regulation version chosen in that row. Load picks the unit system, fills the method,
''' version and climate-zone choices, binds the grid and translates the headers and tooltips, then
''' sets myPanelLoaded. After that, a cell edit re-shades its row, added rows re-shade every row,
''' and a climate-zone change is pushed to every exchanger before all rows are re-shaded. RefreshRow
''' holds the shading rules and RefreshAllRows runs it over each row.
''' </summary>
Public Class pnlExch

    ''' <summary>
    ''' Stays False until the end of the Load handler, so that cell changes raised while the grid is
    ''' first bound skip RefreshRow.
    ''' </summary>
    Private myPanelLoaded As Boolean = False

    Public ReadOnly Property PanelLoaded() As Boolean
        Get
            Return myPanelLoaded
        End Get
    End Property

    ''' <summary>
    ''' Builds the grid and combo contents before binding, then translates the labels; myPanelLoaded
    ''' is set only as the last step.
    ''' </summary>
    Private Sub pnlExch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try
            ' If the converter cannot be created or queried, the exception is swallowed and
            ' myUnitsSystem keeps whatever value it already held, which then selects the header
            ' units below.
            Dim thisTasConv As New TasConv.TasConverter
            myUnitsSystem = thisTasConv.GetGeneralSystem
        Catch ex As Exception

        End Try

        ' Only the columns set up for the grid are shown; the bound clsExchangerInfo properties do
        ' not add columns of their own.
        dataGridExch.AutoGenerateColumns = False

        'Fill ExchangerMethod combo box cell
        Dim thisMethodInd As Integer
        ' Method indices 0 to 3 become display strings, so the combo cell only accepts bound
        ' values that match one of these four labels.
        For thisMethodInd = 0 To 3
            columnMethod.Items.Add(EnumToStringExchangerMethod(thisMethodInd))
        Next

        ' Regs version
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected))
        ' The version labels added here are the same strings RefreshRow compares against column 2,
        ' so a label produced differently would fall through to its Case Else.
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2007))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2010))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2013))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2016))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2019))
        columnRegsVersion.Items.Add(EnumToStringNPORegsVersion(NPORegsVersion.v2022))

        ' ClimateZone combo items
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.NoneSelected))
        ' The climate zone is one setting for the whole list, so it lives in a single combo box
        ' outside the grid rather than in a column.
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z0))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z1A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z1B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z2A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z2B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z3A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z3B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z3C))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z4A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z4B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z4C))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z5A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z5B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z5C))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z6A))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z6B))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z7))
        comboClimate.Items.Add(EnumToStringClimateZone(NPOClimateZone.z8))

        ' With a missing or empty list the grid stays unbound and the climate box keeps no
        ' selection.
        If (Not thisExchList Is Nothing) Then
            If (thisExchList.Count > 0) Then
                ' climate zone box set by first item
                comboClimate.Text = EnumToStringClimateZone(thisExchList.Item(0).ClimateZone)
                dataGridExch.DataSource = thisExchList

                Dim thisExch As clsExchangerInfo
                ' Each exchanger is passed to CheckEnableBaselineHR once after binding.
                For Each thisExch In thisExchList
                    CheckEnableBaselineHR(thisExch)
                Next

            End If

        End If

        ' translations
        Me.Text = FmtStr("LBL_NPOAirsideEfficiencyTool") & " - " & FmtStr("LBL_Exchangers")

        columnSystemName.HeaderText = FmtStr("LBL_SystemName")
        columnMethod.HeaderText = FmtStr("LBL_CalculationMethod")
        columnRegsVersion.HeaderText = FmtStr("LBL_NPOVersion")
        ' A value of 1 picks the CFM and Fahrenheit headers; any other value, including 0, picks
        ' the L/s and Celsius ones.
        If (myUnitsSystem = 1) Then
            columnDAF.HeaderText = FmtStr("LBL_DesignAirFlowRateCFM")
            columnFAR.HeaderText = FmtStr("LBL_FreshAirRateCFM")
            columnHeating60F.HeaderText = FmtStr("LBL_HeatingToAtLeastF")
        Else
            columnDAF.HeaderText = FmtStr("LBL_DesignAirFlowRateLS")
            columnFAR.HeaderText = FmtStr("LBL_FreshAirRateLS")
            columnHeating60F.HeaderText = FmtStr("LBL_HeatingToAtLeastC")
        End If
        columnCooling.HeaderText = FmtStr("LBL_Cooling")
        columnToxicExhaust.HeaderText = FmtStr("LBL_ToxicExhaust")
        columnGreasyKitchen.HeaderText = FmtStr("LBL_GreasyKitchen")
        columnLab.HeaderText = FmtStr("LBL_Laboratory")
        columnProposedHR.HeaderText = FmtStr("LBL_ProposedExchangers")
        column8000.HeaderText = FmtStr("LBL_8000Hours")
        columnSiteHeating60.HeaderText = FmtStr("LBL_SiteHeating60")
        columnDehumInSeries.HeaderText = FmtStr("LBL_DehumSeries")
        columnWeeklyHrs20.HeaderText = FmtStr("LBL_FreshAir20")
        columnEnableHR.HeaderText = FmtStr("LBL_EnableBLExch")

        labelClimateZone.Text = FmtStr("LBL_ClimateZone")

        ' tooltips
        columnToxicExhaust.ToolTipText = FmtStr("STR_Toxic")
        columnGreasyKitchen.ToolTipText = FmtStr("STR_Greasy")
        columnProposedHR.ToolTipText = FmtStr("STR_ProposedHR")
        column8000.ToolTipText = FmtStr("STR_8000")
        columnSiteHeating60.ToolTipText = FmtStr("STR_SiteHeating")
        columnDehumInSeries.ToolTipText = FmtStr("STR_SeriesDehum")
        columnWeeklyHrs20.ToolTipText = FmtStr("STR_FreshAir20")
        ' The four translated strings are joined with CR/LF so the tooltip shows as separate
        ' lines.
        columnEnableHR.ToolTipText = FmtStr("STR_BLHR") & vbCrLf & FmtStr("LBL_HRRef2007") & vbCrLf & FmtStr("LBL_HRRef201013") & vbCrLf & FmtStr("STR_EffWillOnlyBe")

        ' Set last so that later cell edits re-shade their row through CellValueChanged.
        myPanelLoaded = True

    End Sub

    ''' <summary>
    ''' When thisExchList is Nothing, no exchangers are updated and only the rows are refreshed.
    ''' </summary>
    Private Sub comboClimate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboClimate.SelectedIndexChanged

        ' The combo text is turned back into the zone value; an empty or unmatched text goes to
        ' StringToEnumClimateZone as it stands.
        Dim newClimateZone As Integer = StringToEnumClimateZone(comboClimate.Text)

        ' apply new climate zone to all exchangers in list
        If (Not thisExchList Is Nothing) Then
            For Each thisExch As clsExchangerInfo In thisExchList
                ' Every exchanger gets the same zone through SetClimateZoneCalm, which keeps them
                ' in line with the single box.
                thisExch.SetClimateZoneCalm(newClimateZone)
            Next
        End If

        ' Re-shades all rows before the grid is repainted, so the new colours appear with the
        ' refresh.
        RefreshAllRows()

        ' Updates the list that is bound to grid view. 
        dataGridExch.Refresh()
    End Sub

    Private Sub dataGridExch_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataGridExch.CellValueChanged
        ' Edits raised before Load finishes are ignored; afterwards only the edited row is
        ' re-shaded.
        If (Me.PanelLoaded) Then RefreshRow(e.RowIndex)
    End Sub


    ''' <summary>
    ''' Not guarded by PanelLoaded, so rows added while binding in Load are shaded at once.
    ''' </summary>
    Private Sub dataGridExch_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dataGridExch.RowsAdded
        RefreshAllRows()
    End Sub

    ''' <summary>
    ''' Columns 5 to 14 must be check-box cells, since the DirectCast throws for any other cell
    ''' type. Each call first whitens all ten cells and then greys the ones the row's version lacks.
    ''' For example, a v2013 row ends with only column 7 grey and columns 5, 6 and 8 to 14 white.
    ''' </summary>
    Public Sub RefreshRow(ByVal RowIndex As Integer)
        ' reset all cells to white
        For iCol = 5 To 14
            DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(iCol), DataGridViewCheckBoxCell).Style.BackColor = Color.White
        Next

        ' Column 2 holds the version label text, and each Case compares it with the string built
        ' from the enum.
        Select Case dataGridExch.Rows.Item(RowIndex).Cells(2).Value

            Case EnumToStringNPORegsVersion(NPORegsVersion.NoneSelected)
                ' if regsversion hasn't been chosen, gray out everything
                For iCol = 5 To 14
                    DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(iCol), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                Next


            ' For v2007, columns 12 to 14 are greyed.
            Case EnumToStringNPORegsVersion(NPORegsVersion.v2007)
                ' hasn't got hr, stipulated hours columns
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(12), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(13), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(14), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray


            ' For v2010, columns 7 and 14 are greyed.
            Case EnumToStringNPORegsVersion(NPORegsVersion.v2010)
                ' hasn't got stipulated hours
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(14), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(7), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray

            Case EnumToStringNPORegsVersion(NPORegsVersion.v2013)
                'hasn't got site heating range (60paf)
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(7), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray

            ' v2016 and v2019 share one rule that greys columns 7, 10, 12, 13 and 14.
            Case EnumToStringNPORegsVersion(NPORegsVersion.v2016), EnumToStringNPORegsVersion(NPORegsVersion.v2019)
                ' hasn't got dehum, HR in series
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(7), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(10), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                ' .or. stipulated hours columns
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(12), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(13), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(14), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray

            ' For v2022, columns 7, 12, 13 and 14 are greyed, the same set as v2016 without column
            ' 10.
            Case EnumToStringNPORegsVersion(NPORegsVersion.v2022)
                ' hasn't got site heating range (60paf)
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(7), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(12), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(13), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
                DirectCast(dataGridExch.Rows.Item(RowIndex).Cells(14), DataGridViewCheckBoxCell).Style.BackColor = Color.LightGray
            ' Text matching none of the labels reports error code 0034 and leaves the row all
            ' white from the reset above.
            Case Else
                UnexpectedError("0034")
        End Select

    End Sub

    ''' <summary>
    ''' Uses RowCount at the time of the call, so an empty grid does nothing.
    ''' </summary>
    Public Sub RefreshAllRows()

        ' ensure that each row has grey blackouts if appropriate
        For iRow = 0 To dataGridExch.RowCount - 1
            RefreshRow(iRow)
        Next

    End Sub

End Class
