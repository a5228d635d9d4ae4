' Finds IPv6 link-local addresses that can be used for peer-to-peer communication, and picks one
' of them. An address qualifies only if it is link-local, is not multicast, sits on an interface
' that is up, and has a scope ID that matches one of the available peer clouds. getSuitableIPs
' maps each qualifying address to its interface. getBestIP prefers the address on the adapter
' whose name setPreferredAdapter stored in the current user's registry. getPreferredAdapter reads
' that name back and applies the same filters again, so a stored name only counts while that
' adapter still qualifies.
Imports System.Net
Imports System.Net.Dns
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Net.PeerToPeer
Imports Microsoft.Win32

Public Class LocalLinkHelper

    Public Function getSuitableIPs() As Dictionary(Of IPAddress, NetworkInterface)

        'Build list of available links
        Dim suitableLinks As New Dictionary(Of IPAddress, NetworkInterface)
        ' Scope IDs come from the peer clouds the system reports. An address whose scope ID
        ' matches none of them is skipped, even if it is link-local and its interface is up.
        Dim ipScopes As List(Of Integer) = getLocalScopeIDs()
        Dim Interfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
        For Each TestInterface As NetworkInterface In Interfaces
            For Each testip As UnicastIPAddressInformation In TestInterface.GetIPProperties.UnicastAddresses
                If testip.Address.IsIPv6LinkLocal AndAlso Not testip.Address.IsIPv6Multicast AndAlso
                    TestInterface.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up AndAlso
                    ipScopes.Contains(testip.Address.ScopeId) Then
                    ' The dictionary is keyed by address, so callers can find which interface owns
                    ' each usable address. Dictionary.Add throws if the same key is added twice.
                    suitableLinks.Add(testip.Address, TestInterface)
                End If
            Next testip
        Next TestInterface

        Return suitableLinks

    End Function

    ''' <summary>
    ''' With no declared return type this function returns Object. The callers rely on late
    ''' conversion back to List(Of Integer).
    ''' </summary>
    Function getLocalScopeIDs()
        Dim ipScopes As New List(Of Integer)

        For Each availableCloud As Cloud In Cloud.GetAvailableClouds
            ipScopes.Add(availableCloud.ScopeId)
        Next

        Return ipScopes
    End Function

    Function getBestIP() As IPAddress

        Dim allIPAddresses = getSuitableIPs()
        Dim preferredAdapter As NetworkInterface = Nothing
        ' Any failure while reading the preferred adapter is written to the console and treated as
        ' "no preference", so address selection still proceeds.
        Try
            preferredAdapter = getPreferredAdapter()
        Catch ex As Exception
            Console.WriteLine("Error getting preferred adapter: " + ex.Message)
        End Try
        If Not preferredAdapter Is Nothing Then
            For Each keyval As KeyValuePair(Of IPAddress, NetworkInterface) In allIPAddresses
                ' Adapters are matched by name only, because a name is what setPreferredAdapter
                ' stores in the registry.
                If keyval.Value.Name = preferredAdapter.Name Then
                    Return keyval.Key
                End If
            Next
        End If

        'nothing preferred, so pick the first
        If allIPAddresses.Count > 0 Then
            ' The first key in the dictionary's enumeration order. For example, with two suitable
            ' addresses and no stored preference, whichever was added first is returned; with
            ' none, Nothing is returned.
            Return allIPAddresses.Keys(0)
        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Stores only the adapter's name. getPreferredAdapter later resolves it against the live
    ''' interfaces, so the name must still match a qualifying interface to have any effect.
    ''' </summary>
    Public Sub setPreferredAdapter(adapter As NetworkInterface)

        'check if key exists, if not, create it
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\EDSL\TasWorkerPeer", "PreferredNetworkAdapter", Nothing) Is Nothing Then
            My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\EDSL\TasWorkerPeer")
        End If

        'set value
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\EDSL\TasWorkerPeer",
        "PreferredNetworkAdapter", adapter.Name)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the registry read fails or when no up, link-local, cloud-scoped
    ''' interface has the stored name.
    ''' </summary>
    Function getPreferredAdapter() As NetworkInterface

        Dim name As String = Nothing
        Try
            'check if key exists
            If Not My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\EDSL\TasWorkerPeer", "PreferredNetworkAdapter", Nothing) Is Nothing Then
                'get it
                name = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\EDSL\TasWorkerPeer",
            "PreferredNetworkAdapter", Nothing)
            End If
        Catch ex As Exception
            ' The event ID works out to 64 + 23 = 87.
            logger.getLog.addEntry("ERROR: Couldnt get preferred network adapter from registry", EventLogEntryType.Warning, 64 + 23)
            Return Nothing
        End Try

        Dim ipScopes As List(Of Integer) = getLocalScopeIDs()
        Dim Interfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()

        For Each TestInterface As NetworkInterface In Interfaces
            For Each testip As UnicastIPAddressInformation In
                    TestInterface.GetIPProperties.UnicastAddresses
                If testip.Address.IsIPv6LinkLocal AndAlso Not testip.Address.IsIPv6Multicast AndAlso
                    TestInterface.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up AndAlso
                    ipScopes.Contains(testip.Address.ScopeId) AndAlso TestInterface.Name = name Then
                    Return TestInterface
                End If
            Next testip
        Next TestInterface

        Return Nothing


    End Function

End Class
