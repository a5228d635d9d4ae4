''' <summary>
''' Asks how many of the dropped scoop (ObjectGUID) go into each zone of ZonesCol (Zone objects keyed by
''' GUID); OK makes that many associations per zone through MakeAssociation.
''' </summary>
Public Class frmQuantity
    Public ZonesCol As Collection
    Public ObjectGUID As String

    ''' <summary>
    ''' Names the scoop and its kind in the title.
    ''' </summary>
    Public Sub CheckType()
        For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
            If s.SunscoopGUID = ObjectGUID Then Me.Text = "Sunscoops: " & s.SunscoopName
        Next
        For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
            If a.AirscoopGUID = ObjectGUID Then Me.Text = "Airscoops: " & a.AirscoopName
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        For Each z As TasScoopLib.Zone In ZonesCol
            MakeAssociation(z.ZoneName, z.ZoneGUID, ObjectGUID, nudQuantity.Value)
        Next
        If theExplorerForm.ZoneControl.Visible Then DisplayZoneControl(theExplorerForm.ZoneControl.Tag)
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
