' Fills three peak-gain dictionaries from the TSD simulation results. pshDict holds gains per zone
' from the "NCM Design Day" heating design data, pgcDict per HVAC-system group from the building
' data, and pghDict per group from that design day. Each group is sent as a string of the system
' GUID followed by its zones' GUIDs, and each query returns a two-row array of keys and gain
' values.
Imports TPDx = TPDx2021

Partial Public Class Building

    Partial Private Class DictionaryGenObj

        Private Sub GenPSHDict()
            Dim cibse As Short() = {5}
            Dim outputData As Object(,)
            Dim i As Integer = 0
            ' Steps through design days until the index runs out (Nothing) or the name matches. If
            ' none matches, myHDD stays Nothing and the GetPeakZoneGains call below throws.
            Dim myHDD As TSD.HeatingDesignData = tsddoc.SimulationData.GetHeatingDesignData(i)
            Do Until myHDD Is Nothing
                If myHDD.name = "NCM Design Day" Then Exit Do
                i += 1
                myHDD = tsddoc.SimulationData.GetHeatingDesignData(i)
            Loop
            outputData = myHDD.GetPeakZoneGains(cibse)
            ' Row 0 holds keys and row 1 gains, one column per item, so columns 0 up to the upper
            ' bound of dimension 1 are read.
            Dim iMax As Integer = outputData.GetUpperBound(1)
            For i = 0 To iMax
                Dim zoneGUID As String = outputData(0, i)
                Dim zoneGain As String = outputData(1, i)
                ' Add throws if the same zone GUID comes back twice.
                pshDict.Add(zoneGUID, CDbl(zoneGain))
            Next
        End Sub


        Private Sub GenPGCDict(model As TPDx.Model)
            Dim cibse As Short() = {14, 15, 8, 7}
            Dim buildingData = tsddoc.SimulationData.GetBuildingData()

            Dim groupList As New ObjectModel.Collection(Of String)
            Dim groupString As String
            For Each s As TPDx.HVACSystem In model.Systems
                ' Cancelling here exits before the query, leaving pgcDict as it was.
                If _thread.CancellationPending Then
                    Exit Sub
                End If
                If s IsNot Nothing Then
                    groupString = s.TPDxGUID

                    For Each z As TPDx.Zone In s.Zones
                        ' For example, system S with zones Z1 and Z2 gives "S:Z1:Z2"; a system
                        ' with no zones gives just "S".
                        groupString = $"{groupString}:{z.GUID}"
                    Next
                    groupList.Add(groupString)
                End If
            Next

            Dim groupArray() As String = groupList.ToArray
            Dim outputData As Object(,) = buildingData.GetPeakZoneGroupGains(groupArray, cibse)
            Dim iMax As Integer = outputData.GetUpperBound(1)

            For i As Integer = 0 To iMax
                Dim groupGUID As String = outputData(0, i)
                Dim groupGain As String = outputData(1, i)
                If pgcDict.ContainsKey(groupGUID) Then
                    ' A key returned more than once accumulates, e.g. gains 1.5 and 2.0 give 3.5,
                    ' unlike pshDict, which rejects repeats.
                    pgcDict(groupGUID) += CDbl(groupGain)

                Else
                    pgcDict.Add(groupGUID, CDbl(groupGain))
                End If

            Next
        End Sub


        Private Sub GenPGHDict(model As TPDx.Model)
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
            For Each s As TPDx.HVACSystem In model.Systems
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
            ' Same grouping as GenPGCDict, but the gains come from the matched design day rather
            ' than the whole-building data.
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

End Class
