' Builds the results tree and the building pass/fail status shown on the main form. RefreshResults
' first picks one multiplier from the building's application, energy option and climate zone. For
' every storey it then sums a target per orientation sector from its zones' areas times that
' multiplier, and an actual total per sector from the glazing elements on that storey. Each storey
' node holds nine ResultNode children, eight compass sectors and internal, each comparing its
' total against its target. Any sector over its target marks both the storey and the whole
' building as failing. The finished model is kept in resultsModelField and bound to tvaResults
' before the status labels are set.
Imports EDSL.Controls.Tree

Module modResult

    ''' <summary>
    ''' Shared results model, replaced by a new TreeModel on every RefreshResults call, so any
    ''' reference held to an earlier model goes stale.
    ''' </summary>
    Public resultsModelField As New TreeModel

    Public Sub RefreshResults()
        ' The view is unbound here and the new model is bound only after every storey has been
        ' processed, so tvaResults never shows the model while it is being rebuilt.
        myMainForm.tvaResults.Model = Nothing

        resultsModelField = New TreeModel
        'add the storey nodes and assign the associated zones..
        Dim overallresult As Boolean = True
        ' Looked up by BuildingApplication (1 to 4), EnergyOption (1 or 2) and ClimateZone. Any
        ' combination not listed leaves it at zero, including unselected values and EnergyOption 2
        ' with ClimateZone 8, and every target is then zero.
        Dim multiplier As Single = 0.0#
        Select Case myJ2Building.BuildingApplication
            Case 1
                If myJ2Building.EnergyOption = 1 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.067
                        Case 2
                            multiplier = 0.132
                        Case 3
                            multiplier = 0.091
                        Case 4
                            multiplier = 0.086
                        Case 5
                            multiplier = 0.092
                        Case 6
                            multiplier = 0.09
                        Case 7
                            multiplier = 0.059
                        Case 8
                            multiplier = 0.027
                    End Select
                ElseIf myJ2Building.EnergyOption = 2 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.06
                        Case 2
                            multiplier = 0.124
                        Case 3
                            multiplier = 0.078
                        Case 4
                            multiplier = 0.063
                        Case 5
                            multiplier = 0.071
                        Case 6
                            multiplier = 0.061
                        Case 7
                            multiplier = 0.037
                    End Select
                End If
            Case 2
                If myJ2Building.EnergyOption = 1 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.08
                        Case 2
                            multiplier = 0.158
                        Case 3
                            multiplier = 0.109
                        Case 4
                            multiplier = 0.103
                        Case 5
                            multiplier = 0.11
                        Case 6
                            multiplier = 0.108
                        Case 7
                            multiplier = 0.071
                        Case 8
                            multiplier = 0.032
                    End Select
                ElseIf myJ2Building.EnergyOption = 2 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.072
                        Case 2
                            multiplier = 0.149
                        Case 3
                            multiplier = 0.094
                        Case 4
                            multiplier = 0.076
                        Case 5
                            multiplier = 0.085
                        Case 6
                            multiplier = 0.073
                        Case 7
                            multiplier = 0.044
                    End Select
                End If

            Case 3
                If myJ2Building.EnergyOption = 1 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.18
                        Case 2
                            multiplier = 0.217
                        Case 3
                            multiplier = 0.221
                        Case 4
                            multiplier = 0.227
                        Case 5
                            multiplier = 0.257
                        Case 6
                            multiplier = 0.22
                        Case 7
                            multiplier = 0.17
                        Case 8
                            multiplier = 0.046
                    End Select
                ElseIf myJ2Building.EnergyOption = 2 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.173
                        Case 2
                            multiplier = 0.209
                        Case 3
                            multiplier = 0.208
                        Case 4
                            multiplier = 0.204
                        Case 5
                            multiplier = 0.236
                        Case 6
                            multiplier = 0.191
                        Case 7
                            multiplier = 0.148
                    End Select
                End If
            Case 4
                If myJ2Building.EnergyOption = 1 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.13
                        Case 2
                            multiplier = 0.181
                        Case 3
                            multiplier = 0.172
                        Case 4
                            multiplier = 0.142
                        Case 5
                            multiplier = 0.175
                        Case 6
                            multiplier = 0.116
                        Case 7
                            multiplier = 0.083
                        Case 8
                            multiplier = 0.023
                    End Select
                ElseIf myJ2Building.EnergyOption = 2 Then
                    Select Case myJ2Building.ClimateZone
                        Case 1
                            multiplier = 0.123
                        Case 2
                            multiplier = 0.173
                        Case 3
                            multiplier = 0.159
                        Case 4
                            multiplier = 0.113
                        Case 5
                            multiplier = 0.145
                        Case 6
                            multiplier = 0.082
                        Case 7
                            multiplier = 0.058
                    End Select
                End If
        End Select

        ' Each storey gets one top-level node whose Target and Total are accumulated below, so
        ' both are explicitly started at zero.
        For Each levelptr As clsJ2Storey In myJ2Building.Storeys
            Dim levelResult As Boolean = True
            Dim targetResult As ResultNode = New ResultNode(levelptr.Name) With {.Image = myMainForm.ImageList1.Images(0), .Target = 0.0, .Total = 0.0}
            resultsModelField.Nodes.Add(targetResult)
            ' All nine sector nodes are created in compass order and added. Those that end up with
            ' nothing in them are removed once the totals are known.
            Dim northResult As ResultNode = New ResultNode("North") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim northEResult As ResultNode = New ResultNode("North East") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim eastResult As ResultNode = New ResultNode("East") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim seResult As ResultNode = New ResultNode("South East") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim southResult As ResultNode = New ResultNode("South") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim swResult As ResultNode = New ResultNode("South West") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim westResult As ResultNode = New ResultNode("West") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim nwResult As ResultNode = New ResultNode("North West") With {.Image = myMainForm.ImageList1.Images(2)}
            Dim intResult As ResultNode = New ResultNode("Internal") With {.Image = myMainForm.ImageList1.Images(5)}

            targetResult.Nodes.Add(northResult)
            targetResult.Nodes.Add(northEResult)
            targetResult.Nodes.Add(eastResult)
            targetResult.Nodes.Add(seResult)
            targetResult.Nodes.Add(southResult)
            targetResult.Nodes.Add(swResult)
            targetResult.Nodes.Add(westResult)
            targetResult.Nodes.Add(nwResult)
            targetResult.Nodes.Add(intResult)
            'calculate for aggregate.. 
            For Each zoneptr As clsJ2Zone In myJ2Building.AllZones
                If zoneptr.Storey Is levelptr Then
                    ' zoneptr(i) reads the zone's value for sector i, where 0 is north and 7 is
                    ' north west, matching the child order above. The storey target sums the same
                    ' rounded terms the sector children receive, so it equals the sum of the
                    ' children's targets. For example, a north value of 10 with multiplier 0.067
                    ' gives 0.67 before Rnd3, added to both the storey and the North node.
                    For i As Integer = 0 To 7
                        targetResult.Target += Rnd3(zoneptr(i) * multiplier)
                    Next
                    targetResult.Target += Rnd3(zoneptr.InternalWallArea * multiplier)
                    northResult.Target += Rnd3(zoneptr(0) * multiplier)
                    northEResult.Target += Rnd3(zoneptr(1) * multiplier)
                    eastResult.Target += Rnd3(zoneptr(2) * multiplier)
                    seResult.Target += Rnd3(zoneptr(3) * multiplier)
                    southResult.Target += Rnd3(zoneptr(4) * multiplier)
                    swResult.Target += Rnd3(zoneptr(5) * multiplier)
                    westResult.Target += Rnd3(zoneptr(6) * multiplier)
                    nwResult.Target += Rnd3(zoneptr(7) * multiplier)
                    intResult.Target += Rnd3(zoneptr.InternalWallArea * multiplier)
                End If

            Next

            ' Elements are matched to the storey through ParentStorey. Every element on the storey
            ' counts toward the storey Total, but only sectors 0 to 7 and 10 (internal) reach a
            ' child, so an element with any other sector raises the storey total without appearing
            ' in any child.
            For Each elementptr As clsJ2GlassBE In myJ2Building.Elements
                If elementptr.ParentStorey Is levelptr Then
                    Dim transformedAC As Single = CSng(elementptr.ACEnergyValue)
                    ' The Total getter returns a rounded value, so each += rounds the running sum
                    ' before the new value is added.
                    targetResult.Total += transformedAC
                    Select Case elementptr.Sector
                        Case 0
                            northResult.Total += transformedAC
                        Case 1
                            northEResult.Total += transformedAC
                        Case 2
                            eastResult.Total += transformedAC
                        Case 3
                            seResult.Total += transformedAC
                        Case 4
                            southResult.Total += transformedAC
                        Case 5
                            swResult.Total += transformedAC
                        Case 6
                            westResult.Total += transformedAC
                        Case 7
                            nwResult.Total += transformedAC
                        Case 10
                            intResult.Total += transformedAC
                    End Select
                End If
            Next
            ' Percentage of target, where a zero target gives 0 instead of a division. For
            ' example, a total of 0.5 against a target of 0.67 gives about 74.6.
            If targetResult.Target = 0.0 Then
                targetResult.PCofTarget = 0
            Else
                targetResult.PCofTarget = 100 * (targetResult.Total / targetResult.Target)
            End If
            'now render all the zone children.. 
            For Each zoneNode As ResultNode In targetResult.Nodes
                If zoneNode.Target = 0.0 Then
                    zoneNode.PCofTarget = 0
                Else
                    zoneNode.PCofTarget = 100 * (zoneNode.Total / zoneNode.Target)
                End If
            Next
            ' A sector with neither target nor total is dropped from the tree. Otherwise it fails
            ' only when its total is strictly greater than its target, so equal values pass. A
            ' sector with a zero target but a positive total is kept and fails.
            If northResult.Target = 0.0 AndAlso northResult.Total = 0.0 Then
                targetResult.Nodes.Remove(northResult)
            Else
                If northResult.Total > northResult.Target Then
                    northResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If northEResult.Target = 0.0 AndAlso northEResult.Total = 0.0 Then
                targetResult.Nodes.Remove(northEResult)
            Else
                If northEResult.Total > northEResult.Target Then
                    northEResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If eastResult.Target = 0.0 AndAlso eastResult.Total = 0.0 Then
                targetResult.Nodes.Remove(eastResult)
            Else
                If eastResult.Total > eastResult.Target Then
                    eastResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If seResult.Target = 0.0 AndAlso seResult.Total = 0.0 Then
                targetResult.Nodes.Remove(seResult)
            Else
                If seResult.Total > seResult.Target Then
                    seResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If southResult.Target = 0.0 AndAlso southResult.Total = 0.0 Then
                targetResult.Nodes.Remove(southResult)
            Else
                If southResult.Total > southResult.Target Then
                    southResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If swResult.Target = 0.0 AndAlso swResult.Total = 0.0 Then
                targetResult.Nodes.Remove(swResult)
            Else
                If swResult.Total > swResult.Target Then
                    swResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If westResult.Target = 0.0 AndAlso westResult.Total = 0.0 Then
                targetResult.Nodes.Remove(westResult)
            Else
                If westResult.Total > westResult.Target Then
                    westResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            If nwResult.Target = 0.0 AndAlso nwResult.Total = 0.0 Then
                targetResult.Nodes.Remove(nwResult)
            Else
                If nwResult.Total > nwResult.Target Then
                    nwResult.Image = myMainForm.ImageList1.Images(4)
                    levelResult = False
                End If
            End If

            ' The internal sector uses its own failing image, index 6, instead of 4.
            If intResult.Target = 0.0 AndAlso intResult.Total = 0.0 Then
                targetResult.Nodes.Remove(intResult)
            Else
                If intResult.Total > intResult.Target Then
                    intResult.Image = myMainForm.ImageList1.Images(6)
                    levelResult = False
                End If
            End If


            ' A failing storey takes the failing image and forces the building result to failing.
            If levelResult = False Then
                overallresult = False
                targetResult.Image = myMainForm.ImageList1.Images(3)
            End If
        Next
        ' The model is bound before the status checks, so the tree is shown even when a check
        ' below exits early.
        myMainForm.tvaResults.Model = resultsModelField
        myMainForm.tvaResults.Refresh()

        Dim statustext As String = ""
        ' As the messages state, the values 10 and 9 mark an unselected option. These checks take
        ' priority over pass/fail, so a building with a missing selection never shows passing or
        ' failing, although its tree was built with a zero multiplier.
        If myJ2Building.ClimateZone = 10 Then
            statustext = "Building Result: No Climate Zone Selected"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Red
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Red
            Exit Sub
        End If

        If myJ2Building.EnergyOption = 9 Then
            statustext = "Building Result: No Energy Index Option Selected"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Red
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Red
            Exit Sub
        End If
        If myJ2Building.BuildingApplication = 9 Then
            statustext = "Building Result: No Building Application Selected"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Red
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Red
            Exit Sub
        End If

        ' This combination has no multiplier in the table above, so this message is shown instead
        ' of a result.
        If myJ2Building.EnergyOption = 2 AndAlso myJ2Building.ClimateZone = 8 Then
            statustext = "Building Result: Invalid Climate Zone and Energy Index Option Combination"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Red
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Red
            Exit Sub
        End If

        ' Both labels always receive the same text and colour.
        If overallresult Then
            statustext = "Building Result: Passing Check"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Blue
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Blue
        Else
            statustext = "Building Result: Failing Check"
            myMainForm.Label3.Text = statustext
            myMainForm.Label3.ForeColor = Drawing.Color.Red
            myMainForm.Label4.Text = statustext
            myMainForm.Label4.ForeColor = Drawing.Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Tree row for one result: a fixed name plus a target, a total and the total as a percentage
    ''' of the target.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class ResultNode
        Inherits Node

        Private nameField As String
        Private TargetField As Single
        Private TotalField As Single
        Private PCofTargetField As Single

        ''' <summary>
        ''' The name is fixed here, since the Name property has no setter.
        ''' </summary>
        Public Sub New(_name As String)
            MyBase.new()
            nameField = _name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nameField
            End Get
        End Property

        ''' <summary>
        ''' Returned unrounded, but it is built only from terms already passed through Rnd3.
        ''' </summary>
        Public Property Target As Single
            Get
                Return TargetField
            End Get
            Set(value As Single)
                TargetField = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the raw value, while the getter returns Rnd3 of it converted to
        ''' Single, so Total always reads back rounded.
        ''' </summary>
        Public Property Total As Single
            Get
                Return CSng(Rnd3(TotalField))
            End Get
            Set(value As Single)
                TotalField = value
            End Set
        End Property

        Public Property PCofTarget As Single
            Get
                Return PCofTargetField
            End Get
            Set(value As Single)
                PCofTargetField = value
            End Set
        End Property

    End Class


End Module
