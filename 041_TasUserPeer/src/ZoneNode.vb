''' <summary>
''' Tree node for one zone: a GUID fixed at construction, an editable name, a group name, an
''' included flag and an icon. setIcon uses the iconstate value as an index into the image list (0
''' for included, 1 for excluded), so the list needs images at both positions. It also sets
''' isIncluded, which keeps the icon and the flag in step. Setting isIncluded directly leaves the
''' icon unchanged. The constructor stores the image list before calling setIcon, which depends on
''' it. myIcon is untyped and returns Object.
''' </summary>
Public Class ZoneNode

    Inherits EDSL.Controls.Tree.Node

    Sub New(zoneName As String, zoneGuid As Guid, imglist As ImageList, isIncluded As iconstate, zoneGroupStr As String)
        Me.NameField = zoneName
        Me.ZoneGuidField = zoneGuid
        Me.zoneImageListField = imglist
        setIcon(isIncluded)
        zoneGroupName = zoneGroupStr
    End Sub

    Dim ZoneGuidField As Guid
    Dim NameField As String
    Dim includedField As Boolean = False
    Dim zoneImageListField As ImageList
    Dim zoneIcon As Image
    Public zoneGroupName As String

    Enum iconstate
        zoneIncluded = 0
        zoneExcluded = 1
    End Enum

    Public ReadOnly Property zoneGuid As Guid
        Get
            Return ZoneGuidField
        End Get
    End Property

    Public Property zoneName As String
        Get
            Return NameField
        End Get
        Set(value As String)
            Me.NameField = value
        End Set
    End Property

    Public Property isIncluded As Boolean
        Get
            Return Me.includedField
        End Get
        Set(value As Boolean)
            Me.includedField = value
        End Set
    End Property

    Public Sub setIcon(istate As ZoneNode.iconstate)
        If istate = ZoneNode.iconstate.zoneIncluded Then
            zoneIcon = zoneImageListField.Images(ZoneNode.iconstate.zoneIncluded)
            Me.isIncluded = True
        ElseIf istate = ZoneNode.iconstate.zoneExcluded Then
            zoneIcon = zoneImageListField.Images(ZoneNode.iconstate.zoneExcluded)
            Me.isIncluded = False
        End If
    End Sub

    Public ReadOnly Property myIcon
        Get
            Return zoneIcon
        End Get
    End Property
End Class
