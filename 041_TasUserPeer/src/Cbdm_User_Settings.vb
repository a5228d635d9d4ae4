' Holds the daylight-simulation settings together with the set of zone GUIDs chosen for inclusion.
' The GUID list is created lazily by addIncludedZone, so isZoneIncluded and removeIncludedZone
' treat a Nothing list as empty. addIncludedZone skips GUIDs already present, so the list acts
' like a set.
Imports TAS3D

Public Class CBDM_User_Settings
    Public Property weatherFileName As String
    Public Property acceptableLux As Integer
    Public Property targetLux As Integer
    Public Property excessiveLux As Integer
    Public Property gridHeight As Single
    Public Property gridMargin As Single
    Public Property gridSize As Single
    Public Property daylightAccuracy As DaylightAccuracyType
    Public Property includedZones As Generic.List(Of Guid)
    Public Sub addIncludedZone(zoneGuid As Guid)
        If includedZones Is Nothing Then
            includedZones = New List(Of Guid)()
        End If
        If Not includedZones.Contains(zoneGuid) Then includedZones.Add(zoneGuid)
    End Sub

    ''' <summary>
    ''' Returns False when no zone has ever been added, because only addIncludedZone creates the
    ''' list.
    ''' </summary>
    Public Function isZoneIncluded(zoneGuid As Guid) As Boolean
        If includedZones Is Nothing Then Return False
        If includedZones.Contains(zoneGuid) Then Return True
        Return False
    End Function

    Public Sub removeIncludedZone(zoneGuid As Guid)
        If includedZones IsNot Nothing Then
            If includedZones.Contains(zoneGuid) Then
                includedZones.Remove(zoneGuid)
            End If
        End If
    End Sub
End Class
