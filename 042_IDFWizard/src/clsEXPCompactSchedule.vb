''' <summary>
''' Holds a named schedule as a list of Through strings plus a list of HourValPairList blocks, each
''' block pairing hour strings with single-precision values by position. Length counts the Through
''' entries while SubLength reads one HourInfo block, and nothing here keeps those two lists the
''' same size, since callers fill both through the exposed lists. Scaling and zeroing pass down to
''' every block and change values in place, leaving hour strings as they are.
''' </summary>
Public Class clsEXPCompactSchedule
    Private myName As String
    Private mySchedTypeLimits As String
    Private myThrough As New List(Of String)
    Private myHourInfo As New List(Of HourValPairList)
    Private myIgnoreMe As Boolean = False
    Private myFlagExtra As Integer = 0

    Public Property Name As String
        Get
            Return myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property

    Public Property SchedTypeLimits As String
        Get
            Return mySchedTypeLimits
        End Get
        Set(value As String)
            mySchedTypeLimits = value
        End Set
    End Property
    Public ReadOnly Property Through As List(Of String)
        Get
            Return myThrough
        End Get
    End Property

    Public ReadOnly Property HourInfo As List(Of HourValPairList)
        Get
            Return myHourInfo
        End Get
    End Property

    Public Property IgnoreMe As Boolean
        Get
            Return myIgnoreMe
        End Get
        Set(value As Boolean)
            myIgnoreMe = value
        End Set
    End Property

    Public Property FlagExtra As Integer
        Get
            Return myFlagExtra
        End Get
        Set(value As Integer)
            myFlagExtra = value
        End Set
    End Property

    ''' <summary>
    ''' Any exception, such as an index outside HourInfo or one too large for the list's Integer
    ''' index, is caught and turned into -2, which no real count can be.
    ''' </summary>
    Public Function SubLength(Index As Long) As Long
        Try
            Return myHourInfo(Index).Length
        Catch
            Return -2
        End Try
    End Function

    Public Function Length() As Long
        Return myThrough.Count
    End Function

    ''' <summary>
    ''' Multiplies in place, so calls compound: a factor of 0.5 applied twice turns 20 into 5.
    ''' </summary>
    Public Sub ApplyFactorToAllValues(myFactor As Single)
        For Each HVPL In myHourInfo
            HVPL.ApplyFactorToAllValues(myFactor)
        Next
    End Sub

    Public Sub ZeroAllValues()
        For Each HVPL In myHourInfo
            HVPL.ZeroAllValues()
        Next
    End Sub

End Class

''' <summary>
''' Hours and values are two lists aligned by position. Add is the only member here that grows both
''' together, so writing to Hour or HrValue directly can leave them different lengths.
''' </summary>
Public Class HourValPairList
    Private myHours As New List(Of String)
    Private myHrValues As New List(Of Single)

    Public ReadOnly Property Hour As List(Of String)
        Get
            Return myHours
        End Get
    End Property

    Public ReadOnly Property HrValue As List(Of Single)
        Get
            Return myHrValues
        End Get
    End Property

    Public Function Length() As Long
        Return myHrValues.Count
    End Function

    ''' <summary>
    ''' Profiles match only when both counts agree and every hour string and value agrees position
    ''' by position. Values compare exactly, so 0.5 and 0.5000001 differ. The loop runs over the
    ''' value count and reads hours at the same positions, so each hour list must be at least as
    ''' long as its value list.
    ''' </summary>
    Public Function HasSameProfile(othHVPL As HourValPairList) As Boolean
        If Length() <> othHVPL.Length() Then
            Return False
        End If
        For HCnt As Long = 0 To Length() - 1
            If myHours(HCnt) <> othHVPL.Hour(HCnt) Then Return False
            If myHrValues(HCnt) <> othHVPL.HrValue(HCnt) Then Return False
        Next HCnt
        Return True
    End Function

    Public Sub ApplyFactorToAllValues(myFactor As Single)
        For VCnt As Integer = 0 To myHrValues.Count - 1
            myHrValues(VCnt) *= myFactor
        Next VCnt
    End Sub

    Public Sub ZeroAllValues()
        For VCnt As Integer = 0 To myHrValues.Count - 1
            myHrValues(VCnt) = 0.0F
        Next VCnt
    End Sub

    Public Sub Add(hour As String, value As Single)
        myHours.Add(hour)
        myHrValues.Add(value)
    End Sub

End Class
