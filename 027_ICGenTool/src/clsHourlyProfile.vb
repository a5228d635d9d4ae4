''' <summary>
''' Holds one 24-hour profile of Single values, one per hour, whose meaning depends on HPType. The
''' default Value property clamps each write to that type's range, and for types other than gain and
''' humidity it converts between stored and display temperature units unless noConvert is set. The
''' ValHr0 to ValHr23 string properties route each hour through Value, so bindings to them get the
''' same clamping and conversion. IsSimple, MaxValue, MinValue, GenerateScheduleName, AllIdentical
''' and IsTheSameAs read the stored array directly to classify, describe or compare the profile.
''' </summary>
Public Class clsHourlyProfile
    Private myName As String
    Private myGUID As String
    ''' <summary>
    ''' Indexes 0 to 23 are the hours of the day; an index outside that range makes Value throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private myValues(23) As Single
    Private myHPType As Short = 1
    'Day = 1
    'Temp = 2
    'Frac = 3

    Public Property HPType As Short
        Get
            HPType = myHPType
        End Get
        Set(ByVal value As Short)
            myHPType = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = myName
        End Get
        Set(ByVal value As String)
            myName = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            GUID = myGUID
        End Get
        Set(ByVal value As String)
            myGUID = value
        End Set
    End Property

    Default Public Property Value(ByVal Index As Short) As Single
        Get
            ' Any HPType other than gain or humidity is treated as a temperature and passed
            ' through the converter with arguments 0 and -1, the reverse of the -1 and 0 the
            ' setter uses.
            If noConvert OrElse myHPType = HrlyProfType.GainProf OrElse myHPType = HrlyProfType.HumidPrf Then   'noConvert is used to display the unit, as defined in the registry
                Value = myValues(Index)
            Else
                Value = CSng(Converter.GetValueByValue(myValues(Index), UnitTypeEnum.kTemperatureUnitType, 0, -1))
            End If
        End Get
        Set(ByVal value As Single)
            ' Each branch clamps to its type's range before storing; if HPType matches none of the
            ' three branches, the write is dropped and the hour keeps its old value.
            If myHPType = HrlyProfType.GainProf Then
                If value < 0 Then
                    myValues(Index) = 0
                Else
                    myValues(Index) = value
                End If
            ElseIf myHPType = HrlyProfType.ThermoPrf Then
                If noConvert = False Then   'noConvert is used to display the unit, as defined in the registry
                    ' Typed temperatures are converted to the stored unit before clamping, so the
                    ' -50 to 150 limits apply to the stored value, not the typed one.
                    value = CSng(Converter.GetValueByString(value.ToString, UnitTypeEnum.kTemperatureUnitType, -1, 0))
                End If
                If value < -50 Then
                    myValues(Index) = -50
                ElseIf value > 150 Then
                    myValues(Index) = 150
                Else
                    myValues(Index) = value
                End If
            ElseIf myHPType = HrlyProfType.HumidPrf Then
                If value < 0 Then
                    myValues(Index) = 0
                ElseIf value > 100 Then
                    myValues(Index) = 100
                Else
                    myValues(Index) = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' These hourly properties go through Value both ways, so temperatures come out in, and are typed in, the display unit.
    ''' </summary>
    Public Property ValHr0() As String
        Get
            ValHr0 = Value(0)
        End Get
        Set(ByVal value As String)
            ' Me.Value names the default property because the bare name value here is the setter's
            ' String parameter; that string is converted implicitly to Single, and non-numeric
            ' text throws InvalidCastException.
            Me.Value(0) = value
        End Set
    End Property

    Public Property ValHr1() As String
        Get
            ValHr1 = Value(1)
        End Get
        Set(ByVal value As String)
            Me.Value(1) = value
        End Set
    End Property

    Public Property ValHr2() As String
        Get
            ValHr2 = Value(2)
        End Get
        Set(ByVal value As String)
            Me.Value(2) = value
        End Set
    End Property

    Public Property ValHr3() As String
        Get
            ValHr3 = Value(3)
        End Get
        Set(ByVal value As String)
            Me.Value(3) = value
        End Set
    End Property

    Public Property ValHr4() As String
        Get
            ValHr4 = Value(4)
        End Get
        Set(ByVal value As String)
            Me.Value(4) = value
        End Set
    End Property

    Public Property ValHr5() As String
        Get
            ValHr5 = Value(5)
        End Get
        Set(ByVal value As String)
            Me.Value(5) = value
        End Set
    End Property

    Public Property ValHr6() As String
        Get
            ValHr6 = Value(6)
        End Get
        Set(ByVal value As String)
            Me.Value(6) = value
        End Set
    End Property

    Public Property ValHr7() As String
        Get
            ValHr7 = Value(7)
        End Get
        Set(ByVal value As String)
            Me.Value(7) = value
        End Set
    End Property

    Public Property ValHr8() As String
        Get
            ValHr8 = Value(8)
        End Get
        Set(ByVal value As String)
            Me.Value(8) = value
        End Set
    End Property

    Public Property ValHr9() As String
        Get
            ValHr9 = Value(9)
        End Get
        Set(ByVal value As String)
            Me.Value(9) = value
        End Set
    End Property

    Public Property ValHr10() As String
        Get
            ValHr10 = Value(10)
        End Get
        Set(ByVal value As String)
            Me.Value(10) = value
        End Set
    End Property

    Public Property ValHr11() As String
        Get
            ValHr11 = Value(11)
        End Get
        Set(ByVal value As String)
            Me.Value(11) = value
        End Set
    End Property

    Public Property ValHr12() As String
        Get
            ValHr12 = Value(12)
        End Get
        Set(ByVal value As String)
            Me.Value(12) = value
        End Set
    End Property

    Public Property ValHr13() As String
        Get
            ValHr13 = Value(13)
        End Get
        Set(ByVal value As String)
            Me.Value(13) = value
        End Set
    End Property

    Public Property ValHr14() As String
        Get
            ValHr14 = Value(14)
        End Get
        Set(ByVal value As String)
            Me.Value(14) = value
        End Set
    End Property

    Public Property ValHr15() As String
        Get
            ValHr15 = Value(15)
        End Get
        Set(ByVal value As String)
            Me.Value(15) = value
        End Set
    End Property

    Public Property ValHr16() As String
        Get
            ValHr16 = Value(16)
        End Get
        Set(ByVal value As String)
            Me.Value(16) = value
        End Set
    End Property

    Public Property ValHr17() As String
        Get
            ValHr17 = Value(17)
        End Get
        Set(ByVal value As String)
            Me.Value(17) = value
        End Set
    End Property

    Public Property ValHr18() As String
        Get
            ValHr18 = Value(18)
        End Get
        Set(ByVal value As String)
            Me.Value(18) = value
        End Set
    End Property

    Public Property ValHr19() As String
        Get
            ValHr19 = Value(19)
        End Get
        Set(ByVal value As String)
            Me.Value(19) = value
        End Set
    End Property

    Public Property ValHr20() As String
        Get
            ValHr20 = Value(20)
        End Get
        Set(ByVal value As String)
            Me.Value(20) = value
        End Set
    End Property

    Public Property ValHr21() As String
        Get
            ValHr21 = Value(21)
        End Get
        Set(ByVal value As String)
            Me.Value(21) = value
        End Set
    End Property

    Public Property ValHr22() As String
        Get
            ValHr22 = Value(22)
        End Get
        Set(ByVal value As String)
            Me.Value(22) = value
        End Set
    End Property

    Public Property ValHr23() As String
        Get
            ValHr23 = Value(23)
        End Get
        Set(ByVal value As String)
            Me.Value(23) = value
        End Set
    End Property

    ''' <summary>
    ''' True when the day has at most two distinct values and changes value at most twice. Example:
    ''' 5 for hours 0-7, 20 for 8-17 and 5 for 18-23 gives two values and two transitions, so True;
    ''' a 30 at hour 20 would fail the first loop.
    ''' </summary>
    Public Function IsSimple() As Boolean
        Dim FirstValue As Single = myValues(0)
        ' -99999 marks that no second distinct value has been seen yet.
        Dim SecondValue As Single = -99999
        Dim i As Integer

        For i = 1 To 23
            If myValues(i) <> FirstValue Then
                If SecondValue = -99999 Then
                    SecondValue = myValues(i)
                ElseIf myValues(i) <> SecondValue Then
                    Return False
                End If
            End If
        Next

        'now count transitions.  There must be two or less if it is simple.
        Dim CountTransitions As Integer = 0
        ' Two values alone are not enough: alternating 5, 20, 5, 20 passes the first loop but has
        ' more than two transitions and is rejected here.
        For i = 1 To 23
            If myValues(i) <> myValues(i - 1) Then
                CountTransitions += 1
                If CountTransitions > 2 Then
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    Public Function MaxValue() As Single
        ' Starts below every value the setter can store (its lowest clamp is -50), so the first
        ' hour always replaces it.
        Dim Max As Single = -99999
        Dim i As Integer

        For i = 0 To 23
            If myValues(i) > Max Then Max = myValues(i)
        Next

        MaxValue = Max
    End Function

    Public Function MinValue() As Single
        Dim Min As Single = 99999
        Dim i As Integer

        For i = 0 To 23
            If myValues(i) < Min Then Min = myValues(i)
        Next

        MinValue = Min
    End Function

    ''' <summary>
    ''' With InvertValues the maximum counts as on and the minimum as off, otherwise the reverse.
    ''' Example, inverted: 0 for hours 0-7, 1 for 8-17, 0 for 18-23 gives on = 1 and off = 0; hour 0
    ''' is off, so start 24 and end 0; the change at 8 sets start 8, the change at 18 sets end 18.
    ''' </summary>
    Public Function GenerateScheduleName(ByVal InvertValues As Boolean) As String
        Dim OffPeriodValue As Single
        Dim OnPeriodValue As Single

        If InvertValues Then
            OffPeriodValue = MinValue()
            OnPeriodValue = MaxValue()
        Else
            OnPeriodValue = MinValue()
            OffPeriodValue = MaxValue()
        End If

        Dim OnPeriodStart As Integer
        Dim OnPeriodEnd As Integer
        ' A day whose values are all equal has min = max, so hour 0 matches and the whole day, 0
        ' to 24, is reported as on.
        If myValues(0) = OnPeriodValue Then
            OnPeriodStart = 0
            OnPeriodEnd = 24
        Else
            OnPeriodStart = 24
            OnPeriodEnd = 0
        End If

        ' A change to the off value sets the end and any other change sets the start; with more
        ' than two values, the last such change wins.
        For i As Integer = 1 To 23
            If myValues(i) <> myValues(i - 1) Then
                If myValues(i) = OffPeriodValue Then
                    OnPeriodEnd = i
                Else
                    OnPeriodStart = i
                End If
            End If
        Next

        ' The end hour is passed as the first format argument and the start hour as the second.
        Return FmtStr("FMT_ScheduleStartToEnd", CStr(OnPeriodEnd), CStr(OnPeriodStart))

    End Function


    ''' <summary>
    ''' Uses exact comparison of neighbouring stored hours, unlike the 0.01 passed to IsWithin in
    ''' IsTheSameAs.
    ''' </summary>
    Public Function AllIdentical() As Boolean
        For i As Integer = 1 To 23
            If myValues(i) <> myValues(i - 1) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares the stored arrays hour by hour, so units and noConvert play no part; name, GUID and
    ''' HPType are not compared, and a Nothing testProf throws NullReferenceException.
    ''' </summary>
    Public Function IsTheSameAs(ByVal testProf As clsHourlyProfile) As Boolean
        For i As Integer = 0 To 23
            If Not IsWithin(0.01, myValues(i), testProf.myValues(i)) Then Return False
        Next
        Return True
    End Function
End Class
