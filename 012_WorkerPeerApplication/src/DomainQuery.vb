Imports System.DirectoryServices.ActiveDirectory

''' <summary>
''' Simple GetComputerDomain call to see if the computer believes it is part of a domain or not.
''' </summary>
''' <remarks></remarks>
Public Class DomainQuery


    Private err As System.Exception = Nothing
    ''' <summary>
    ''' This is created once per instance, so repeated RunTest calls on one instance return the same
    ''' object.
    ''' </summary>
    Private result As DependencyCheckResult = New DependencyCheckResult

    Public Function RunTest() As DependencyCheckResult
        Try
            'http://stackoverflow.com/questions/3640171/check-if-application-is-part-of-a-domain-with-vb-net
            Dim d As Domain = Domain.GetComputerDomain()
            If d IsNot Nothing Then
                result.pass = True
            Else
                result.pass = False
            End If
            ' GetComputerDomain throws when the machine is not in a domain or the domain cannot be
            ' reached. The catch then uses that message.
            result.ProblemDescription = My.Resources.Resources.str_ComputerDomainCalled & d.Name
        Catch e As Exception
            result.pass = False
            err = e
            result.ProblemDescription = e.Message
        End Try
        Return result
    End Function

End Class
