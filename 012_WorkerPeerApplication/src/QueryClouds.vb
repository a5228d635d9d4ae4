' Reports whether peer-to-peer cloud enumeration works on this machine: the test passes when
' Cloud.GetAvailableClouds returns without throwing, and fails with the full exception text as the
' problem description.
Imports System.Net.PeerToPeer

Public Class QueryClouds
    Implements DependencyTest

    Public Function RunTest() As DependencyCheckResult Implements DependencyTest.RunTest
        Dim problem As System.Exception = Nothing
        Dim returnedItem As DependencyCheckResult = New DependencyCheckResult
        Try
            Cloud.GetAvailableClouds()
        Catch ex As Exception
            problem = ex
        End Try
        If Not problem Is Nothing Then
            returnedItem.pass = False
            returnedItem.ProblemDescription = problem.ToString
        Else
            returnedItem.pass = True
        End If
        Return returnedItem
    End Function

End Class
