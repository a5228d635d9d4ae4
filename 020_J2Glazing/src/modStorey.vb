' Groups the building's zones into storeys and keeps a tree of storeys and their zones in step
' with myJ2Building.Storeys. InitialiseStoreys clears the tree and calls GuessLevels. GuessLevels
' repeatedly takes the lowest zone that has no storey and attaches it to an existing storey whose
' Level is within 1.5 of the zone's lowest Z, or else creates a named storey for it. Each
' assignment is mirrored as a StZoneNode under the storey's StoreyNode. AddStorey and the remove
' path edit the same list and tree, and isInitialised records that initialisation has run.
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

Module modStorey

    ''' <summary>
    ''' Top-level nodes are StoreyNode objects tagged with their clsJ2Storey, and GuessLevels finds
    ''' a storey's node by comparing Tag by reference.
    ''' </summary>
    Public storeyModelField As New TreeModel

    Private isInitialisedField As Boolean = False

    Public Property isInitialised As Boolean
        Get
            Return isInitialisedField
        End Get
        Set(value As Boolean)
            isInitialisedField = value
        End Set
    End Property

    Public Function InitialiseStoreys() As Boolean

        ' Only the tree nodes are cleared, while storeys and zone assignments already on
        ' myJ2Building are kept. GuessLevels places only zones that still have no storey, so an
        ' existing storey regains a node only if a zone is placed on it.
        storeyModelField.Nodes.Clear()

        GuessLevels()

        myMainForm.tvaStoreys.Model = storeyModelField

        isInitialised = True

        Return True

    End Function

    ''' <summary>
    ''' The untyped parameter is converted with CBool; when true, only zones without a storey are
    ''' considered. Returns 999999 if no zone qualifies.
    ''' </summary>
    Public Function FindLowestBuildingZ(checkonlystoreyless) As Single

        Dim myVal As Single = 999999.0#

        For Each myZone As clsJ2Zone In myJ2Building.AllZones
            If CBool(checkonlystoreyless) = True Then
                If myZone.Storey Is Nothing Then
                    If myZone.LowestZ < myVal Then myVal = myZone.LowestZ
                End If
            Else
                If myZone.LowestZ < myVal Then myVal = myZone.LowestZ
            End If
        Next
        Return myVal
    End Function

    Sub GuessLevels()
        'go through the zones, find the lowest z coordinate 
        Dim lowestZ As Single = 99999.0#
        Dim lowestZonPtr As clsJ2Zone = Nothing

' Each pass rescans from the start. It either assigns the lowest unassigned zone or adds a missing
' storey node, and the loop ends once no unassigned zone is found. A zone whose LowestZ is not
' below 99999 is never selected. Because the comparison is strict, ties go to the first zone in
' AllZones.
AGAIN:
        lowestZonPtr = Nothing
        lowestZ = 99999.0#
        For Each myZone As clsJ2Zone In myJ2Building.AllZones
            If myZone.Storey Is Nothing Then
                If myZone.LowestZ < lowestZ Then
                    lowestZ = myZone.LowestZ
                    lowestZonPtr = myZone
                End If
            End If
        Next
        If lowestZonPtr Is Nothing Then Exit Sub

        'search for possible levels to add the zone to
        Dim targetStorey As clsJ2Storey = Nothing
        ' A matching storey may have no node in this tree yet. In that case a node is added and
        ' the pass repeats, after which the node is found and the zone attached to it.
        If FindClosestStorey(lowestZonPtr, targetStorey) = True Then
            For Each myj2Node As StoreyNode In storeyModelField.Nodes
                If myj2Node.Tag Is targetStorey Then
                    'this is a node of the level we want. 
                    Dim newZNode As New StZoneNode(lowestZonPtr.Name, False) With {.Tag = lowestZonPtr, .Image = myMainForm.ImageList1.Images(1)}
                    myj2Node.Nodes.Add(newZNode)
                    targetStorey.Zones.Add(lowestZonPtr)
                    lowestZonPtr.Storey = targetStorey
                    ' CalculateLevel runs after the zone is added, so the storey's Level can
                    ' change and alter which later zones fall within 1.5 of it.
                    targetStorey.CalculateLevel()
                    GoTo AGAIN
                End If
            Next
            storeyModelField.Nodes.Add(New StoreyNode(targetStorey.Name, True) With {.Image = myMainForm.ImageList1.Images(0), .Tag = targetStorey})
            GoTo AGAIN
        Else
            'need to add a storey with a level closest to the lowest zone.. 
            Dim starti As Integer = myJ2Building.Storeys.Count
            Do While StoreyNameInUse(InitialStoreyName(starti))
                starti += 1
            Loop
            Dim NewStorey As New clsJ2Storey()
            NewStorey.SetNameNoRefresh(InitialStoreyName(starti))
            ' The chosen zone is still unassigned here, so this returns the lowest Z among
            ' unassigned zones, which is that zone's LowestZ.
            NewStorey.Level = FindLowestBuildingZ(True)
            myJ2Building.Storeys.Add(NewStorey)
            Dim newnode As New StoreyNode(NewStorey.Name, True) With {.Image = myMainForm.ImageList1.Images(0), .Tag = NewStorey}
            storeyModelField.Nodes.Add(newnode)
            'now add the zone to this storey..
            Dim newZNode As New StZoneNode(lowestZonPtr.Name, False) With {.Tag = lowestZonPtr, .Image = myMainForm.ImageList1.Images(1)}
            newnode.Nodes.Add(newZNode)
            NewStorey.Zones.Add(lowestZonPtr)
            lowestZonPtr.Storey = NewStorey
            NewStorey.CalculateLevel()
            GoTo AGAIN 'start the process again.
        End If

    End Sub

    Public Function StoreyNameInUse(storeyname As String) As Boolean
        For Each strprty In myJ2Building.Storeys
            If strprty.Name = storeyname Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns true and sets thisStorey to the storey whose Level is nearest the zone's LowestZ,
    ''' considering only differences under 1.5. Ties keep the first storey, and thisStorey is left
    ''' unchanged when nothing is found. For example, levels 0 and 3.0 with a zone at 1.4 give
    ''' differences of 1.4 and 1.6, so the storey at 0 is chosen.
    ''' </summary>
    Public Function FindClosestStorey(myzone As clsJ2Zone, ByRef thisStorey As clsJ2Storey) As Boolean
        'need to find closest level to the lowest z 
        Dim lowestleveldifference As Single = 99999.0#
        Dim found As Boolean = False
        For Each myStr As clsJ2Storey In myJ2Building.Storeys
            Dim levelDifference As Single = myStr.Level - myzone.LowestZ
            If levelDifference < 0 Then levelDifference = -levelDifference
            If levelDifference < 1.5 Then ' 1500 mm is about as far as we will check , so 1 level difference is 1200 mm or about 1.5 meters 
                If levelDifference < lowestleveldifference Then
                    lowestleveldifference = levelDifference
                    thisStorey = myStr
                    found = True
                End If
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Indexes 0 to 10 give named floors. Anything else, such as 11 or a negative index, gives
    ''' "Level " followed by the number, for example "Level 11".
    ''' </summary>
    Public Function InitialStoreyName(index As Integer) As String
        Select Case index
            Case 0
                Return "Ground Floor"
            Case 1
                Return "First Floor"
            Case 2
                Return "Second Floor"
            Case 3
                Return "Third Floor"
            Case 4
                Return "Fourth Floor"
            Case 5
                Return "Fifth Floor"
            Case 6
                Return "Sixth Floor"
            Case 7
                Return "Seventh Floor"
            Case 8
                Return "Eighth Floor"
            Case 9
                Return "Ninth Floor"
            Case 10
                Return "Tenth Floor"
            Case Else
                Return "Level " & index
        End Select
    End Function

    ''' <summary>
    ''' Adds an empty storey to both the building and the tree. Its Level is not set here, and
    ''' repeated calls give duplicate names.
    ''' </summary>
    Public Sub AddStorey()
        Dim NewStorey As New clsJ2Storey()
        NewStorey.Name = "New Storey"
        myJ2Building.Storeys.Add(NewStorey)
        Dim newnode As New StoreyNode(NewStorey.Name, True) With {.Image = myMainForm.ImageList1.Images(0), .Tag = NewStorey}
        storeyModelField.Nodes.Add(newnode)
        myMainForm.tvaStoreys.Refresh()
    End Sub

    Public Sub ButtonRemove()
        RemoveDwellings()
        RefreshAll()
    End Sub

    Private Sub RemoveDwellings()
        Dim selectedList As New Collection(Of StoreyNode)
        ' Only selections whose Tag is a StoreyNode are handled. The first storey met that has
        ' zones shows a message and stops the whole loop, but storeys handled before it are still
        ' removed.
        For Each item As TreeNodeAdv In myMainForm.tvaStoreys.SelectedNodes
            If item.Tag Is Nothing = False Then
                If item.Tag.GetType() Is GetType(StoreyNode) Then
                    Dim myNode As StoreyNode = CType(item.Tag, StoreyNode)
                    If myNode.Nodes.Count > 0 Then
                        MsgBox("Cannot delete storeys which have assigned zones.", vbOKOnly, "BCA Section J2 Glazing Tool")
                        Exit For
                    Else
                        Dim myStorey As clsJ2Storey = CType(myNode.Tag, clsJ2Storey)
                        ' The storey leaves the building list at once, while its tree node is
                        ' removed only after the loop over SelectedNodes has finished.
                        myJ2Building.Storeys.Remove(myStorey)
                        selectedList.Add(myNode)
                    End If
                End If
            End If
        Next
        For Each mynode As StoreyNode In selectedList
            mynode.Parent.Nodes.Remove(mynode)
        Next
    End Sub

    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class StoreyNode
        Inherits Node

        Private nameField As String
        Private isStoreyField As Boolean

        Public Sub New(_name As String, _isSys As Boolean)
            MyBase.new()
            nameField = _name
            isStoreyField = _isSys
        End Sub

        ''' <summary>
        ''' Setting Name also sets Name on Tag through late binding, so Tag must be an object with a
        ''' settable Name, such as the clsJ2Storey that the code here assigns.
        ''' </summary>
        Public Property Name As String
            Get
                Return nameField
            End Get
            Set(value As String)
                nameField = value
                Tag.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Counts the child nodes, which are the zone nodes GuessLevels adds.
        ''' </summary>
        Public ReadOnly Property ZoneCount As Integer
            Get
                Return Nodes.Count
            End Get
        End Property

        Public Property IsStorey As Boolean
            Get
                Return isStoreyField
            End Get
            Set(value As Boolean)
                isStoreyField = value
            End Set
        End Property

    End Class

    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class StZoneNode
        Inherits Node

        Private nameField As String
        Private StoreyField As Boolean

        Public Sub New(_name As String)
            MyBase.new()
            nameField = _name
        End Sub

        ''' <summary>
        ''' The flag is stored as Storey; GuessLevels always passes False for zone nodes.
        ''' </summary>
        Public Sub New(_name As String, _isSys As Boolean)
            MyBase.New()
            nameField = _name
            StoreyField = _isSys
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nameField
            End Get
        End Property

        Public ReadOnly Property Storey As Boolean
            Get
                Return StoreyField
            End Get
        End Property

    End Class


End Module
