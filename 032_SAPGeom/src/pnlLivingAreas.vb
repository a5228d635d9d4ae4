' Builds and edits a two-level tree in which each dwelling that is not a cold area is a group row
' and its zones are child rows, and lets the user mark zones as living areas. RefreshTreeModels
' rebuilds OtherModelField from myDwellingData and myZoneData and colours each zone from
' myLivingGUIDs. The toolbar handlers then change that shared GUID collection through SetLiving
' and UnSetLiving. Those two methods also update the node flag and icon in place, so the tree and
' the collection stay in step without a rebuild. Image index 0 marks a dwelling, 1 a zone that is
' not living and 2 a living zone.
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree

Public Class pnlLivingAreas
    ''' <summary>
    ''' Model shown by tvaOtherAreas. It is cleared and refilled on each refresh rather than
    ''' replaced, so the same instance is always reassigned to the view.
    ''' </summary>
    Private OtherModelField As TreeModel = New TreeModel
    Private isInitialisedField As Boolean = False

    ''' <summary>
    ''' Model node used for both dwelling rows (IsGroup True) and zone rows. Zone rows carry their
    ''' clsTBDZone in Tag, and the living handlers read the GUID from it.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Private Class ZoneNode
        Inherits Node

        Private nameField As String
        Private isGroupField As Boolean
        Private DwellingField As Boolean
        ''' <summary>
        ''' Mirrors whether the zone's GUID is a key in myLivingGUIDs. RefreshTreeModels, SetLiving
        ''' and UnSetLiving each set it together with the icon.
        ''' </summary>
        Private isLivingField As Boolean

        Sub New(ByVal _name As String, ByVal _isGroup As Boolean)
            nameField = _name
            isGroupField = _isGroup
        End Sub

        Sub New(ByVal _name As String, ByVal _isGroup As Boolean, ByVal _isSys As Boolean)
            nameField = _name
            isGroupField = _isGroup
            DwellingField = _isSys
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return nameField
            End Get
        End Property

        Public ReadOnly Property IsGroup() As Boolean
            Get
                Return isGroupField
            End Get
        End Property

        Public ReadOnly Property Dwelling() As Boolean
            Get
                Return DwellingField
            End Get
        End Property

        Public Property IsLiving() As Boolean
            Get
                Return isLivingField
            End Get
            Set(ByVal value As Boolean)
                isLivingField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Rebuilds the tree and replaces myLivingGUIDs with only the living GUIDs that matched a shown
    ''' zone. It returns False if any step raises an error.
    ''' </summary>
    Public Function RefreshTreeModels() As Boolean
        ' Update the tree model to ensure it is up to date
        OtherModelField.Nodes.Clear()
        Dim NewLiving As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

        On Error GoTo MyError
        ' Cold dwellings get no node at all, so their zones can never be marked living here.
        For Each mydwel As clsSurveyDwelling In myDwellingData
            If Not mydwel.ColdArea Then
                ' Dont allow to select cold areas
                Dim DwelvNode As ZoneNode = New ZoneNode(mydwel.Name, True)
                DwelvNode.Image = ImageList1.Images(0)
                ' Zones follow the dwelling's GUID order. Exit For keeps only the first zone whose
                ' GUID matches, and a GUID with no zone adds nothing.
                For Each guid As String In mydwel.GUIDs
                    For Each Myzone As clsTBDZone In myZoneData
                        If Myzone.GUID = guid Then
                            Dim ZoneNode As ZoneNode = New ZoneNode(Myzone.Name, False)
                            If myLivingGUIDs.Contains(guid) Then
                                ZoneNode.IsLiving = True
                                ZoneNode.Image = ImageList1.Images(2)
                                ' The GUID is both item and key so that Contains and Remove can
                                ' look it up by GUID. Only GUIDs met here survive the swap below,
                                ' which drops stale or cold-area entries.
                                NewLiving.Add(guid, guid)
                            Else
                                ZoneNode.Image = ImageList1.Images(1)
                            End If
                            ZoneNode.Tag = Myzone
                            DwelvNode.Nodes.Add(ZoneNode)
                            Exit For
                        End If
                    Next
                Next
                ' A dwelling with no matched zones is left out, leaving no empty group rows.
                If DwelvNode.Nodes.Count > 0 Then
                    OtherModelField.Nodes.Add(DwelvNode)
                End If
            End If
        Next
        ' Swapping in NewLiving prunes living GUIDs that no longer belong to a shown zone.
        myLivingGUIDs.Clear()
        myLivingGUIDs = Nothing
        myLivingGUIDs = NewLiving
        tvaOtherAreas.Model = OtherModelField
        Return True
' Reached from any runtime error after On Error. The tree may then be partly built, and
' myLivingGUIDs is left unswapped if the error came before the swap.
MyError:
        ErrorAndExit("Failed to update living areas page. Delete settings file and retry.")
        Return False
    End Function
    ''' <summary>
    ''' Sets isInitialised after the first refresh so callers can tell the page has been filled.
    ''' </summary>
    Public Function Initialise() As Boolean
        ' Only performed when screen is displayed
        OtherModelField.Nodes.Clear()

        ' Refresh the list
        RefreshTreeModels()

        isInitialised = True
        ' Reassign the model to ensure it displays correctly
        tvaOtherAreas.Model = OtherModelField

        Return True
    End Function
    Public Sub UpdateLivingInfo()
        ' Refresh the tree view
        RefreshTreeModels()
    End Sub
    Public Property isInitialised() As Boolean
        Get
            Return isInitialisedField
        End Get
        Set(ByVal value As Boolean)
            isInitialisedField = value
        End Set
    End Property
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        tvaOtherAreas.ExpandAll()
    End Sub
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        tvaOtherAreas.CollapseAll()
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' Set selected other areas as being living.
        Dim mydata = GetSelectedZones()
        SetLiving(mydata)
    End Sub
    ''' <summary>
    ''' Marks each node living, sets icon 2 and adds its GUID as both item and key. The Contains
    ''' check avoids the error Collection.Add raises on a duplicate key.
    ''' </summary>
    Private Sub SetLiving(ByRef data As Collection(Of ZoneNode))
        For Each zone In data
            zone.IsLiving = True
            zone.Image = ImageList1.Images(2)
            Dim Tzone As clsTBDZone = zone.Tag
            If Not myLivingGUIDs.Contains(Tzone.GUID) Then
                myLivingGUIDs.Add(Tzone.GUID, Tzone.GUID)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reverses SetLiving with icon 1. Remove is guarded because removing a key that is not present
    ''' raises an error.
    ''' </summary>
    Private Sub UnSetLiving(ByRef data As Collection(Of ZoneNode))
        For Each zone In data
            zone.IsLiving = False
            zone.Image = ImageList1.Images(1)
            Dim Tzone As clsTBDZone = zone.Tag
            If myLivingGUIDs.Contains(Tzone.GUID) Then
                myLivingGUIDs.Remove(Tzone.GUID)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Turns the view's selection into distinct zone nodes. A selected dwelling contributes all its
    ''' zones, so selecting a dwelling and one of its zones yields each zone once.
    ''' </summary>
    Private Function GetSelectedZones() As Collection(Of ZoneNode)
        Dim mydata As Collection(Of ZoneNode) = New Collection(Of ZoneNode)
        Dim mytype = GetType(ZoneNode)
        Dim itemtype As Type
        For Each it As TreeNodeAdv In tvaOtherAreas.SelectedNodes
            Try
                ' A row whose Tag is Nothing throws here and is skipped through itemtype =
                ' Nothing.
                itemtype = it.Tag.GetType
            Catch ex As Exception
                itemtype = Nothing
            End Try
            ' Exact type comparison, so only ZoneNode tags pass.
            If itemtype IsNot Nothing AndAlso itemtype Is mytype Then
                Dim Item As ZoneNode = it.Tag
                If Item.IsGroup Then
                    ' We have a group node, set all children liv too
                    For Each subn As ZoneNode In Item.Nodes
                        If Not mydata.Contains(subn) Then
                            mydata.Add(subn)
                        End If
                    Next
                Else
                    ' Not a group node
                    If Not mydata.Contains(it.Tag) Then
                        mydata.Add(it.Tag)
                    End If
                End If
            End If
        Next
        Return mydata
    End Function
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Set selected other areas as being other
        Dim mydata = GetSelectedZones()
        UnSetLiving(mydata)
    End Sub
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Autodetect living areas from their name
        Dim mydata As Collection(Of ZoneNode) = New Collection(Of ZoneNode)
        Dim mytype = GetType(ZoneNode)
        Dim itemtype As Type
        ' Scans every row, including collapsed ones. Zones are reached only through their dwelling
        ' rows, because the IsGroup branch is the only one that collects.
        For Each it As TreeNodeAdv In tvaOtherAreas.AllNodes
            Try
                itemtype = it.Tag.GetType
            Catch ex As Exception
                itemtype = Nothing
            End Try
            If itemtype IsNot Nothing AndAlso itemtype Is mytype Then
                Dim Item As ZoneNode = it.Tag
                If Item.IsGroup Then
                    ' We have a group node, set all children liv too
                    For Each subn As ZoneNode In Item.Nodes
                        If IsLivingName(subn.Name) Then
                            If Not mydata.Contains(subn) Then
                                mydata.Add(subn)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' Display a message
        If mydata.Count > 1 Then
            MsgBox("Detected " & mydata.Count & " living areas.", MsgBoxStyle.Information, "SAP Geometry Tool")
        ElseIf mydata.Count = 1 Then
            MsgBox("Detected one living area.", MsgBoxStyle.Information, "SAP Geometry Tool")
        Else
            MsgBox("Did not detect any living areas.", MsgBoxStyle.Information, "SAP Geometry Tool")
        End If
        ' Only adds living status and never clears it, and the count shown includes zones that
        ' were already living.
        SetLiving(mydata)
    End Sub
    ''' <summary>
    ''' Lower-cases the name and returns True if any listed fragment appears anywhere in it. For
    ''' example, "Main Lounge" becomes "main lounge", which contains "lounge", so it returns True.
    ''' "Bedroom 2" matches none and returns False.
    ''' </summary>
    Public Function IsLivingName(ByVal myname As String) As Boolean
        ' Checks if a name sounds like it is a living area
        myname = LCase(myname)
        Select Case True
            Case myname.Contains("living") OrElse
                myname.Contains("livng") OrElse
                myname.Contains("lvng") OrElse
                myname.Contains("lvg") OrElse
                myname.Contains("sitting") OrElse
                myname.Contains("sittng") OrElse
                myname.Contains("sttng") OrElse
                myname.Contains("stg") OrElse
                 myname.Contains("lounge") OrElse
                myname.Contains("lng") OrElse
                myname.Contains("longue")
                Return True
            Case Else
                Return False
        End Select
    End Function
End Class
