' The ZoneNode part supplies the grid text for a zone's RCR, RCR limit, RCR exceeded status,
' atrium height and occupancy sensor flag, each chosen by Project.globalRegYear. Getters read
' lightZone.SpaceType and show placeholders such as "-", "N/A" or "" for group nodes or for years
' that do not use a value. The setters for atrium height and occupancy flag copy the value to
' every child zone of lightGroup when the node is a group, then to lightZone. Reading RCRExceeded
' can also write back to the stored flag.
Imports TasConv
Imports EDSL.Controls.Tree
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits Form

#Region "Zone Node"
    'Zone Nodes hold Lighting Zones and Lighting Zone Groups
    ' Supplemental zone nodes carry a reference to the parent Zone Group
    Partial Private Class ZoneNode
        Inherits Node

#Region "Component Fields"
#End Region

        ''' <summary>
        ''' Zones under 2010 or 2013 show the stored RCR rounded to two decimals, so 3.456 becomes
        ''' "3.46". Groups, reg2016 and any unmatched year keep "-".
        ''' </summary>
        Public ReadOnly Property RCR As String
            Get
                Dim RCRFormat As String = "-"
                If IsGroup Then
                    RCRFormat = "-"
                Else
                    Select Case Project.globalRegYear
                        Case regYear.reg2007
                            RCRFormat = "N/A"
                        Case regYear.reg2010, regYear.reg2013
                            RCRFormat = CStr(Math.Round(CDbl(lightZone.SpaceType.RCR), 2))
                        Case regYear.reg2016
                    End Select
                End If
                Return RCRFormat
            End Get
        End Property

        ''' <summary>
        ''' The default here is "" rather than "-", so reg2016 and unmatched years return an empty
        ''' string while groups return "-".
        ''' </summary>
        Public ReadOnly Property RCRLimit As String
            Get
                Dim RCRLimitFormat As String = ""
                If IsGroup Then
                    RCRLimitFormat = "-"
                Else
                    Select Case Project.globalRegYear
                        Case regYear.reg2007
                            RCRLimitFormat = "N/A"
                        Case regYear.reg2010, regYear.reg2013
                            ' The limit values -2 and -1 map to labels. Any other limit is printed
                            ' as stored, so 5 becomes "5".
                            Select Case lightZone.SpaceType.RCRLimit
                                Case Is = (-2) : RCRLimitFormat = "Corridor 8ft Rule"
                                Case Is = -1 : RCRLimitFormat = "N/A"
                                Case Else : RCRLimitFormat = CStr(lightZone.SpaceType.RCRLimit)
                            End Select
                        Case regYear.reg2016
                    End Select
                End If
                Return RCRLimitFormat
            End Get
        End Property

        ''' <summary>
        ''' The stored flag is read before the group check, so lightZone must be set even on group
        ''' nodes. reg2016 returns that stored flag unchanged.
        ''' </summary>
        Public Property RCRExceeded As String
            Get
                Dim rcrSettingFlag As String = lightZone.SpaceType.RCRExceeded
                If isGroupField Then
                    rcrSettingFlag = ""
                Else
                    Select Case Project.globalRegYear
                        Case regYear.reg2007
                            rcrSettingFlag = "Default"
                        Case regYear.reg2010, regYear.reg2013
                            Select Case lightZone.SpaceType.RCRLimit
                                Case Is = (-2), -1 '-2 is Corridor 8ft Rule, -1 is N/A
                                    ' With a placeholder limit no comparison is made. Only a user
                                    ' override survives, and the stored value is not written.
                                    If String.Equals(lightZone.SpaceType.RCRExceeded, "RCR Exceeded (User)") Then
                                        rcrSettingFlag = "RCR Exceeded (User)"
                                    Else
                                        rcrSettingFlag = "Default"
                                    End If
                                Case Else
                                    If String.Equals(lightZone.SpaceType.RCRExceeded, "RCR Exceeded (User)") Then
                                        rcrSettingFlag = "RCR Exceeded (User)"
                                    ElseIf lightZone.SpaceType.RCR > lightZone.SpaceType.RCRLimit Then
                                        rcrSettingFlag = "RCR Exceeded"
                                        lightZone.SpaceType.RCRExceeded = rcrSettingFlag
                                    Else
                                        rcrSettingFlag = "Default"
                                    End If
                            End Select
                        Case regYear.reg2016
                    End Select
                End If
                Return rcrSettingFlag
            End Get
            Set(value As String)
                ' For group nodes the incoming value is ignored and the flag is cleared.
                If isGroupField Then
                    lightZone.SpaceType.RCRExceeded = ""
                Else
                    lightZone.SpaceType.RCRExceeded = value
                End If
            End Set
        End Property

        Public Property AtriumHeight As String
            Get
                Dim hgtFormat As String = "-"
                'No override from the light Group, this is a zone only property
                Select Case Project.globalRegYear
                    Case regYear.reg2007
                        hgtFormat = "N/A"
                    Case regYear.reg2010
                        ' Only atrium space types for the active year show a height. Every other
                        ' space type keeps "-".
                        If (lightZone.SpaceType.spaceType2010 = LightingSpaceType2010.Atrium_First40ft Or lightZone.SpaceType.spaceType2010 = LightingSpaceType2010.Atrium_Above40ft) Then
                            hgtFormat = (New TasConverter).GetStringByValue(lightZone.SpaceType.AtriumHeight, 12, 0, -1)
                        End If
                    Case regYear.reg2013
                        If (lightZone.SpaceType.spaceType2013 = LightingSpaceType2013.Atrium_First20ft Or lightZone.SpaceType.spaceType2013 = LightingSpaceType2013.Atrium_Second20ft Or lightZone.SpaceType.spaceType2013 = LightingSpaceType2013.Atrium_Above40ft) Then
                            hgtFormat = (New TasConverter).GetStringByValue(lightZone.SpaceType.AtriumHeight, 12, 0, -1)
                        End If
                    Case regYear.reg2016
                        If (lightZone.SpaceType.spaceType2016 = LightingSpaceType2016AppendixGTable3_7.Atrium_First40ft Or lightZone.SpaceType.spaceType2016 = LightingSpaceType2016AppendixGTable3_7.Atrium_Above40ft) Then
                            hgtFormat = (New TasConverter).GetStringByValue(lightZone.SpaceType.AtriumHeight, 12, 0, -1)
                        End If
                End Select
                Return hgtFormat
            End Get
            Set(value As String)
                ' One converter parses the text for each target. The space type is not checked, so
                ' a height is written even for non-atrium zones.
                Dim conv As New TasConverter
                'If the Node is a group then we need to push the property down to each child zone and the group itself
                If isGroupField AndAlso lightGroup IsNot Nothing Then
                    For Each zone In lightGroup.ChildZones
                        zone.SpaceType.AtriumHeight = CSng(conv.GetValueByString(value, 12, -1, 0))
                    Next
                End If
                lightZone.SpaceType.AtriumHeight = CSng(conv.GetValueByString(value, 12, -1, 0))
            End Set
        End Property

        Public Property OccupancySensorFlag As Boolean
            Get
                Dim osFlag As Boolean = False
                ' The stored flag is reported only under reg2016. Other years show False even if
                ' the flag is set.
                Select Case Project.globalRegYear
                    Case regYear.reg2016
                        osFlag = lightZone.SpaceType.OSFlag
                End Select
                Return osFlag
            End Get
            Set(value As Boolean)
                'If the Node is a group then we need to push the property down to each child zone and the group itself
                If isGroupField AndAlso lightGroup IsNot Nothing Then
                    ' The setter writes regardless of year, so a value set while another year is
                    ' active is kept and shows up once reg2016 is selected.
                    For Each zone In lightGroup.ChildZones
                        zone.SpaceType.OSFlag = value
                    Next
                End If
                lightZone.SpaceType.OSFlag = value
            End Set
        End Property

    End Class
#End Region

End Class
