' Holds a building's identity, its project and file links, and its elements, zone groups, zones
' and surfaces, with lookups by GUID or name. Each lookup rebuilds a dictionary from the current
' collection on every call, so it always sees the latest contents, and a missing key yields
' Nothing. Surfaces are grouped by BuildingAreaType in SurfDict.
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports System.Collections.ObjectModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Linq
Imports System.Xml.Serialization
Imports TAS3D
Imports TBD

<ComClass()>
Public Class Building

#Region "Properties"

    Public Property Name As String
    Public Property Description As String
    Public Property Project As Project
    Public Property TBDFile As FileDetails
    Public Property T3DFile As FileDetails
    Public Property GUID As String
    Public ReadOnly Property BuildingElements As New Collection(Of BuildingElement)
    Public ReadOnly Property BEByGUID(guid As String) As BuildingElement
        Get
            ' ToDictionary throws if two elements share a GUID or one has a Nothing GUID, so keys
            ' must be unique and set; the same rule holds for the lookups below.
            Dim BEdic = Me.BuildingElements.ToDictionary(Function(z) z.GUID)
            Return If(BEdic.ContainsKey(guid), BEdic(guid), Nothing)
        End Get
    End Property
    Public ReadOnly Property BEByName(name As String) As BuildingElement
        Get
            Dim BEdic = Me.BuildingElements.ToDictionary(Function(z) z.Name)
            Return If(BEdic.ContainsKey(name), BEdic(name), Nothing)
        End Get
    End Property
    Public ReadOnly Property ZoneGroups As New Collection(Of ZoneGroup)
    Public ReadOnly Property ZoneGroupByName(name As String) As ZoneGroup
        Get
            Dim ZGdic = Me.ZoneGroups.ToDictionary(Function(z) z.Name)
            Return If(ZGdic.ContainsKey(name), ZGdic(name), Nothing)
        End Get
    End Property
    Public ReadOnly Property Zones As New Collection(Of Zone)
    Public ReadOnly Property ZoneByGUID(guid As String) As Zone
        Get
            Dim ZDic = Me.Zones.ToDictionary(Function(z) z.GUID)
            Return If(ZDic.ContainsKey(guid), ZDic(guid), Nothing)
        End Get
    End Property

    Public Property TCDPath As String
        Get
            ' The value lives in the per-user application registry, not on the instance, so every
            ' Building shares it; an unset key reads back as an empty string.
            Return CStr(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("ConstructionsDB", ""))
        End Get
        Set(value As String)
            System.Windows.Forms.Application.UserAppDataRegistry.SetValue("ConstructionsDB", value)
        End Set
    End Property
    Public ReadOnly Property SurfaceByGUID(GUID As String) As Surface
        Get
            ' Groups are searched in dictionary order and the first match wins, so a GUID reused
            ' in two area types resolves to the earlier group.
            For Each pair In SurfDict
                Dim SurDict = pair.Value.ToDictionary(Function(z) z.GUID)
                If SurDict.ContainsKey(GUID) Then Return SurDict(GUID)
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SurfDict As New Dictionary(Of BuildingAreaType, Collection(Of Surface))
#End Region

End Class
