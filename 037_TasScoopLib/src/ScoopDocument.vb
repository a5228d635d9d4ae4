Imports MP.Karvonite

''' <summary>
''' The setup (.pas) of one TBD: its zones, the scoop designs and which scoops go into which zone.
''' An association is one scoop in one zone, so a quantity of n is n entries.
''' </summary>
Public Class ScoopDocument
    Public Property BuildingGUID As String
    Public Property TBDPath As String
    Public Property TerrainType As Integer
    Public Property ScoopsBuilt As Boolean
    Public Property ZoneCollection As New List(Of Zone)
    Public Property AirscoopCollection As New List(Of Airscoop)
    Public Property SunscoopCollection As New List(Of Sunscoop)
    Public Property ZoneAirCol As New List(Of ZoneAirAssociation)
    Public Property ZoneSunCol As New List(Of ZoneSunAssociation)

    Public Sub AddAirAssociation(ZoneGUID As String, ZoneName As String, AirscoopGUID As String, AirscoopName As String)
        ZoneAirCol.Add(New ZoneAirAssociation With {.ZoneGUID = ZoneGUID, .ZoneName = ZoneName, .AirscoopGUID = AirscoopGUID, .AirscoopName = AirscoopName})
    End Sub

    Public Sub AddSunAssociation(ZoneGUID As String, ZoneName As String, SunscoopGUID As String, SunscoopName As String)
        ZoneSunCol.Add(New ZoneSunAssociation With {.ZoneGUID = ZoneGUID, .ZoneName = ZoneName, .SunscoopGUID = SunscoopGUID, .SunscoopName = SunscoopName})
    End Sub

    ''' <summary>Removes one entry of this scoop in this zone.</summary>
    Public Sub RemoveAirAssociation(ZoneGUID As String, AirscoopGUID As String)
        Dim a = ZoneAirCol.FirstOrDefault(Function(z) z.ZoneGUID = ZoneGUID And z.AirscoopGUID = AirscoopGUID)
        If a IsNot Nothing Then ZoneAirCol.Remove(a)
    End Sub

    Public Sub RemoveSunAssociation(ZoneGUID As String, SunscoopGUID As String)
        Dim s = ZoneSunCol.FirstOrDefault(Function(z) z.ZoneGUID = ZoneGUID And z.SunscoopGUID = SunscoopGUID)
        If s IsNot Nothing Then ZoneSunCol.Remove(s)
    End Sub

    ''' <summary>The zone goes with its associations.</summary>
    Public Sub RemoveZone(z As Zone)
        ZoneCollection.Remove(z)
        ZoneAirCol.RemoveAll(Function(a) a.ZoneGUID = z.ZoneGUID)
        ZoneSunCol.RemoveAll(Function(s) s.ZoneGUID = z.ZoneGUID)
    End Sub

    ''' <summary>The scoop goes with its associations.</summary>
    Public Sub RemoveAirscoop(a As Airscoop)
        AirscoopCollection.Remove(a)
        ZoneAirCol.RemoveAll(Function(z) z.AirscoopGUID = a.AirscoopGUID)
    End Sub

    Public Sub RemoveSunscoop(s As Sunscoop)
        SunscoopCollection.Remove(s)
        ZoneSunCol.RemoveAll(Function(z) z.SunscoopGUID = s.SunscoopGUID)
    End Sub
End Class
