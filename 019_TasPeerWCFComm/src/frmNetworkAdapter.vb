' Dialog listing each IP address with its adapter name; list position i maps back to the i-th
' dictionary entry, kept in SelectedAddress and SelectedAdapter.
Imports System.Net

Public Class frmNetworkAdapter
    Public SelectedAddress As IPAddress
    Public SelectedAdapter As Net.NetworkInformation.NetworkInterface
    Private addresses As generic.Dictionary(Of IPAddress, Net.NetworkInformation.NetworkInterface)
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Sub New(addresses As generic.Dictionary(Of IPAddress, Net.NetworkInformation.NetworkInterface))
        Me.New()

        Me.addresses = addresses
        For Each item In addresses
            Me.lbx.Items.Add(item.Value.Name & " " & item.Key.ToString)
        Next
        ' Needs at least one entry, since index 0 throws on an empty list; setting it fires the
        ' change handler, which already fills both fields.
        Me.lbx.SelectedIndex = 0
        Me.SelectedAddress = Me.addresses.Keys(Me.lbx.SelectedIndex)
        Me.SelectedAdapter = Me.addresses.Values(Me.lbx.SelectedIndex)
    End Sub

    Private Sub lbx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbx.SelectedIndexChanged
        Me.SelectedAddress = Me.addresses.Keys(Me.lbx.SelectedIndex)
        Me.SelectedAdapter = Me.addresses.Values(Me.lbx.SelectedIndex)
    End Sub
End Class
