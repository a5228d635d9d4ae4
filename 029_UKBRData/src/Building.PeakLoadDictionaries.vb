' Builds per-zone and per-system peak gain tables from building simulation result files for the
' Building class. DictionaryGenObj opens each TSD file listed by the model read-only and runs five
' generators. These read peak gains from the shared tsddoc field into five dictionaries keyed by
' GUID, and the COM document is released before the next file is opened. Zone tables come from
' whole-building data or from the "NCM Design Day" heating design data, and system tables come
' from zone groups built from each HVAC system's zones. A registry setting bypasses the files and
' fills fixed values instead, and a BackgroundWorker's cancellation flag is checked between steps.
Imports TPDx.AuxFunctions
Imports EDSL.Controls
Imports TPDx
Imports TPDx.tpdxEnums
Imports TPDx2013
Imports TPD

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Holds a zone from the TPDx model together with its counterpart of this library's own Zone
    ''' type.
    ''' </summary>
    Private Class CombinedZone
        Public Property tpdxZone As TPDx.Zone
        Public Property ukbrdataZone As Zone
    End Class

    Private Class ICHVACPair
        Public Sub New(aID As Integer, type As SystemType, multi As Integer, excluded As Boolean)
            ActivityID = aID
            hvacType = type
            multiplicity = multi
            Me.excluded = excluded
        End Sub
        Public Property ActivityID As Integer
        Public Property hvacType As SystemType
        Public Property multiplicity As Integer
        Public Property excluded As Boolean
        ''' <summary>
        ''' Succeeds only when the activity ID, system type, multiplicity and exclusion flag all
        ''' equal the stored ones, so the same activity and type with multiplicity 2 against a
        ''' stored 1 returns False.
        ''' </summary>
        Public Function Matches(aID As Integer, type As SystemType, multi As Integer, excluded As Boolean) As Boolean
            If type <> hvacType Then Return False
            If aID <> ActivityID Then Return False
            If multi <> multiplicity Then Return False
            If excluded <> Me.excluded Then Return False

            Return True
        End Function
    End Class

#Region " Dictionary for generating peak zone gains"
    Private Class DictionaryGenObj
        ''' <summary>
        ''' Document currently being read. The Gen methods take their data from it, so
        ''' GenerateDictionaries must open it before calling them and release it after each file.
        ''' </summary>
        Dim tsddoc As TSD.TSDDocument
        ''' <summary>
        ''' Worker whose cancellation flag the steps poll. A worker created here because none was
        ''' passed never has CancellationPending set, so such a run always goes to the end.
        ''' </summary>
        Dim _thread As System.ComponentModel.BackgroundWorker = Nothing

        ''' <summary>
        ''' The psh, psc and msc tables are keyed by zone GUID, and the pgh and pgc tables by the
        ''' keys returned for zone groups. Values are gains parsed from the simulation output.
        ''' </summary>
        Private pshDict As New Dictionary(Of String, Double)
        Private pscDict As New Dictionary(Of String, Double)
        Private mscDict As New Dictionary(Of String, Double)
        Private pghDict As New Dictionary(Of String, Double)
        Private pgcDict As New Dictionary(Of String, Double)


        Sub Clear()
            pshDict.Clear()
            pscDict.Clear()
            mscDict.Clear()
            pghDict.Clear()
            pgcDict.Clear()
        End Sub

        Sub GenerateDictionaries(model As Model, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing)
            Try
                _thread = If(bgw, New System.ComponentModel.BackgroundWorker)
                ' Emptying first means a repeated call rebuilds the tables rather than adding to
                ' the values of the previous run.
                Clear()
                ' When the user setting SkipFlowSizing is true, no file is read. Each zone gets
                ' 1000 in the three zone tables, and each system gets 1000 per zone, so a system
                ' serving 3 zones gets 3000 in both group tables.
                If Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False) Then
                    For Each z As TPDx.Zone In model.Zones
                        pscDict.Add(z.GUID, 1000)
                        mscDict.Add(z.GUID, 1000)
                        pshDict.Add(z.GUID, 1000)
                    Next
                    For Each s As HVACSystem In model.Systems
                        pghDict.Add(s.TPDxGUID, 1000 * s.Zones.Count)
                        pgcDict.Add(s.TPDxGUID, 1000 * s.Zones.Count)
                    Next
                    Exit Sub
                End If
                For Each tsdFileName As String In model.TSDs

                    ' If any file cannot be opened, the whole run stops and keeps whatever earlier
                    ' files have already added.
                    If Not FileAccess.TryOpenFileReadOnly(tsdFileName, Project.AutomatedTest) Then
                        Exit Sub
                    End If

                    tsddoc = Nothing
                    Retry.RetryAction(Sub()
                                          tsddoc = New TSD.TSDDocument
                                      End Sub, 5, 100)
                    tsddoc.openReadOnly(tsdFileName)

                    ' Each step is followed by a cancellation check that releases the COM document
                    ' before returning, so no document is left open after a cancel.
                    GenPSHDict()
                    If _thread.CancellationPending Then
                        FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If


                    GenPSCDict()
                    If _thread.CancellationPending Then
                        FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If


                    GenMSCDict()
                    If _thread.CancellationPending Then
                        FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    GenPGHDict(model)
                    If _thread.CancellationPending Then
                        FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    GenPGCDict(model)
                    If _thread.CancellationPending Then
                        FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    ' Releasing per file keeps only one document open at a time.
                    FileAccess.ClearCOMObject(tsddoc)
                    tsddoc = Nothing
                Next
            Catch ex As Exception
                ' The error path also releases the document, then shows the failing method, stack
                ' trace and message in a dialog instead of rethrowing, so the caller is left with
                ' partly filled tables.
                If tsddoc IsNot Nothing Then
                    FileAccess.ClearCOMObject(tsddoc)
                    tsddoc = Nothing
                End If
                MsgBox("Unexpected error starting tasks: " & vbNewLine & vbNewLine & ex.TargetSite.Name & vbNewLine & vbNewLine & ex.StackTrace _
                                  & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' The getters hand out the live dictionaries, so a later GenerateDictionaries or Clear
        ''' call changes what the caller holds.
        ''' </summary>
        Function GetPSHDict() As Dictionary(Of String, Double)
            Return pshDict
        End Function

        Function GetPSCDict() As Dictionary(Of String, Double)
            Return pscDict
        End Function

        Function GetMSCDict() As Dictionary(Of String, Double)
            Return mscDict
        End Function

        Function GetPGHDict() As Dictionary(Of String, Double)
            Return pghDict
        End Function

        Function GetPGCDict() As Dictionary(Of String, Double)
            Return pgcDict
        End Function

        Private Sub GenPSCDict()

            ' These codes are passed unchanged to GetPeakZoneGains, and the same set is used for
            ' the group table in GenPGCDict.
            Dim cibse As Short() = {14, 15, 8, 7}
            Dim outputData As Object(,) =
       tsddoc.SimulationData.GetBuildingData.GetPeakZoneGains(cibse)

            ' The output has two rows and one column per zone: row 0 holds the zone GUID and row 1
            ' the gain as text. A column ("Z1", "12.5") therefore stores 12.5 under "Z1".
            Dim iMax As Integer = outputData.GetUpperBound(1)
            For i As Integer = 0 To iMax
                Dim zoneGUID As String = outputData(0, i)
                Dim zoneGain As String = outputData(1, i)
                pscDict.Add(zoneGUID, CDbl(zoneGain))
            Next

        End Sub


        Private Sub GenMSCDict()

            ' Same extraction as GenPSCDict but with a single code, filling a separate table.
            Dim cibse As Short() = {6}
            Dim outputData As Object(,) =
       tsddoc.SimulationData.GetBuildingData.GetPeakZoneGains(cibse)

            Dim iMax As Integer = outputData.GetUpperBound(1)
            For i As Integer = 0 To iMax
                Dim zoneGUID As String = outputData(0, i)
                Dim zoneGain As String = outputData(1, i)
                mscDict.Add(zoneGUID, CDbl(zoneGain))
            Next
        End Sub


        Private Sub GenPSHDict()
            Dim cibse As Short() = {5}
            Dim outputData As Object(,)
            Dim i As Integer = 0
            ' Design data sets are fetched by index until one named "NCM Design Day" is found or
            ' the index runs past the last set. The peak gains are then read from that set rather
            ' than from whole-building data.
            Dim myHDD As TSD.HeatingDesignData = tsddoc.SimulationData.GetHeatingDesignData(i)
            Do Until myHDD Is Nothing
                If myHDD.name = "NCM Design Day" Then Exit Do
                i += 1
                myHDD = tsddoc.SimulationData.GetHeatingDesignData(i)
            Loop
            outputData = myHDD.GetPeakZoneGains(cibse)
            Dim iMax As Integer = outputData.GetUpperBound(1)
            ' Reuses i as the column index once the design-day search is finished.
            For i = 0 To iMax
                Dim zoneGUID As String = outputData(0, i)
                Dim zoneGain As String = outputData(1, i)
                pshDict.Add(zoneGUID, CDbl(zoneGain))
            Next
        End Sub


        Private Sub GenPGCDict(model As Model)
            Dim cibse As Short() = {14, 15, 8, 7}
            Dim buildingData = tsddoc.SimulationData.GetBuildingData()

            ' Each group string is the system GUID followed by its zone GUIDs joined with colons.
            ' A system S with zones A and B gives "S:A:B", and a system with no zones gives just
            ' "S".
            Dim groupList As New ObjectModel.Collection(Of String)
            Dim groupString As String
            For Each s As HVACSystem In model.Systems
                ' A cancel here leaves pgcDict untouched for this file, and GenerateDictionaries
                ' then releases the document.
                If _thread.CancellationPending Then
                    Exit Sub
                End If
                If s IsNot Nothing Then
                    groupString = s.TPDxGUID

                    For Each z As TPDx.Zone In s.Zones
                        groupString = $"{groupString}:{z.GUID}"
                    Next
                    groupList.Add(groupString)
                End If
            Next

            Dim groupArray() As String = groupList.ToArray
            ' All groups are queried in a single call. Row 0 of the result holds a group key and
            ' row 1 its gain.
            Dim outputData As Object(,) = buildingData.GetPeakZoneGroupGains(groupArray, cibse)
            Dim iMax As Integer = outputData.GetUpperBound(1)

            For i As Integer = 0 To iMax
                Dim groupGUID As String = outputData(0, i)
                Dim groupGain As String = outputData(1, i)
                ' Gains for a key already present, for example from an earlier TSD file, are
                ' summed: 2000 followed by 500 leaves 2500.
                If pgcDict.ContainsKey(groupGUID) Then
                    pgcDict(groupGUID) += CDbl(groupGain)

                Else
                    pgcDict.Add(groupGUID, CDbl(groupGain))
                End If

            Next
        End Sub


        ''' <summary>
        ''' Combines the design-day search of GenPSHDict with the grouping of GenPGCDict,
        ''' accumulating the results into pghDict.
        ''' </summary>
        Private Sub GenPGHDict(model As Model)
            Dim cibse As Short() = {5}
            Dim i As Integer = 0
            Dim myHDD As TSD.HeatingDesignData = tsddoc.SimulationData.GetHeatingDesignData(i)
            Do Until myHDD Is Nothing
                If myHDD.name = "NCM Design Day" Then Exit Do
                i += 1
                myHDD = tsddoc.SimulationData.GetHeatingDesignData(i)
            Loop

            Dim groupList As New ObjectModel.Collection(Of String)
            Dim groupString As String
            For Each s As HVACSystem In model.Systems
                If _thread.CancellationPending Then
                    Exit Sub
                End If
                If s IsNot Nothing Then
                    groupString = s.TPDxGUID
                    For Each z As TPDx.Zone In s.Zones
                        groupString = $"{groupString}:{z.GUID}"
                    Next
                    groupList.Add(groupString)
                End If
            Next

            Dim groupArray() As String = groupList.ToArray
            Dim outputData As Object(,) = myHDD.GetPeakZoneGroupGains(groupArray, cibse)
            Dim iMax As Integer = outputData.GetUpperBound(1)
            For i = 0 To iMax
                Dim groupGUID As String = outputData(0, i)
                Dim groupGain As String = outputData(1, i)
                If pghDict.ContainsKey(groupGUID) Then
                    pghDict(groupGUID) += CDbl(groupGain)
                Else
                    pghDict.Add(groupGUID, CDbl(groupGain))
                End If
            Next
        End Sub

    End Class

#End Region

End Class
