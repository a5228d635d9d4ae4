''' <summary>
''' Class for checking the registry for the presence and/or absence of
''' arbitrary values as needed.
''' </summary>
Public Class PolicyCheck
    Implements DependencyTest

    Private regKeyField, valName As String
    Private allowedValue, forbiddenVal As Object

    ''' <summary>
    ''' Creates a class containing the desired key name in the registry
    ''' together with the allowed and forbidden values.
    ''' </summary>
    ''' <param name="RegKey">Full registry key name, including the hives.
    ''' E.g. Computer\HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System\,
    ''' </param>
    ''' <param name="Value_Name"></param>
    ''' <param name="desiredValue">Desired Value. If not provided, will check that the variable name
    ''' is not present.</param>
    ''' <param name="forbiddenValue">Any forbidden value.</param>
    ''' <remarks>desiredValue and forbidden value cannot both be supplied. Doing so will lead to an exception.
    ''' If neither is supplied, this will not work at all.</remarks>
    Public Sub New(ByVal RegKey As String, ByVal Value_Name As String, ByVal desiredValue As Object,
                   ByVal forbiddenValue As Object)
        regKeyField = RegKey
        valName = Value_Name
        allowedValue = desiredValue
        forbiddenVal = forbiddenValue

        If (Not forbiddenVal Is Nothing) And (Not allowedValue Is Nothing) Then
            Throw New Exception("Pick between either looking for a desired value or preventing a forbidden value; not both!!")
        End If

    End Sub

    ''' <summary>
    ''' Runs the test and reports the result.
    ''' </summary>
    ''' <returns>Result of the test.</returns>
    Public Function RunTest() As DependencyCheckResult Implements DependencyTest.RunTest
        ' The key name must begin with a hive name such as HKEY_LOCAL_MACHINE. A missing key or
        ' missing value both give Nothing here, because the default passed is Nothing.
        Dim res As Object = Microsoft.Win32.Registry.GetValue(regKeyField, valName, Nothing)
        Dim returnedItem As DependencyCheckResult = New DependencyCheckResult

        ' Policy not present.
        ' This will pass for the "absence of a value" situation also.
        If res Is Nothing Then
            ' An absent entry passes at this point, but the checks below can still change the
            ' result.
            returnedItem.pass = True
        End If

        ' if an allowed value was specified.
        If Not allowedValue Is Nothing Then
            ' Want this one.
            If res = allowedValue Then
                returnedItem.pass = True
            Else
                ' Don't want anything else.
                returnedItem.pass = False
                returnedItem.ProblemDescription = regKeyField &
                    My.Resources.str_Require &
                    allowedValue.ToString &
                    My.Resources.str_ButIsCurrently &
                    Convert.ToString(res)
            End If

        End If
        ' If a forbidden value was entered.
        If Not forbiddenVal Is Nothing Then
            ' Specifically rule out one value...
            If res = forbiddenVal Then
                ' Fail if this is being used...
                returnedItem.pass = False
                returnedItem.ProblemDescription =
                    regKeyField &
                    My.Resources.str_PolicyValueIs &
                    forbiddenVal.ToString &
                    My.Resources.str_Forbidden
            Else
                ' Anything else is OK though.
                ' Possibly this should be an option.
                returnedItem.pass = True
            End If
        End If

        ' If neither value was supplied and the entry exists, pass keeps its default.
        Return returnedItem
    End Function


End Class
