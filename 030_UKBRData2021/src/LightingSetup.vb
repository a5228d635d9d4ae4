' Represents one named lighting design: a description, a list of zone GUIDs and a list of per-zone
' lighting details, kept as two separate collections. Clone builds an independent copy of the
' design, Serialise writes each field to the XML wrapper under a fixed element name, and
' IndexFromGUID finds where a zone sits in the GUID list.
Option Explicit On
Option Strict On
Imports System.Collections.ObjectModel
Imports Ionic.Zip
Imports TPDx2021


<ComClass()>
Public Class LightingSetup
    Implements IXmlSerialise

    ''' <summary>
    ''' Name of the lighting setup
    ''' </summary>
    Public Property Name As String = "New Lighting Design"

    ''' <summary>
    ''' Description of the lighting setup
    ''' </summary>
    Public Property Description As String = "Add a description"

    ''' <summary>
    ''' List of Zone GUIDs
    ''' </summary>
    Public Property ZoneGUIDs As New Collection(Of String)

    ''' <summary>
    ''' Lighting details of the zones
    ''' </summary>
    Public Property LightingDetails As New Collection(Of ZoneLightingDetails)

    ''' <summary>
    ''' Copies the two strings and each GUID into a new setup, and replaces each lighting detail
    ''' with the result of its own Clone call, so the copy's collections never share detail objects
    ''' with this setup.
    ''' </summary>
    Public Function Clone() As LightingSetup
        Dim newSetup As New LightingSetup
        Dim newDetail As New ZoneLightingDetails
        newSetup.Name = Name
        newSetup.Description = Description
        Dim zoneGUID As String
        For Each zoneGUID In ZoneGUIDs
            newSetup.ZoneGUIDs.Add(zoneGUID)
        Next
        For Each detail As ZoneLightingDetails In LightingDetails
            newDetail = detail.Clone()
            newSetup.LightingDetails.Add(newDetail)
        Next
        Return newSetup
    End Function

    Public Sub Serialise(ByVal node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("Name", Me.Name)
        node.Serialise("Description", Me.Description)
        node.Serialise("ZoneGUID", Me.ZoneGUIDs)
        node.Serialise("LightingDetail", Me.LightingDetails)
    End Sub

    ''' <summary>
    ''' Scans the GUIDs in order and returns the zero-based index of the first exact match, or -1
    ''' when there is none; for GUIDs {"a","b"} and "b" it returns 1. The result is boxed as Object,
    ''' so callers must convert it back to Integer.
    ''' </summary>
    Public Function IndexFromGUID(ByVal myGUID As String) As Object
        For i As Integer = 0 To ZoneGUIDs.Count - 1 Step 1
            If ZoneGUIDs.Item(i) = myGUID Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
