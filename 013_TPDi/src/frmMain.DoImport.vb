' Imports design components from a SQLite product database into the TPD model, running on the
' bgwImport background worker and returning 0 when it finishes and -1 when cancelled or when an
' exception is caught. A first pass over tpdiModel.ComponentGroups counts every component with an
' applied unit so progress can be spread evenly. A second pass checks each applied unit's name
' against its database table and calls the matching Import routine with the component's TPD
' object. DX coils under refrigerant groups are not imported in that pass: they are gathered by
' outdoor and indoor unit name, then imported as lists once the indoor unit and its pairing are
' confirmed. Results accumulate in infoImport, and chilled beam warnings go to a temporary CSV
' that is opened at the end.
Imports System.ComponentModel
Imports System.IO
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports System.Resources
Imports System.Data.SQLite

Imports EDSL.Controls.Tree.Nodes

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Import Database"

    ''' <summary>
    ''' Runs inside the bgwImport worker, reporting progress and polling CancellationPending through
    ''' it; the connection and CSV writer it opens are closed in Finally on every exit path,
    ''' including the early -1 returns on cancel.
    ''' </summary>
    Private Function DoImport() As Integer
        Dim writer As StreamWriter = Nothing          'Must be global to this worker so that it can be shared
        ' Declared outside Try so Finally can close it even when opening the connection or a query
        ' throws.
        Dim SQLiteMasterConnect As SQLiteConnection = Nothing
        Try

            ' Stays empty until the first chilled beam with an applied unit creates the CSV; after
            ' that it holds that file's path, not warning text.
            Dim ComponentWarnings As String = ""          'For logging

            ' dbPath is put into a System.Data.SQLite Uri connection string; if opening fails,
            ' Catch below reports it as a component import error.
            Dim strSQLiteConn As String = "Uri=file:" & dbPath
            SQLiteMasterConnect = New SQLiteConnection(strSQLiteConn)
            SQLiteMasterConnect.Open()

            ' Progress 0 with the preparing message stays on screen while the counting pass runs;
            ' cancellation is not checked until counting ends.
            bgwImport.ReportProgress(0, rm.GetString("LBL_PreparingToImport"))

            'Get the total number of operations required for import
            Dim totalCount = 0

            ' The counting pass must mirror the import pass case by case, because each counted
            ' component is expected to add one progressStep when imported. A type added to one
            ' pass but not the other makes the bar run short of, or past, 100.
            For Each group As CompGroup In tpdiModel.ComponentGroups

                'Plant side
                For Each comp As CompBase In group.PlantSide
                    ' On the plant side only refrigerant groups and boilers are counted; a
                    ' refrigerant group adds one count for each of its heat pumps and DX coils
                    ' with an applied unit, not one for itself.
                    Select Case comp.Type
                        Case ComponentType.refrigerantGroup
                            Dim compg = DirectCast(comp, CompGroup)

                            'Check plant side components
                            For Each pComp As CompBase In compg.PlantSide
                                Select Case pComp.Type
                                    Case ComponentType.airSourceHeatPump
                                        ' IsNullOrEmpty here agrees with the <> "" test in the
                                        ' import pass, because VB treats Nothing as equal to an
                                        ' empty string, so both passes skip the same components.
                                        If Not String.IsNullOrEmpty(DirectCast(pComp, HeatPumpComp).AppliedUnit) Then
                                            totalCount += 1
                                        End If
                                    Case ComponentType.waterSourceHeatPump
                                        If Not String.IsNullOrEmpty(DirectCast(pComp, HeatPumpComp).AppliedUnit) Then
                                            totalCount += 1
                                        End If
                                End Select
                            Next

                            'Check system side components
                            For Each sComp As CompBase In compg.SystemSide
                                Select Case sComp.Type
                                    Case ComponentType.dxCoilUnit
                                        ' Each DX coil counts once even though coils are imported
                                        ' later in lists; the list step adds progressStep times
                                        ' the list length to keep the totals in line.
                                        If Not String.IsNullOrEmpty(DirectCast(sComp, DXCoilComp).AppliedUnit) Then
                                            totalCount += 1
                                        End If
                                    Case ComponentType.dxCoil
                                        If Not String.IsNullOrEmpty(DirectCast(sComp, DXCoilComp).AppliedUnit) Then
                                            totalCount += 1
                                        End If
                                End Select
                            Next
                        ' Boilers are counted at a group's own plant side, not inside refrigerant
                        ' groups.
                        Case ComponentType.multiBoiler
                            If Not String.IsNullOrEmpty(DirectCast(comp, BoilerComp).AppliedUnit) Then
                                totalCount += 1
                            End If
                        Case ComponentType.singleBoiler
                            If Not String.IsNullOrEmpty(DirectCast(comp, BoilerComp).AppliedUnit) Then
                                totalCount += 1
                            End If
                    End Select
                Next

                ' On a group's system side only exchangers and chilled beams are counted; DX coils
                ' are counted under their refrigerant group instead.
                For Each comp As CompBase In group.SystemSide
                    Select Case comp.Type
                        Case ComponentType.exchanger                          'Exchanger
                            If Not String.IsNullOrEmpty(DirectCast(comp, ExchangerComp).AppliedUnit) Then
                                totalCount += 1
                            End If
                        Case ComponentType.chilledbeam
                            If Not String.IsNullOrEmpty(DirectCast(comp, ChilledBeamComp).AppliedUnit) Then
                                totalCount += 1
                            End If
                    End Select
                Next
            Next

            Dim progress As Double = 0
            ' Integer divided with / gives a Double, so 8 counted components make each step 12.5.
            ' When nothing is counted this is floating-point division by zero, which yields
            ' infinity instead of throwing; no import step runs in that case, so the value is
            ' never added.
            Dim progressStep = 100 / totalCount

            'Check to see if abort button has been pressed
            If bgwImport.CancellationPending Then
                bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                ' Returning from inside Try still runs Finally, which closes the connection and
                ' any writer.
                Return -1
            End If

            'Because units can be used more than once while others can be used in a plant side unit and a system side unit
            'this is handled differently
            'The tpd parent (air source heat pump, water source heat pump, exchanger, multi-single boiler unit) is what 
            'is matched to the record in the db to populate the fan asset.  Therefore all components that are attached to 
            'this unit should be assigned to the tpd asset of a fan that was gotten by matching one of them
            Dim ODDX As New Dictionary(Of String, Dictionary(Of String, List(Of DXCoilComp)))
            ' Both maps are keyed by outdoor unit name, then indoor unit name, and hold the coils
            ' using that pair. ODDX holds dxCoilUnit coils and ODWSHP holds dxCoil coils; the coil type
            ' chooses the map, not which kind of heat pump set currentOU.
            Dim ODWSHP As New Dictionary(Of String, Dictionary(Of String, List(Of DXCoilComp)))

            'Do the import for each component
            For Each group As CompGroup In tpdiModel.ComponentGroups

                'Check to see if abort button has been pressed
                If bgwImport.CancellationPending Then
                    ' Cancellation is polled at group, component and sub-component level, so an
                    ' abort takes effect between units but never interrupts an Import call already
                    ' running.
                    bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                    Return -1
                End If

                'Plant side
                For Each comp As CompBase In group.PlantSide

                    'Check to see if abort button has been pressed
                    If bgwImport.CancellationPending Then
                        bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                        Return -1
                    End If

                    Select Case comp.Type
                        Case ComponentType.refrigerantGroup
                            Dim compg = DirectCast(comp, CompGroup)
                            ' Reset for each refrigerant group and set only by a heat pump whose
                            ' name is found in OutdoorUnit. All plant side entries are walked
                            ' before the system side, so the group's DX coils are keyed to the
                            ' last such heat pump: if heat pumps A and B are both found, every
                            ' coil goes under B.
                            Dim currentOU As String = ""
                            'Check plant side components
                            For Each pComp As CompBase In compg.PlantSide

                                'Check to see if abort button has been pressed
                                If bgwImport.CancellationPending Then
                                    bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                                    Return -1
                                End If

                                Select Case pComp.Type
                                    Case ComponentType.airSourceHeatPump
                                        Dim hpComp = DirectCast(pComp, HeatPumpComp)
                                        If hpComp.AppliedUnit <> "" Then

                                            ' The Double progress is implicitly converted to the
                                            ' Integer percentage ReportProgress takes, rounding to
                                            ' nearest with halves to even, so 12.5 shows as 12 and
                                            ' 37.5 as 38.
                                            bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), hpComp.AppliedUnit))

                                            'Check database for unit
                                            Dim cmdIUCheck As New SQLiteCommand("SELECT ou.Name FROM OutdoorUnit ou WHERE ou.Name = @OUName", SQLiteMasterConnect)
                                            cmdIUCheck.Parameters.AddWithValue("@OUName", hpComp.AppliedUnit)

                                            ' Read returns True when at least one row matches,
                                            ' which is all the existence check needs; the reader
                                            ' is closed before the next command runs on the same
                                            ' connection.
                                            Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                            Dim IUExists = rdrIUCheck.Read()
                                            rdrIUCheck.Close()
                                            cmdIUCheck.Dispose()
                                            If Not IUExists Then
                                                ' MsgBox blocks this worker until it is dismissed,
                                                ' so each missing unit pauses the import. The unit
                                                ' is then skipped without adding progress or
                                                ' touching the infoImport counters.
                                                MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), hpComp.AppliedUnit))
                                            Else
                                                ' Recorded only after the unit is confirmed in the
                                                ' database, so later DX coils in this group are
                                                ' paired only with a known outdoor unit.
                                                currentOU = hpComp.AppliedUnit
                                                'Get TPD Object Asset
                                                Dim tpdHP As TPD.AirSourceHeatPump = hpComp.TPDObjectPointer

                                                'Import
                                                Dim status = ImportAirSourceHeatPump(tpdHP, currentOU, SQLiteMasterConnect)

                                                'Check for success
                                                If status >= 0 Then
                                                    ' A non-negative status counts the unit as imported
                                                    ' and adds status to iFailCount, so status is read
                                                    ' as a count of non-critical failures; a negative
                                                    ' status counts one critical failure.
                                                    infoImport.iASHP += 1
                                                    infoImport.iFailCount += status
                                                Else
                                                    infoImport.iCritCount += 1
                                                End If

                                                progress += progressStep
                                                ' Passing the label's current text as the user state
                                                ' keeps the importing message on screen while only
                                                ' the percentage moves.
                                                bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                            End If
                                        End If
                                    ' Same flow as the air source case, but the pointer is read as
                                    ' TPD.HeatPump, ImportWaterSourceHeatPump is called and iWSHP
                                    ' is counted.
                                    Case ComponentType.waterSourceHeatPump
                                        Dim hpComp = DirectCast(pComp, HeatPumpComp)
                                        If hpComp.AppliedUnit <> "" Then

                                            bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), hpComp.AppliedUnit))

                                            'Check database for unit
                                            Dim cmdIUCheck As New SQLiteCommand("SELECT ou.Name FROM OutdoorUnit ou WHERE ou.Name = @OUName", SQLiteMasterConnect)
                                            cmdIUCheck.Parameters.AddWithValue("@OUName", hpComp.AppliedUnit)

                                            Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                            Dim IUExists = rdrIUCheck.Read()
                                            rdrIUCheck.Close()
                                            cmdIUCheck.Dispose()
                                            If Not IUExists Then
                                                MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), hpComp.AppliedUnit))
                                            Else
                                                currentOU = hpComp.AppliedUnit
                                                'Get TPD Object Asset
                                                Dim tpdHP As TPD.HeatPump = hpComp.TPDObjectPointer

                                                'Import
                                                Dim status = ImportWaterSourceHeatPump(tpdHP, currentOU, SQLiteMasterConnect)

                                                'Check for success
                                                If status >= 0 Then
                                                    infoImport.iWSHP += 1
                                                    infoImport.iFailCount += status
                                                Else
                                                    infoImport.iCritCount += 1
                                                End If

                                                progress += progressStep
                                                bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                            End If
                                        End If
                                End Select


                            Next

                            'Check system side components
                            For Each sComp As CompBase In compg.SystemSide

                                'Check to see if abort button has been pressed
                                If bgwImport.CancellationPending Then
                                    bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                                    Return -1
                                End If

                                Select Case sComp.Type
                                    Case ComponentType.dxCoilUnit
                                        Dim dxComp = DirectCast(sComp, DXCoilComp)
                                        If dxComp.AppliedUnit <> "" Then

                                            ' The importing message is shown here even though the
                                            ' coil is only queued; its import and its share of
                                            ' progress come after the group loop.
                                            bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), dxComp.AppliedUnit))
                                            ' An empty currentOU means no heat pump earlier in
                                            ' this refrigerant group was found in the database, so
                                            ' the coil cannot be paired and is dropped after the
                                            ' message.
                                            If currentOU = "" Then
                                                MsgBox(String.Format(rm.GetString("FMT_UnitAttachedToOutdoorWithNoAppliedData"), dxComp.Name))
                                            Else
                                                ' The outdoor entry and the indoor list are created
                                                ' on first use. Coils naming the same indoor unit
                                                ' under the same outdoor unit share one list and are
                                                ' imported together.
                                                If Not ODDX.ContainsKey(currentOU) Then
                                                    ODDX(currentOU) = New Dictionary(Of String, List(Of DXCoilComp))
                                                End If
                                                If Not ODDX(currentOU).ContainsKey(dxComp.AppliedUnit) Then
                                                    ODDX(currentOU)(dxComp.AppliedUnit) = New List(Of DXCoilComp)
                                                End If
                                                ODDX(currentOU)(dxComp.AppliedUnit).Add(dxComp)
                                            End If
                                        End If
                                    Case ComponentType.dxCoil
                                        Dim dxComp = DirectCast(sComp, DXCoilComp)
                                        If dxComp.AppliedUnit <> "" Then

                                            bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), dxComp.AppliedUnit))
                                            If currentOU = "" Then
                                                MsgBox(String.Format(rm.GetString("FMT_UnitAttachedToOutdoorWithNoAppliedData"), dxComp.Name))
                                            Else
                                                If Not ODWSHP.ContainsKey(currentOU) Then
                                                    ODWSHP(currentOU) = New Dictionary(Of String, List(Of DXCoilComp))
                                                End If
                                                If Not ODWSHP(currentOU).ContainsKey(dxComp.AppliedUnit) Then
                                                    ODWSHP(currentOU)(dxComp.AppliedUnit) = New List(Of DXCoilComp)
                                                End If
                                                ODWSHP(currentOU)(dxComp.AppliedUnit).Add(dxComp)
                                            End If
                                        End If
                                End Select
                            Next
                        ' Both boiler kinds are read from the HeatPumpBoiler table; multiBoiler goes to a
                        ' TPD.MultiBoiler and singleBoiler to a TPD.BoilerPlant.
                        Case ComponentType.multiBoiler
                            ' Boilers are imported directly from the plant side, using the applied
                            ' unit name as the lookup key, and never touch currentOU.
                            Dim boComp = DirectCast(comp, BoilerComp)
                            If boComp.AppliedUnit <> "" Then

                                bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), boComp.AppliedUnit))

                                'Check database for unit
                                Dim cmdIUCheck As New SQLiteCommand("SELECT b.Name FROM HeatPumpBoiler b WHERE b.Name = @BoilerName", SQLiteMasterConnect)
                                cmdIUCheck.Parameters.AddWithValue("@BoilerName", boComp.AppliedUnit)

                                Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                Dim IUExists = rdrIUCheck.Read()
                                rdrIUCheck.Close()
                                cmdIUCheck.Dispose()
                                If Not IUExists Then
                                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), boComp.AppliedUnit))
                                Else
                                    'Get TPD Object Asset
                                    Dim tpdBo As TPD.MultiBoiler = boComp.TPDObjectPointer

                                    'Import
                                    Dim status = ImportMultiBoiler(tpdBo, boComp.AppliedUnit, SQLiteMasterConnect)

                                    'Check for success
                                    If status >= 0 Then
                                        infoImport.iMB += 1
                                        infoImport.iFailCount += status
                                    Else
                                        infoImport.iCritCount += 1
                                    End If

                                    progress += progressStep
                                    bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                End If
                            End If
                        Case ComponentType.singleBoiler
                            ' Same flow as the multi-boiler case, but the pointer is read as
                            ' TPD.BoilerPlant, ImportSingleBoiler is called and iSB is counted.
                            Dim boComp = DirectCast(comp, BoilerComp)
                            If boComp.AppliedUnit <> "" Then

                                bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), boComp.AppliedUnit))

                                'Check database for unit
                                Dim cmdIUCheck As New SQLiteCommand("SELECT b.Name FROM HeatPumpBoiler b WHERE b.Name = @BoilerName", SQLiteMasterConnect)
                                cmdIUCheck.Parameters.AddWithValue("@BoilerName", boComp.AppliedUnit)

                                Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                Dim IUExists = rdrIUCheck.Read()
                                rdrIUCheck.Close()
                                cmdIUCheck.Dispose()
                                If Not IUExists Then
                                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), boComp.AppliedUnit))
                                Else
                                    'Get TPD Object Asset
                                    Dim tpdBo As TPD.BoilerPlant = boComp.TPDObjectPointer

                                    'Import
                                    Dim status = ImportSingleBoiler(tpdBo, boComp.AppliedUnit, SQLiteMasterConnect)

                                    'Check for success
                                    If status >= 0 Then
                                        infoImport.iSB += 1
                                        infoImport.iFailCount += status
                                    Else
                                        infoImport.iCritCount += 1
                                    End If

                                    progress += progressStep
                                    bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                End If
                            End If
                    End Select
                Next

                'System side
                For Each comp As CompBase In group.SystemSide

                    'Check to see if abort button has been pressed
                    If bgwImport.CancellationPending Then
                        bgwImport.ReportProgress(0, rm.GetString("LBL_Aborting"))
                        Return -1
                    End If

                    Select Case comp.Type
                        Case ComponentType.exchanger
                            ' Exchangers are matched against the RecoveryVentilator table by name.
                            Dim eComp = DirectCast(comp, ExchangerComp)
                            If eComp.AppliedUnit <> "" Then

                                bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), eComp.AppliedUnit))

                                'Check database for unit
                                Dim cmdIUCheck As New SQLiteCommand("SELECT rv.Name FROM RecoveryVentilator rv WHERE rv.Name = @RVName", SQLiteMasterConnect)
                                cmdIUCheck.Parameters.AddWithValue("@RVName", eComp.AppliedUnit)

                                Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                Dim IUExists = rdrIUCheck.Read()
                                rdrIUCheck.Close()
                                cmdIUCheck.Dispose()
                                If Not IUExists Then
                                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), eComp.AppliedUnit))
                                Else
                                    'Get TPD Object Asset
                                    Dim tpdE As TPD.Exchanger = eComp.TPDObjectPointer
                                    ' The supply and extract fan TPD objects are passed with the
                                    ' exchanger so one record can fill all three. If either fan
                                    ' component is Nothing, this member access throws and Catch
                                    ' ends the whole import.
                                    Dim tpdSF As TPD.Fan = eComp.SupplyFan.TPDObjectPointer
                                    Dim tpdEF As TPD.Fan = eComp.ExtractFan.TPDObjectPointer

                                    'Import
                                    Dim status = ImportExchanger(tpdE, tpdSF, tpdEF, eComp.AppliedUnit, SQLiteMasterConnect)

                                    'Check for success
                                    If status >= 0 Then
                                        infoImport.iExchanger += 1
                                        infoImport.iFailCount += status
                                    Else
                                        infoImport.iCritCount += 1
                                    End If

                                    progress += progressStep
                                    bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                End If
                            End If
                        Case ComponentType.chilledbeam
                            Dim eComp = DirectCast(comp, ChilledBeamComp)
                            ' Only beams with an applied unit create the writer, so a model
                            ' without any such beams produces no CSV and nothing is opened at the
                            ' end.
                            If eComp.AppliedUnit <> "" Then

                                'Create the writer if it does not exist
                                If writer Is Nothing Then
                                    ' GetTempFileName supplies a unique temp name; changing its
                                    ' extension to .csv gives the path that is later handed to the
                                    ' shell.
                                    ComponentWarnings = Path.ChangeExtension(Path.GetTempFileName(), ".csv")
                                    writer = New StreamWriter(ComponentWarnings)

                                    'Write the header
                                    writer.WriteLine(eComp.ScheduleHeaderString())

                                End If

                                ' The writer and its header already exist at this point, even if
                                ' this beam then turns out to be missing from the ChilledBeam
                                ' table.
                                bgwImport.ReportProgress(progress, String.Format(rm.GetString("FMT_Importing"), eComp.AppliedUnit))

                                'Check database for unit
                                Dim cmdIUCheck As New SQLiteCommand("SELECT cb.Name FROM ChilledBeam cb WHERE cb.Name = @CBName", SQLiteMasterConnect)
                                cmdIUCheck.Parameters.AddWithValue("@CBName", eComp.AppliedUnit)

                                Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                                Dim IUExists = rdrIUCheck.Read()
                                rdrIUCheck.Close()
                                cmdIUCheck.Dispose()
                                If Not IUExists Then
                                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), eComp.AppliedUnit))
                                Else
                                    'Get TPD Object Asset
                                    Dim tpdE As TPD.ChilledBeam = eComp.TPDObjectPointer

                                    'Import
                                    Dim status = ImportChilledBeam(tpdE, eComp, SQLiteMasterConnect, writer)

                                    'Check for success
                                    If status >= 0 Then
                                        ' Chilled beams are the only components given the writer,
                                        ' so ImportChilledBeam is where rows after the header can
                                        ' be added to the CSV.
                                        infoImport.iChilledBeam += 1
                                        infoImport.iFailCount += status
                                    Else
                                        infoImport.iCritCount += 1
                                    End If

                                    progress += progressStep
                                    bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)

                                End If
                            End If


                    End Select
                Next

            Next

            'Do all supply side DX coils
            'Do Indoor units (dxcoil)
            For Each OU As KeyValuePair(Of String, Dictionary(Of String, List(Of DXCoilComp))) In ODDX


                ' Each outdoor and indoor pair is imported once with all its coils, after every
                ' group has been walked, so coils collected from different refrigerant groups are
                ' merged when their names match.
                Dim outdoorUnit = OU.Key

                For Each IUL As KeyValuePair(Of String, List(Of DXCoilComp)) In ODDX(outdoorUnit)

                    Dim indoorUnit = IUL.Key

                    'Check database for unit
                    Dim cmdIUCheck As New SQLiteCommand("SELECT iu.Name FROM IndoorUnit iu WHERE iu.Name = @IUName", SQLiteMasterConnect)
                    cmdIUCheck.Parameters.AddWithValue("@IUName", indoorUnit)

                    Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                    Dim IUExists = rdrIUCheck.Read()
                    rdrIUCheck.Close()
                    cmdIUCheck.Dispose()
                    ' A missing indoor unit skips the whole list for that pair, so none of its
                    ' coils are imported or add progress.
                    If Not IUExists Then
                        MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), indoorUnit))
                    Else
                        'Check database for link
                        Dim cmdPairCheck As New SQLiteCommand("SELECT p.OU_IU_PairID, iu.Name, ou.Name FROM IndoorUnit iu JOIN OU_IU_Pair p ON iu.IndoorUnitID = p.IndoorUnit_IndoorUnitID JOIN OutdoorUnit ou ON ou.OutdoorUnitID = p.OutdoorUnit_OutdoorUnitID WHERE iu.Name = @IUName AND ou.Name = @OUName", SQLiteMasterConnect)
                        ' The join through OU_IU_Pair confirms that this indoor unit is listed
                        ' with this outdoor unit; the existence of each unit on its own is not
                        ' enough.
                        cmdPairCheck.Parameters.AddWithValue("@IUName", indoorUnit)
                        cmdPairCheck.Parameters.AddWithValue("@OUName", outdoorUnit)

                        Dim rdrPairCheck = cmdPairCheck.ExecuteReader()
                        Dim linkExists = rdrPairCheck.Read()
                        rdrPairCheck.Close()
                        cmdPairCheck.Dispose()

                        If Not linkExists Then
                            MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundLinkingUnits"), indoorUnit, outdoorUnit))
                        Else
                            'Get the list of dx units here
                            Dim tpdDXCUL As New List(Of TPD.DXCoilUnit)
                            For Each comp As DXCoilComp In IUL.Value
                                ' Only the TPD objects are passed on; ImportDXCoilUnitList
                                ' receives the list, not the DXCoilComp wrappers.
                                tpdDXCUL.Add(comp.TPDObjectPointer)
                            Next
                            Dim status As Integer = ImportDXCoilUnitList(tpdDXCUL, indoorUnit, outdoorUnit, SQLiteMasterConnect)

                            'Check for success
                            If status >= 0 Then
                                ' Counters move by list size: a list of 3 coils that succeeds adds
                                ' 3 to iDXCU, and one that returns a negative status adds 3 to
                                ' iCritCount.
                                infoImport.iDXCU += tpdDXCUL.Count
                                infoImport.iFailCount += status
                            Else
                                infoImport.iCritCount += tpdDXCUL.Count
                            End If

                            ' Adds one step per coil, matching the one count per coil in the
                            ' counting pass; with progressStep 12.5 and 3 coils, the bar moves by
                            ' 37.5.
                            progress += progressStep * tpdDXCUL.Count
                            bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)
                        End If
                    End If

                Next

            Next
            'Do all Water Side DX coils
            'Do Indoor units (dxcoil)
            For Each OU As KeyValuePair(Of String, Dictionary(Of String, List(Of DXCoilComp))) In ODWSHP

                ' Same database and pairing checks as the ODDX pass, but coils are imported with
                ' ImportDXCoilList, and fan failures are counted as well.
                Dim outdoorUnit = OU.Key

                For Each IUL As KeyValuePair(Of String, List(Of DXCoilComp)) In ODWSHP(outdoorUnit)

                    Dim indoorUnit = IUL.Key

                    'Check database for unit
                    Dim cmdIUCheck As New SQLiteCommand("SELECT iu.Name FROM IndoorUnit iu WHERE iu.Name = @IUName", SQLiteMasterConnect)
                    cmdIUCheck.Parameters.AddWithValue("@IUName", indoorUnit)

                    Dim rdrIUCheck = cmdIUCheck.ExecuteReader()
                    Dim IUExists = rdrIUCheck.Read()
                    rdrIUCheck.Close()
                    cmdIUCheck.Dispose()
                    If Not IUExists Then
                        MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundForUnit"), indoorUnit))
                    Else
                        'Check database for link
                        Dim cmdPairCheck As New SQLiteCommand("SELECT p.OU_IU_PairID, iu.Name, ou.Name FROM IndoorUnit iu JOIN OU_IU_Pair p ON iu.IndoorUnitID = p.IndoorUnit_IndoorUnitID JOIN OutdoorUnit ou ON ou.OutdoorUnitID = p.OutdoorUnit_OutdoorUnitID WHERE iu.Name = @IUName AND ou.Name = @OUName", SQLiteMasterConnect)
                        cmdPairCheck.Parameters.AddWithValue("@IUName", indoorUnit)
                        cmdPairCheck.Parameters.AddWithValue("@OUName", outdoorUnit)

                        Dim rdrPairCheck = cmdPairCheck.ExecuteReader()
                        Dim linkExists = rdrPairCheck.Read()
                        rdrPairCheck.Close()
                        cmdPairCheck.Dispose()

                        If Not linkExists Then
                            MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundLinkingUnits"), indoorUnit, outdoorUnit))
                        Else
                            'Get the list of dx units here - well water coils
                            Dim tpdDXCL As New List(Of TPD.DXCoil)
                            For Each comp As DXCoilComp In IUL.Value
                                tpdDXCL.Add(comp.TPDObjectPointer)
                            Next
                            Dim status As Integer = 0
                            Dim fcount As Integer = 0
                            ' fcount is passed as a variable, and whatever it holds after the call
                            ' is added to iFanFails whether or not status is negative.
                            status = ImportDXCoilList(tpdDXCL, indoorUnit, outdoorUnit, SQLiteMasterConnect, fcount)
                            'Check for success
                            If status >= 0 Then
                                infoImport.iDXC += tpdDXCL.Count
                                infoImport.iFailCount += status
                            Else
                                infoImport.iCritCount += tpdDXCL.Count
                            End If
                            infoImport.iFanFails += fcount
                            progress += progressStep * tpdDXCL.Count
                            bgwImport.ReportProgress(progress, DlgProgress.lblMessage.Text)
                        End If
                    End If

                Next

            Next

            'close master db
            SQLiteMasterConnect.Close()

            'See if there are any components which were does not exist in asset
            If Not writer Is Nothing Then
                ' Closing flushes the CSV before it is opened, and setting writer to Nothing keeps
                ' Finally from closing it a second time.
                writer.Close()
                writer = Nothing

                'Open the file for read
                If File.Exists(ComponentWarnings) Then
                    ' Process.Start with a file path hands it to the shell, which opens the CSV in
                    ' the program associated with .csv.
                    Process.Start(ComponentWarnings)
                End If
            End If

            'Set the progress to 100%
            bgwImport.ReportProgress(100, rm.GetString("LBL_ImportComplete"))
            ' Reached only when no exception occurred and no cancel was seen; progress is forced
            ' to 100 even if missing units left the bar short.
            Return 0

        Catch ex As Exception
            ' Any exception from the database, the writer or an Import routine ends the whole
            ' import here; counts already added to infoImport are kept.
            MsgBox(rm.GetString("STR_ErrorOccurredDuringComponentImport") & vbNewLine & ex.Message)
            Return -1
        Finally
            ' Finally covers the normal, cancel and error exits alike; on the normal path the
            ' writer is already Nothing and the connection is already closed.
            If writer IsNot Nothing Then writer.Close()
            If SQLiteMasterConnect IsNot Nothing Then SQLiteMasterConnect.Close()
        End Try
    End Function

#End Region

End Class
