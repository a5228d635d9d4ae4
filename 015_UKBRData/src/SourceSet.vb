Imports System.Collections.ObjectModel

<ComClass()> _
Public Class SourceSet
    Implements TPDx.IXmlSerialise

    Private _GUID As String = ""                            'these are the GUIDs stored in the master TBD and 3D for HVAC, Light, People, DayLight
    Public Property GUID As String
        Get
            Return _GUID
        End Get
        Set(ByVal value As String)
            _GUID = value
        End Set
    End Property

    ''' <summary>
    ''' Default kept when the building holds no value of its own.
    ''' </summary>
    Private _BuildingType As BuildingUseType = BuildingUseType.PlacesOfAssemblyOfficeShop    'building type
    ''' <summary>
    ''' Reading this has a side effect. If the building still holds its own value (anything but
    ''' -9999), it is copied once into this set and every set in the building's list, and the
    ''' building's field is set back to -9999. Sets added afterwards keep their defaults.
    ''' Building must be set before the first read.
    ''' </summary>
    Public Property AirPermeability As Double           'air permeability of the whole building - taken from the TPD file
        Get
            'if building has air permability then copy into the sourceset as they are no longer duplicated
            If Building.DEPRECATED_AirPerm <> -9999 Then
                For Each s As SourceSet In Building.SourceSets
                    s._AirPermeability = Building.DEPRECATED_AirPerm
                Next
                _AirPermeability = Building.DEPRECATED_AirPerm
                Building.DEPRECATED_AirPerm = -9999
            End If
            Return _AirPermeability
        End Get
        Set(ByVal value As Double)
            _AirPermeability = value
        End Set
    End Property
    Private _AirPermeability As Double = 5                  'leakage at 50Pa
    ''' <summary>
    ''' Same one-time copy from the building as AirPermeability.
    ''' </summary>
    Public Property BuildingType As BuildingUseType
        Get
            'if building has build use then copy into the sourceset as it is no longer duplicated
            If Building.DEPRECATED_BuildUse <> -9999 Then
                _BuildingType = Building.DEPRECATED_BuildUse
                Building.DEPRECATED_BuildUse = -9999
            End If
            Return _BuildingType
        End Get
        Set(value As BuildingUseType)
            _BuildingType = value
        End Set
    End Property
    Private _CIBSEBuildingSize As CIBSEBuildingSizeType = CIBSEBuildingSizeType.OfficeType1_1Storey_250m2     'cibse building size
    ''' <summary>
    ''' Same one-time copy from the building as AirPermeability.
    ''' </summary>
    Public Property CIBSEBuildingSize As CIBSEBuildingSizeType
        Get
            'if building has build size, then copy into the sourceset as it is no longer duplicated at building level
            If Building.DEPRECATED_CIBSEBuildSize <> -9999 Then
                _CIBSEBuildingSize = Building.DEPRECATED_CIBSEBuildSize
                Building.DEPRECATED_CIBSEBuildSize = -9999
            End If
            Return _CIBSEBuildingSize
        End Get
        Set(value As CIBSEBuildingSizeType)
            _CIBSEBuildingSize = value
        End Set
    End Property
    Private _CIBSEBuildingType As CIBSEBuildingUseType = CIBSEBuildingUseType.OfficeType1   'building type
    ''' <summary>
    ''' Same one-time copy from the building as AirPermeability.
    ''' </summary>
    Public Property CIBSEBuildingType As CIBSEBuildingUseType
        Get
            'if building has build type, then copy into the sourceset as it is no longer duplicated at building level
            If Building.DEPRECATED_CIBSEBuildType <> -9999 Then
                _CIBSEBuildingType = Building.DEPRECATED_CIBSEBuildType
                Building.DEPRECATED_CIBSEBuildType = -9999
            End If
            Return _CIBSEBuildingType
        End Get
        Set(value As CIBSEBuildingUseType)
            _CIBSEBuildingType = value
        End Set
    End Property
    Public Function GetCIBSEBuildingTypeStr() As String
        Return Functions.CIBSEBuildingUseTypeToString(CIBSEBuildingType)
    End Function
    Public Function GetBuildingSizeStr() As String
        Return Functions.CIBSEBuildingSizeTypeToString(CIBSEBuildingSize)
    End Function
    ''' <summary>
    ''' Needs Building set. Removing the set shifts the index, and so the retriever ID, of every
    ''' later set. Only SourceTBD is cleared, and the other file details stay in place.
    ''' </summary>
    Public Sub Delete()
        Building.SourceSets.Remove(Me)
        SourceTBD = Nothing
    End Sub

    Public Property NumberOutputGroups As Integer   'the number of groups created for recording results

    Public Property Building As Building
    Public Property TotalVolume As Double                                           'total volume of all zones
    Public Property bRemove As Boolean                                              'used to determine if we need to remove this particular sourceset
    Public Property SourceTBD As FileDetails = New FileDetails                      'actual TBD including shadow outputs
    Public Property NotionalTBD As FileDetails = New FileDetails                    'notional TBD as exported by PCM - doesn't include shadows
    Public Property PCMSourceTBD As FileDetails = New FileDetails                   'a copy of the 'as exported from DApp' TBD 
    Public Property NotionalT3D As FileDetails = New FileDetails                    'notional 3D model 
    Public Property SourceT3D As FileDetails = New FileDetails                      'actual 3D model
    Public Property BuildingElements As Collection(Of BuildingElement) = New Collection(Of BuildingElement)
    Public Property Zones As Collection(Of Zone) = New Collection(Of Zone)
    Public Property ZoneGroups As Collection(Of ZoneGroup) = New Collection(Of ZoneGroup)
    Public Property ReExport As Boolean
    Public Property HasExternalZones As Boolean
    Public Property ShadowStepSize As Integer

    ''' <summary>
    ''' Returns Nothing when the GUID is not found. It also returns Nothing whenever two zones share
    ''' a GUID, because building the dictionary then throws. The dictionary is rebuilt on every
    ''' call.
    ''' </summary>
    Public ReadOnly Property ZoneByGUID(ByVal guid As String) As Zone
        Get
            Dim found As Zone = Nothing

            Try
                found = Zones.ToDictionary(Of String)(Function(z) z.GUID)(guid)          'if throws, then not found
            Catch ex As Exception
            End Try

            Return found
        End Get
    End Property
    ''' <summary>
    ''' Same rules as ZoneByGUID: Nothing when the GUID is missing or duplicated.
    ''' </summary>
    Public ReadOnly Property BEByGUID(ByVal guid As String) As BuildingElement
        Get
            Dim found As BuildingElement = Nothing

            Try
                found = BuildingElements.ToDictionary(Of String)(Function(z) z.GUID)(guid)          'if throws, then not found
            Catch ex As Exception
            End Try

            Return found
        End Get
    End Property

    ''' <summary>
    ''' The first group with a matching name wins, and Nothing is returned when none match.
    ''' </summary>
    Public ReadOnly Property ZoneGroupByName(ByVal name As String) As ZoneGroup
        Get
            Dim found As ZoneGroup = Nothing

            For i As Integer = 0 To ZoneGroups.Count - 1
                Dim z As ZoneGroup = ZoneGroups(i)
                If z.Name = name Then
                    found = z
                    Exit For
                End If
            Next i

            Return found
        End Get
    End Property

    'as per CE reporting
    Public Property ActualAreaExt As Double
    Public Property ActualWPerK As Double
    Public Property ActualWPerM2K As Double
    Public Property ActualAlpha As Double

    Public Property NotionalAreaExt As Double
    Public Property NotionalWPerK As Double
    Public Property NotionalWPerM2K As Double
    Public Property NotionalAlpha As Double

    Public Property ReferenceAreaExt As Double
    Public Property ReferenceWPerK As Double
    Public Property ReferenceWPerM2K As Double
    Public Property ReferenceAlpha As Double

    ' A creatable COM class must have a Public Sub New() 
    ' With no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject. 
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Saves the private fields, not the properties. A value still held only at building level is
    ''' therefore not written for a set that has not been read yet.
    ''' </summary>
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise

        ' Must be set before the nested calls below, so that file, element, zone and group
        ' serialisers can reach the set being saved. This is one shared slot, so two saves must
        ' not overlap.
        CurrentSavingSourceSet_p = Me

        node.Serialise("GUID", _GUID)
        node.SerialiseEnum(Of BuildingUseType)("BuildingType", _BuildingType)
        node.Serialise("AirPermeability", _AirPermeability)
        node.SerialiseEnum(Of CIBSEBuildingUseType)("CIBSEBuildingType", _CIBSEBuildingType)
        node.SerialiseEnum(Of CIBSEBuildingSizeType)("CIBSEBuildingSize", _CIBSEBuildingSize)

        node.Serialise(Of FileDetails)("SourceTBD", SourceTBD)
        node.Serialise(Of FileDetails)("SourceT3D", SourceT3D)

        node.Serialise(Of FileDetails)("NotionalTBD", NotionalTBD)
        node.Serialise(Of FileDetails)("NotionalT3D", NotionalT3D)

        node.Serialise(Of FileDetails)("PCMSourceTBD", PCMSourceTBD)

        node.Serialise(Of BuildingElement)("BuildingElement", BuildingElements)
        node.Serialise(Of Zone)("Zone", Zones)
        node.Serialise(Of ZoneGroup)("ZoneGroup", ZoneGroups)
        node.Serialise("ReExport", ReExport)
        node.Serialise("HasExternalZones", HasExternalZones)
        node.Serialise("ShadowStepSize", ShadowStepSize)
        node.Serialise("bRemove", bRemove)
        node.Serialise("TotalVolume", TotalVolume)
        node.Serialise("NumberOutputGroups", NumberOutputGroups)

        'CE output at the sourceset level
        node.Serialise("ActualAreaExt", ActualAreaExt)
        node.Serialise("ActualWPerK", ActualWPerK)
        node.Serialise("ActualWPerM2K", ActualWPerM2K)
        node.Serialise("ActualAlpha", ActualAlpha)

        node.Serialise("NotionalAreaExt", NotionalAreaExt)
        node.Serialise("NotionalWPerK", NotionalWPerK)
        node.Serialise("NotionalWPerM2K", NotionalWPerM2K)
        node.Serialise("NotionalAlpha", NotionalAlpha)

        node.Serialise("ReferenceAreaExt", ReferenceAreaExt)
        node.Serialise("ReferenceWPerK", ReferenceWPerK)
        node.Serialise("ReferenceWPerM2K", ReferenceWPerM2K)
        node.Serialise("ReferenceAlpha", ReferenceAlpha)

        ' Not reached if a nested call throws, and the slot then keeps pointing at this set.
        CurrentSavingSourceSet_p = Nothing
    End Sub


    Private Shared CurrentSavingSourceSet_p As SourceSet = Nothing
    Public Shared ReadOnly Property CurrentSavingSourceSet As SourceSet
        Get
            Return CurrentSavingSourceSet_p
        End Get
    End Property

End Class

''' <summary>
''' COM-facing list whose members all act on the Collection passed to SetParent. Every member throws
''' until SetParent has been called.
''' </summary>
Public Class IZones
    Inherits CollectionBase


    Private parent_p As Collection(Of Zone)


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hidden from COM because its parameter is a generic collection.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Sub SetParent(ByVal parent As Collection(Of Zone))
        parent_p = parent
    End Sub

    Public Sub Add(ByVal item As Zone)
        parent_p.Add(item)
    End Sub
    Public Sub Clear()
        parent_p.Clear()
    End Sub

    Public Function Contains(ByVal item As Zone) As Boolean
        Return parent_p.Contains(item)
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return parent_p.Count
        End Get
    End Property

    Public Function GetEnumerator() As Object
        Return parent_p.GetEnumerator()
    End Function

    Public Function IndexOf(ByVal item As Zone) As Integer
        Return parent_p.IndexOf(item)
    End Function

    Public Sub Insert(ByVal index As Integer, _
                                 ByVal item As Zone)
        parent_p.Insert(index, item)
    End Sub

    Public Sub Remove(ByVal item As Zone)
        parent_p.Remove(item)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        parent_p.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Throws KeyNotFoundException when the GUID is missing and throws when GUIDs repeat, unlike
    ''' SourceSet.ZoneByGUID, which returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property ItemByGUID(ByVal guid As String) As Zone
        Get

            Return parent_p.ToDictionary(Of String)(Function(z) z.GUID)(guid)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal index As Integer) As Zone
        Get
            Return parent_p.Item(index)
        End Get
    End Property

End Class
