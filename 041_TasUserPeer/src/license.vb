''' <summary>
''' Runs a timer that checks license state set elsewhere and ends the process when the checks fail.
''' setOK counts failures and resets the count to zero on success. LicenseCheck2 stores a manual
''' result and raises ManualCheckResultChanged.
''' </summary>
Public Module license
    Private _licenseCheck2 As Boolean = False
    Private _startTime As DateTime = DateTime.Now
    Private _licenseFailCount As Integer = 0
    Private WithEvents checkTimer As Timer
    Public Sub setOK(ByVal ok As Boolean)
        If ok = True Then
            _licenseFailCount = 0
        Else
            _licenseFailCount = _licenseFailCount + 1
        End If
    End Sub

    Public Event ManualCheckResultChanged(ByVal [bool] As Object)

    Private Sub checkval() Handles checkTimer.Tick
        checkTimer.Stop()
        ' The count reaches six only after six failures with no success between them.
        If _licenseFailCount > 5 Then
            ' We've checked several times, and we've failed, exit.
            System.Environment.FailFast("")
        End If
        ' The time limit is drawn again on every tick, at 4 to 6 minutes plus 10 to 54 seconds.
        If (DateTime.Now.Subtract(_startTime)) > New TimeSpan(0, (New Random()).Next(4, 7), (New Random()).Next(10, 55)) AndAlso (Not _licenseCheck2) Then
            System.Environment.FailFast("")
        End If

        checkTimer.Start()
    End Sub

    Sub New()
        checkTimer = New Timer
        ' The interval is 30 to 99 seconds and is fixed once, when the module is initialised.
        checkTimer.Interval = (New Random()).Next(30, 100) * 1000
        checkTimer.Start()
    End Sub

    Public Property LicenseCheck2 As Boolean
        Get
            Return _licenseCheck2
        End Get
        Set(ByVal Value As Boolean)
            _licenseCheck2 = Value
            RaiseEvent ManualCheckResultChanged(_licenseCheck2)
        End Set
    End Property

End Module
