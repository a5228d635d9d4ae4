''' <summary>
''' Checks to see if IPV6 is enabled on this system.
''' </summary>
''' <remarks>
''' This does not guarantee it can be used, but does hint that
''' it would be worth while.
''' </remarks>
Public Class IPV6Check
    Implements DependencyTest
    ''' <summary>
    ''' Passes only when the first address resolved for this host name is IPv6. On failure, the
    ''' domain query's message is added to the description.
    ''' </summary>
    Public Function RunTest() As DependencyCheckResult Implements DependencyTest.RunTest
        Dim result As DependencyCheckResult = New DependencyCheckResult
        Dim ipv6addr As String = getIPV6Address()
        Dim ip As System.Net.IPAddress = Nothing
        Dim isValid As Boolean = System.Net.IPAddress.TryParse(ipv6addr, ip)
        If ipv6addr Is Nothing Or Not isValid Then
            result.pass = False
            result.ProblemDescription = My.Resources.Resources.str_NOIPV6
            Dim dq As DomainQuery = New DomainQuery
            Dim dqres As DependencyCheckResult = dq.RunTest()
            If Not dqres.pass Then
                ' Could not contact any domain.
                result.ProblemDescription = result.ProblemDescription & " " & dqres.ProblemDescription
            End If
        Else
            result.pass = True
        End If
        Return result
    End Function
    Private Function getIPV6Address() As String
        'From: https://stackoverflow.com/questions/1039775/check-if-ipv6-is-enabled-on-windows-vista-and-up
        Dim Host As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
        Dim Addresses() As System.Net.IPAddress = Host.AddressList
        ' Only the first address is checked, so a host that lists an IPv4 address first reports no
        ' IPv6.
        If (Addresses(0).AddressFamily = System.Net.Sockets.AddressFamily.InterNetworkV6) Then
            Return Addresses(0).ToString()
        Else
            Return Nothing
        End If
    End Function
End Class
