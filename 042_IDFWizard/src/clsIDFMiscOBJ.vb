''' <summary>
''' Defines model classes for schedules, constructions and shading. clsIDFAnnualSchedule keeps a
''' fixed array of 8760 yearly values behind its default Item property, next to several lists
''' describing the week schedules that make up the year. clsIDFConstruction stores its layers as
''' parallel lists of material names and indices, can copy another construction with its layers
''' reversed, and sums layer thicknesses from the project's material, pane and gas lists.
''' clsIDFDayScheduleCompact turns a short list of until-time entries into 24 hourly values, either
''' hour by hour or by averaging per-minute values. The other day classes simply hold 24 hourly
''' numbers.
''' </summary>
Public Class clsIDFAnnualSchedule
    Private myName As String
    Private myAllValuesIdentical As Boolean
    Private myScheduleTypeLimits As String
    Private myWScheds As New List(Of clsIDFWeekScheduleCompact)
    ''' <summary>
    ''' Indices run from 0 to 8759. Item passes its index straight to this array, so anything
    ''' outside that range throws IndexOutOfRangeException.
    ''' </summary>
    Private myYearlyValues(8759) As Single
    Private myIdentifiers As New List(Of Long)
    Private myMaxValue As Single
    Private myASType As Short
    Private myFlagExtra As Integer = 0
    ''' <summary>
    ''' Nothing here keeps these five week-schedule lists the same length or in step; each is filled
    ''' on its own through its property.
    ''' </summary>
    Private myWeekSchedNames As New List(Of String)
    Private myWeekSchedIndices As New List(Of Long)
    Private myWSEndMDay As New List(Of Long)
    Private myWSEndMonth As New List(Of Long)
    Private myWSEndYDay As New List(Of Long)

    Private myColumnNo As Short
    Private myFilePath As String
    Private mySkipRows As Short
    Public Property Name As String
        Get
            Return Me.myName
        End Get
        Set(value As String)
            Me.myName = value
        End Set
    End Property
    Public Property AllValuesIdentical As Boolean
        Get
            Return myAllValuesIdentical
        End Get
        Set(value As Boolean)
            myAllValuesIdentical = value
        End Set
    End Property
    Public Property ColumnNo As Short
        Get
            Return myColumnNo
        End Get
        Set(value As Short)
            myColumnNo = value
        End Set
    End Property
    Public Property FilePath As String
        Get
            Return myFilePath
        End Get
        Set(value As String)
            myFilePath = value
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
    Public ReadOnly Property Identifiers As List(Of Long)
        Get
            Return myIdentifiers
        End Get
    End Property

    Public Property MaxValue As Single
        Get
            Return Me.myMaxValue
        End Get
        Set(value As Single)
            Me.myMaxValue = value
        End Set
    End Property
    Public Property ScheduleTypeLimits As String
        Get
            Return myScheduleTypeLimits
        End Get
        Set(value As String)
            myScheduleTypeLimits = value
        End Set
    End Property
    Public Property SkipRows As Short
        Get
            Return mySkipRows
        End Get
        Set(value As Short)
            mySkipRows = value
        End Set
    End Property
    Public Property ASType As Short
        Get
            Return myASType
        End Get
        Set(value As Short)
            myASType = value
        End Set
    End Property
    Public ReadOnly Property WeekSchedIndices As List(Of Long)
        Get
            Return Me.myWeekSchedIndices
        End Get
    End Property
    Public ReadOnly Property WeekSchedNames As List(Of String)
        Get
            Return Me.myWeekSchedNames
        End Get
    End Property
    Public ReadOnly Property WScheds As List(Of clsIDFWeekScheduleCompact)
        Get
            Return myWScheds
        End Get
    End Property
    Public ReadOnly Property WSEndMDay As List(Of Long)
        Get
            Return myWSEndMDay
        End Get
    End Property
    Public ReadOnly Property WSEndMonth As List(Of Long)
        Get
            Return myWSEndMonth
        End Get
    End Property
    Public ReadOnly Property WSEndYDay As List(Of Long)
        Get
            Return myWSEndYDay
        End Get
    End Property
    Default Public Property Item(Index As Long) As Single
        Get
            Return myYearlyValues(Index)
        End Get
        Set(value As Single)
            myYearlyValues(Index) = value
        End Set
    End Property

End Class
Public Class clsIDFConstruction
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies the flags and layers of OrigConstr; the extra export data and DuplicateForSplit are
    ''' not copied and start at their defaults. With reverseMat True the layer order flips, so names
    ''' A, B, C become C, B, A, and the indices follow the same order.
    ''' </summary>
    Public Sub New(OrigConstr As clsIDFConstruction, reverseMat As Boolean)
        Me.Name = OrigConstr.Name
        Me.IsIRT = OrigConstr.IsIRT
        Me.AddHtResolved = OrigConstr.AddHtResolved
        Me.IsExposedOrGround = OrigConstr.IsExposedOrGround
        Me.IsGlass = OrigConstr.IsGlass
        Me.IsUsed = OrigConstr.IsUsed
        Me.IsSimpleGlazing = OrigConstr.IsSimpleGlazing
        ' lastind is -1 for a construction with no layers, so neither loop runs and the copy
        ' starts empty.
        Dim lastind As Long = OrigConstr.MaterialName.Count - 1
        If reverseMat Then
            For lind = lastind To 0 Step -1
                Me.MaterialName.Add(OrigConstr.MaterialName(lind))
                ' An index is copied only where the original has one at that position, so a
                ' construction whose MaterialIndex is still empty copies its names alone.
                If OrigConstr.MaterialIndex.Count > lind Then
                    Me.MaterialIndex.Add(OrigConstr.MaterialIndex(lind))
                End If
            Next
        Else
            For lind = 0 To lastind
                Me.MaterialName.Add(OrigConstr.MaterialName(lind))
                If OrigConstr.MaterialIndex.Count > lind Then
                    Me.MaterialIndex.Add(OrigConstr.MaterialIndex(lind))
                End If
            Next
        End If
    End Sub
    Private myName As String
    Private myIsGlass As Boolean
    Private myMaterialIndex As New List(Of Long)
    Private myMaterialName As New List(Of String)
    Private myIsIRT As Boolean
    Private myAddHTResolved As Boolean
    Private myIsExposedOrGround As Boolean
    Private myIsUsed As Boolean
    Private myIsSimpleGlazing As Boolean
    ''' <summary>
    ''' Positions 0, 1 and 2 back the conductance, exterior emissivity and exterior solar
    ''' absorptance properties.
    ''' </summary>
    Private myExtraExportData(3) As Single
    ''' <summary>
    ''' A public field that the copy constructor leaves False in the copy.
    ''' </summary>
    Public DuplicateForSplit As Boolean = False
    Public Property Name As String
        Get
            Return Me.myName
        End Get
        Set(value As String)
            Me.myName = value
        End Set
    End Property
    Public Property AddHtResolved As Boolean
        Get
            Return Me.myAddHTResolved
        End Get
        Set(value As Boolean)
            Me.myAddHTResolved = value
        End Set
    End Property
    Public Property IsExposedOrGround As Boolean
        Get
            Return Me.myIsExposedOrGround
        End Get
        Set(value As Boolean)
            Me.myIsExposedOrGround = value
        End Set
    End Property
    Public Property IsGlass As Boolean
        Get
            Return Me.myIsGlass
        End Get
        Set(value As Boolean)
            Me.myIsGlass = value
        End Set
    End Property
    Public Property IsIRT As Boolean
        Get
            Return Me.myIsIRT
        End Get
        Set(value As Boolean)
            Me.myIsIRT = value
        End Set
    End Property
    Public Property IsSimpleGlazing As Boolean
        Get
            Return Me.myIsSimpleGlazing
        End Get
        Set(value As Boolean)
            Me.myIsSimpleGlazing = value
        End Set
    End Property
    Public Property IsUsed As Boolean
        Get
            Return Me.myIsUsed
        End Get
        Set(value As Boolean)
            Me.myIsUsed = value
        End Set
    End Property
    Public ReadOnly Property MaterialIndex As List(Of Long)
        Get
            Return Me.myMaterialIndex
        End Get
    End Property
    Public ReadOnly Property MaterialName As List(Of String)
        Get
            Return Me.myMaterialName
        End Get
    End Property
    Public Property ExtraExportDataConductance As Single
        Get
            Return Me.myExtraExportData(0)
        End Get
        Set(value As Single)
            Me.myExtraExportData(0) = value
        End Set
    End Property
    Public Property ExtraExportDataExtEmissivity As Single
        Get
            Return Me.myExtraExportData(1)
        End Get
        Set(value As Single)
            Me.myExtraExportData(1) = value
        End Set
    End Property
    Public Property ExtraExportDataExtSolarAbs As Single
        Get
            Return Me.myExtraExportData(2)
        End Get
        Set(value As Single)
            Me.myExtraExportData(2) = value
        End Set
    End Property
    ''' <summary>
    ''' Removes the same position from both lists so names and indices stay paired. The index list
    ''' goes first, so an out-of-range position throws before any name is removed.
    ''' </summary>
    Public Sub RemoveLayer(RIndex As Long)
        Me.myMaterialIndex.RemoveAt(RIndex)
        Me.myMaterialName.RemoveAt(RIndex)
    End Sub
    ''' <summary>
    ''' Sums layer thicknesses, looking each layer up by position in PM.IDF.Materials through
    ''' MaterialIndex, so those indices must match that list's order. An IRT construction gives 0,
    ''' and IRT layers add nothing. Example: layers of 0.1, 0.05 and one IRT layer give 0.15.
    ''' Glazing layers index PM.IDF.Panes (even positions) and PM.IDF.WindowGases (odd positions),
    ''' as ProcessConstruction sets them; simple glazing has no thickness.
    ''' </summary>
    Public Function ThicknessM(PM As clsProjectManager) As Single
        If IsIRT OrElse IsSimpleGlazing Then Return 0.0F
        Dim totalThick As Single = 0.0F
        Dim mymat As clsIDFMaterial
        ' Loops over MaterialIndex, not MaterialName, so a construction whose indices are not yet
        ' filled gives 0 however many names it has.
        For idx As Integer = 0 To Me.myMaterialIndex.Count - 1
            Dim MInd As Long = Me.myMaterialIndex(idx)
            If IsGlass Then
                totalThick += If(idx Mod 2 = 0, PM.IDF.Panes(MInd).Thickness, PM.IDF.WindowGases(MInd).Thickness)
                Continue For
            End If
            mymat = PM.IDF.Materials(MInd)
            If Not mymat.IsIRT Then totalThick += mymat.Thickness
        Next idx
        Return totalThick

    End Function
End Class

''' <summary>
''' Holds a day number with 24 proportions, one per hour slot from 0 to 23; it has no logic.
''' </summary>
Public Class clsIDFDayShading
    Public Day As Integer
    Public Proportions(23) As Single
End Class
Public Class clsIDFDayScheduleOther
    Private myName As String
    ''' <summary>
    ''' Holds 24 slots for hours 0 to 23. The default HourValues property reads and writes them
    ''' directly and throws outside that range.
    ''' </summary>
    Private myHourValues(23) As Single
    Public Property Name As String
        Get
            Return Me.myName
        End Get
        Set(value As String)
            Me.myName = value
        End Set
    End Property

    Default Public Property HourValues(Index As Long) As Single
        Get
            Return Me.myHourValues(Index)
        End Get
        Set(value As Single)
            Me.myHourValues(Index) = value
        End Set
    End Property

End Class
Public Class clsIDFDayScheduleCompact
    Private myName As String
    Private myDayTypesString As String
    Private myDoInterpolate As Boolean
    ''' <summary>
    ''' Hours, Minutes and Values are parallel lists: entry i holds Values(i) until
    ''' Hours(i):Minutes(i), and entries must be in ascending time order.
    ''' </summary>
    Private myHours As New List(Of Long)
    Private myMinutes As New List(Of Long)
    Private myValues As New List(Of Single)
    Private myHourValues(23) As Single
    ''' <summary>
    ''' Holds eleven flags, read and written by index 0 to 10 through OnDayTypes.
    ''' </summary>
    Private myOnDayTypes(10) As Boolean
    Public Property Name As String
        Get
            Return Me.myName
        End Get
        Set(value As String)
            Me.myName = value
        End Set
    End Property

    Public Property DayTypesString As String
        Get
            Return Me.myDayTypesString
        End Get
        Set(value As String)
            Me.myDayTypesString = value
        End Set
    End Property

    Public Property DoInterpolate As Boolean
        Get
            Return Me.myDoInterpolate
        End Get
        Set(value As Boolean)
            Me.myDoInterpolate = value
        End Set
    End Property

    Public ReadOnly Property Hours As List(Of Long)
        Get
            Return Me.myHours
        End Get
    End Property

    Default Public Property HourValues(Index As Long) As Single
        Get
            Return Me.myHourValues(Index)
        End Get
        Set(value As Single)
            Me.myHourValues(Index) = value
        End Set
    End Property

    Public ReadOnly Property Minutes As List(Of Long)
        Get
            Return Me.myMinutes
        End Get
    End Property

    Public Property OnDayTypes(Index As Long) As Boolean
        Get
            Return myOnDayTypes(Index)
        End Get
        Set(value As Boolean)
            myOnDayTypes(Index) = value
        End Set
    End Property

    Public ReadOnly Property Values As List(Of Single)
        Get
            Return Me.myValues
        End Get
    End Property

    ''' <summary>
    ''' Needs at least one entry, since with none the first lookup in Hours throws, and the entries
    ''' must be sorted by end time. MinIndex only moves forward, so each entry covers the slots
    ''' before its end time, and the last entry covers everything after the one before it, whatever
    ''' its own end time. With DoInterpolate the result replaces Values with 24 hourly averages and
    ''' leaves HourValues untouched. Without it, HourValues gets the hourly result and Values stays
    ''' as given.
    ''' </summary>
    Public Sub CalculateHourlyValues()

        Dim MinIndex As Long = 0
        Dim MaxIndex As Long = Me.myValues.Count - 1
        Dim DoneFlag As Boolean = False
        If Me.myDoInterpolate Then
            ' Holds one value per minute of the day, 1440 in all, at indices 0 to 1439.
            Dim ArrTemp(1439) As Single
            For MinCnt As Long = 0 To 1439
                DoneFlag = False
                Do Until DoneFlag
                    ' The last entry is tested first, so once reached it fills every remaining
                    ' slot and MinIndex can never run past the list.
                    If MinIndex = MaxIndex Then
                        ArrTemp(MinCnt) = myValues(MinIndex)
                        DoneFlag = True
                    ElseIf MinCnt >= myHours(MinIndex) * 60 + myMinutes(MinIndex) Then
                        MinIndex += 1
                    Else
                        ArrTemp(MinCnt) = myValues(MinIndex)
                        DoneFlag = True
                    End If
                Loop
            Next MinCnt
            ' Values is replaced by 24 hourly averages while Hours and Minutes keep their old
            ' entries, so after this branch the three lists no longer line up by position.
            myValues.Clear()
            For HOfDayCnt As Long = 0 To 23
                Dim TempFirstMin As Long = HOfDayCnt * 60
                Dim TempSingle As Single = 0.0F
                For MinCnt As Long = TempFirstMin To TempFirstMin + 59
                    ' Each minute adds a sixtieth of its value, giving the mean over the hour.
                    TempSingle = TempSingle + ArrTemp(MinCnt) / 60.0F
                Next MinCnt
                myValues.Add(TempSingle)
            Next HOfDayCnt

        Else
            For HourCnt As Long = 0 To 23
                DoneFlag = False
                Do Until DoneFlag
                    If MinIndex = MaxIndex Then
                        Me.HourValues(HourCnt) = Me.myValues(MinIndex)
                        DoneFlag = True
                    ElseIf HourCnt >= Me.myHours(MinIndex) Then
                        MinIndex += 1
                    Else
                        Me.HourValues(HourCnt) = Me.myValues(MinIndex)
                        DoneFlag = True
                    End If
                Loop
            Next HourCnt
        End If
    End Sub
End Class
