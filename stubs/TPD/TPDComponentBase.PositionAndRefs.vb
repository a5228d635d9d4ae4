' Stand-in for the host's TPD type library: what every object of a systems document shares
' (its place and direction on the schematic, the groups, schedule and fuel sources it is set to, its system).
Partial Public MustInherit Class TPDComponentBase
    ' Role ("HeatingGroup", "ElectricalGroup1", "FuelSource2" ...) -> object set to it.
    Friend ReadOnly Refs As New Dictionary(Of String, TPDComponentBase)
    Private pendingRefs As String

    Public Property PositionX As Integer
    Public Property PositionY As Integer
    Public Property Direction As tpdDirection

    Public Sub SetPosition(x As Integer, y As Integer)
        PositionX = x
        PositionY = y
    End Sub

    Public Sub SetDirection(direction As tpdDirection)
        Me.Direction = direction
    End Sub

    ''' <summary>The roles set on the object as the stand-in saves them ("role=GUID" separated by ";"); set to restore them.</summary>
    Public Property RefsText As String
        Get
            ResolveRefs()
            If Refs.Count = 0 Then Return Nothing
            Return String.Join(";", Refs.Select(Function(kv) kv.Key & "=" & kv.Value.GUID))
        End Get
        Set(value As String)
            Refs.Clear()
            pendingRefs = value
        End Set
    End Property

    ' Roles read from a file are found by GUID once the whole document stands.
    Private Sub ResolveRefs()
        If String.IsNullOrEmpty(pendingRefs) Then Return
        Dim root As TPDComponentBase = Me
        While root.Owner IsNot Nothing
            root = root.Owner
        End While
        Dim byGuid As New Dictionary(Of String, TPDComponentBase)
        Dim stack As New Stack(Of TPDComponentBase)
        stack.Push(root)
        While stack.Count > 0
            Dim c = stack.Pop()
            byGuid(c.GUID) = c
            For Each child In c.Children.Concat(c.Connections)
                stack.Push(child)
            Next
        End While
        For Each pair In pendingRefs.Split(";"c)
            Dim eq = pair.IndexOf("="c)
            Dim found As TPDComponentBase = Nothing
            If eq > 0 AndAlso byGuid.TryGetValue(pair.Substring(eq + 1), found) Then Refs(pair.Substring(0, eq)) = found
        Next
        pendingRefs = Nothing
    End Sub

    Friend Function GetRef(role As String) As TPDComponentBase
        ResolveRefs()
        Dim found As TPDComponentBase = Nothing
        Refs.TryGetValue(role, found)
        Return found
    End Function

    Friend Sub SetRef(role As String, item As Object)
        ResolveRefs()
        Dim old = GetRef(role)
        If old IsNot Nothing Then Links.Remove(old)
        If item Is Nothing Then
            Refs.Remove(role)
        Else
            Refs(role) = CType(item, TPDComponentBase)
            If Not Links.Contains(Refs(role)) Then Links.Add(Refs(role))
        End If
    End Sub

    ' The objects of the document set to this one in that role, in document order.
    Friend Function Members(role As String) As List(Of TPDComponentBase)
        Dim root As TPDComponentBase = Me
        While root.Owner IsNot Nothing
            root = root.Owner
        End While
        Dim found As New List(Of TPDComponentBase)
        Dim visit As Action(Of TPDComponentBase) = Nothing
        visit = Sub(c)
                    If c.GetRef(role) Is Me Then found.Add(c)
                    For Each child In c.Children
                        visit(child)
                    Next
                End Sub

        visit(root)
        Return found
    End Function

    Public Sub SetHeatingGroup(group As Object)
        SetRef("HeatingGroup", group)
    End Sub

    Public Sub RemoveHeatingGroup()
        SetRef("HeatingGroup", Nothing)
    End Sub

    Public Sub SetCoolingGroup(group As Object)
        SetRef("CoolingGroup", group)
    End Sub

    Public Sub RemoveCoolingGroup()
        SetRef("CoolingGroup", Nothing)
    End Sub

    Public Sub SetDHWGroup(group As Object)
        SetRef("DHWGroup", group)
    End Sub

    Public Sub RemoveDHWGroup()
        SetRef("DHWGroup", Nothing)
    End Sub

    Public Sub SetRefrigerantGroup(group As Object)
        SetRef("RefrigerantGroup", group)
    End Sub

    Public Sub SetFuelGroup(group As Object)
        SetRef("FuelGroup", group)
    End Sub

    Public Sub SetElectricalGroup1(group As Object)
        SetRef("ElectricalGroup1", group)
    End Sub

    Public Sub SetElectricalGroup2(group As Object)
        SetRef("ElectricalGroup2", group)
    End Sub

    Public Sub SetSchedule(schedule As Object)
        SetRef("Schedule", schedule)
    End Sub

    Public Sub RemoveSchedule()
        SetRef("Schedule", Nothing)
    End Sub

    ''' <summary>The fuel source of one of the component's fuel inputs (1-based).</summary>
    Public Sub SetFuelSource(index As Integer, source As Object)
        SetRef("FuelSource" & index, source)
    End Sub

    Public Function GetFuelSource(index As Integer) As FuelSource
        Return TryCast(GetRef("FuelSource" & index), FuelSource)
    End Function

    ''' <summary>The system the component stands in.</summary>
    Public Function GetSystem() As System
        Dim c = Owner
        While c IsNot Nothing AndAlso Not TypeOf c Is System
            c = c.Owner
        End While
        Return CType(c, System)
    End Function

    ' The design conditions the component's sized values are sized for.
    Private Function DesignConditions() As List(Of DesignConditionLoad)
        Dim found As New List(Of DesignConditionLoad)
        For Each p In Me.GetType().GetProperties().Where(Function(x) GetType(SizedVariable).IsAssignableFrom(x.PropertyType) AndAlso x.GetIndexParameters().Length = 0)
            Dim v = TryCast(p.GetValue(Me, Nothing), SizedVariable)
            If v IsNot Nothing Then found.AddRange(v.DesignConditions.Where(Function(d) Not found.Contains(d)))
        Next
        Return found
    End Function

    Public Function GetDesignConditionCount() As Integer
        Return DesignConditions().Count
    End Function

    Public Function GetDesignCondition(index As Integer) As DesignConditionLoad
        Return DesignConditions().ElementAtOrDefault(index - 1)
    End Function
End Class
