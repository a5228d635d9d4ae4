' Produces a building report listing, for every zone of each source set, its first internal
' condition, its TPDx system, and the heating and cooling circuits or groups serving it. For each
' source set the TBD file is opened read-only through a COM document, and zones are matched to TBD
' and TPDx objects by GUID. One objZoneAssignment row is added per zone, and the document is
' released in a Finally block. Lookups that fail leave a "-" placeholder instead of stopping the
' report.
Imports UKBRData2021
Imports TBD
Imports CYDAFEN.ReportGenerator
Imports EDSL.Controls
Imports TPDx2021
Imports TPDx2021.tpdxEnums


Public Class ZonesAndSystemsAssignReportGen
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub
    Public Sub GenerateZonesAndSystemsAssignmentReport(proj As Project)

        ' Each source set opens its own TBD file and repeats the report type, data source and
        ' parameter calls, so with several sets these calls run once per set.
        For Each stbd In proj.Building.SourceSets

            Dim zone As TBD.zone
            Dim ic As TBD.InternalCondition
            Dim z As String
            Dim s As String
            Dim sysName As String
            Dim h As String
            Dim c As String

            Dim oc As TBDDocument

            ' A file that cannot be opened ends the whole method, not just this source set, so
            ' later sets add no rows or parameters.
            If Not FileAccess.TryOpenFileReadOnly(stbd.SourceTBD.FilePath, frmMain.AutomatedTest) Then Exit Sub
            ' The Retry lambda writes to this outer variable, so the document it creates is the
            ' one opened below.
            oc = Nothing
            Retry.RetryAction(Sub()
                                  oc = New TBDDocumentClass()
                              End Sub, 5, 100)
            ' Everything from opening the file to the last row sits in this Try, so the COM
            ' document is released even if a zone lookup throws.
            Try
            oc.openReadOnly(stbd.SourceTBD.FilePath)

            ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.Building)
            ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Zone & Systems"

            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objZoneAssignment")

            For Each tbdZone In stbd.Zones
                ' A zone with no counterpart in the TBD file comes back as Nothing, which the next
                ' lines treat as having no internal condition.
                zone = oc.Building.FindZoneNoCreate(tbdZone.GUID)

                ' The same GUID keys the TPDx model, so TBD and TPDx zones correspond only if both
                ' carry the source set zone's GUID.
                Dim tpdxZone As TPDx2021.Zone = proj.Building.TPDxSource.ZoneByGUID(tbdZone.GUID)

                ' Only the internal condition at index 0 is reported; a missing zone leaves ic as
                ' Nothing and the condition column as "-".
                ic = If(zone IsNot Nothing, zone.GetIC(0), Nothing)
                z = tbdZone.Name
                ' All four text columns restart at "-" for every zone, so a value found for one
                ' zone never leaks into the next row.
                s = "-"
                sysName = "-"
                h = "-"
                c = "-"
                If ic IsNot Nothing Then s = ic.name
                ' A zone without a system keeps "-" for system, heating and cooling.
                If tpdxZone.System IsNot Nothing Then
                    sysName = tpdxZone.System.Name

                    ' System types not listed below keep "-" for both heating and cooling, even
                    ' though the system name is shown.
                    Select Case tpdxZone.System.Type

                        ' Coil-based systems read the circuit behind the member's heating coil and
                        ' cooling coil. The two reads have separate empty Try blocks, so a member
                        ' with, e.g., no cooling coil still reports its heating circuit and leaves
                        ' cooling as "-".
                        Case SystemType.sysCAVReheat
                            Dim member As sysCAVReheatMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysCAVRooftop
                            Dim member As sysCAVRooftopMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysCAVTerminal
                            Dim member As sysCAVTerminalMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysChilledCeilingChilledBeam
                            Dim member As sysChilledCeilingChilledBeamMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysDisplacementVent
                            Dim member As sysDisplacementVentMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        ' Zone-heating systems report only heating: a radiator shows its group's
                        ' circuit name, any other component its group name, and cooling stays "-".
                        Case SystemType.sysExtractOnly
                            Dim member As sysExtractOnlyMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try
                                    If member.ZoneHeating.ComponentType = ComponentType.Radiator Then
                                        h = member.ZoneHeating.Group.Circuit.Name
                                    Else
                                        h = member.ZoneHeating.Group.Name
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                        Case SystemType.sysFancoil
                            Dim member As sysFancoilMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        ' Heating-only fancoils set h alone, so the cooling column stays "-".
                        Case SystemType.sysFancoilHeatingOnly
                            Dim member As sysFancoilHeatingOnlyMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysFATVAV
                            Dim member As sysFATVAVMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysMechVent
                            Dim member As sysMechVentMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try
                                    If member.ZoneHeating.ComponentType = ComponentType.Radiator Then
                                        h = member.ZoneHeating.Group.Circuit.Name
                                    Else
                                        h = member.ZoneHeating.Group.Name
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                        ' Recirculating mechanical ventilation reads only the heating coil here,
                        ' leaving cooling as "-".
                        Case SystemType.sysMechVentRecirc
                            Dim member As sysMechVentRecircMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysMixedMode
                            Dim member As sysMixedModeMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysNatVent
                            Dim member As sysNatVentMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try
                                    If member.ZoneHeating.ComponentType = ComponentType.Radiator Then
                                        h = member.ZoneHeating.Group.Circuit.Name
                                    Else
                                        h = member.ZoneHeating.Group.Name
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                        Case SystemType.sysVAV
                            Dim member As sysVAVMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysVRF
                            Dim member As sysVRFMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                        Case SystemType.sysVRFMechVent
                            Dim member As sysVRFMechVentMember = tpdxZone.System.FindMemberByGUID(tpdxZone.GUID)
                            If member IsNot Nothing Then
                                Try : h = member.HeatingCoil.HeatingGroup.Circuit.Name : Catch ex As Exception : End Try
                                Try : c = member.CoolingCoil.CoolGroup.Circuit.Name : Catch ex As Exception : End Try
                            End If

                    End Select

                End If
                ' One row per zone goes to data source 1, the one registered above. It is built
                ' with zone name, internal condition, system, heating and cooling in that order.
                ReportView.AddDataSourceItem(1, New objZoneAssignment(z, s, sysName, h, c))
            Next

            Finally
            ' The COM object is released and oc is nulled whether or not the zone loop succeeded,
            ' so the reference is dropped on both paths.
            FileAccess.ClearCOMObject(oc)
            oc = Nothing
            End Try

            ' Parameters use the project file rather than the source set's TBD path, so every
            ' source set adds the same name and path.
            ReportView.AddParameter("FileName", proj.ProjectFile.FileName)
            ReportView.AddParameter("FilePath", proj.ProjectFile.FilePath)
            ' The timestamp is taken on each source set's pass, so with several sets the values
            ' can differ slightly.
            ReportView.AddParameter("Timestamp", Date.Now())
        Next


    End Sub

End Class
