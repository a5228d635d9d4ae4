' Builds four lookup tables of peak loads: peak sensible heating and cooling per zone, and grouped
' peak heating and cooling per HVAC system. GenerateDictionaries either fills fixed placeholder
' values when a user registry setting asks to skip flow sizing, or opens each of the model's TSD
' result files read-only in turn. For each file, the four Gen methods query it through the shared
' tsddoc field, so they must run after the document is opened and before it is released. Between
' steps the run checks for cancellation, and on cancellation releases the COM document before
' returning. The file also declares helper classes and a COM-visible, XML-serialisable building
' element.
Option Strict On
Imports TPDx
Imports TPD
Imports TCD
Imports TSD
Imports TAS3D
Imports TBD
Imports HelperClasses
Imports System.IO
Imports System.Collections.ObjectModel
Imports EDSL.Controls

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Holds one zone from the TPDx model and one from this project's zone data side by side.
    ''' </summary>
    Private Class CombinedZone
        Public Property tpdxZone As TPDx.Zone
        Public Property ukbrdataZone As UKBRData.Zone
    End Class

    Private Class ICHVACPair
        Public Property ActivityID As Integer
        Public Property hvacType As tpdxEnums.SystemType
        Public Property multiplicity As Integer
        Public Property excluded As Boolean
        Sub New(aID As Integer, type As tpdxEnums.SystemType, multi As Integer, excluded As Boolean)
            Me.ActivityID = aID
            Me.hvacType = type
            Me.multiplicity = multi
            Me.excluded = excluded
        End Sub

        ''' <summary>
        ''' Returns True only when all four fields are equal; the order of the checks only decides
        ''' which mismatch exits first.
        ''' </summary>
        Function Matches(aID As Integer, type As tpdxEnums.SystemType, multi As Integer, excluded As Boolean) As Boolean
            If type <> Me.hvacType Then Return False
            If aID <> Me.ActivityID Then Return False
            If multi <> Me.multiplicity Then Return False
            If excluded <> Me.excluded Then Return False
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Owns the open TSD document and the four result dictionaries; callers read the results
    ''' through the Get functions once GenerateDictionaries has finished.
    ''' </summary>
    Private Class DictionaryGenObj
        Private tsddoc As TSDDocument
        ''' <summary>
        ''' When no worker is passed in, a new BackgroundWorker is made, so CancellationPending
        ''' stays False and the cancellation checks never stop the run.
        ''' </summary>
        Private _thread As System.ComponentModel.BackgroundWorker = Nothing
        Private pshDict As New Dictionary(Of String, Double)
        Private pscDict As New Dictionary(Of String, Double)
        Private pghDict As New Dictionary(Of String, Double)
        Private pgcDict As New Dictionary(Of String, Double)

        Sub Clear()
            pshDict.Clear()
            pscDict.Clear()
            pghDict.Clear()
            pgcDict.Clear()
        End Sub

        Public Sub GenerateDictionaries(model As Model, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing)
            Try
                Me._thread = If(bgw, New System.ComponentModel.BackgroundWorker)
                ' Dictionary.Add throws on a duplicate key, so clearing first lets the object be
                ' reused for a second run.
                Me.Clear()

                ' A missing registry value defaults to False, so the TSD path is taken unless the
                ' setting is explicitly set.
                Dim bSkip As Boolean = CBool(System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False))

                If bSkip Then
                    For Each zone In model.Zones
                        pscDict.Add(zone.GUID, 1000)
                        pshDict.Add(zone.GUID, 1000)
                    Next
                    For Each system As HVACSystem In model.Systems
                        ' A system's placeholder grows with its zone count, e.g. a system serving
                        ' 3 zones gets 3000.
                        pgcDict.Add(system.TPDxGUID, 1000.0 * system.Zones.Count)
                        pghDict.Add(system.TPDxGUID, 1000.0 * system.Zones.Count)
                    Next
                Else
                    ' The per-zone dictionaries use Add, so a zone reported by two TSD files
                    ' raises an exception that the Catch below reports. The group dictionaries add
                    ' the values together instead.
                    For Each tsdPath In model.TSDs

                        ' If a file cannot be opened, the method returns and keeps whatever
                        ' earlier files already added.
                        If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(tsdPath, False) Then
                            Return
                        End If

                        tsddoc = Nothing
                        EDSL.Controls.Retry.RetryAction(Sub() tsddoc = New TSDDocumentClass(), 5, 100)
                        tsddoc.openReadOnly(tsdPath)

                        GenPSHDict()
                        ' Each query is followed by a cancellation check that releases the COM
                        ' document before returning, so the file is not left held open.
                        If Me._thread.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(Me.tsddoc)
                            Me.tsddoc = Nothing
                            Return
                        End If

                        GenPSCDict()
                        If Me._thread.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(Me.tsddoc)
                            Me.tsddoc = Nothing
                            Return
                        End If

                        GenPGHDict(model)
                        If Me._thread.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(Me.tsddoc)
                            Me.tsddoc = Nothing
                            Return
                        End If

                        GenPGCDict(model)
                        If Me._thread.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(Me.tsddoc)
                            Me.tsddoc = Nothing
                            Return
                        End If

                        ' The document is released after each file, so every file in the loop gets
                        ' its own fresh instance.
                        EDSL.Controls.FileAccess.ClearCOMObject(tsddoc)
                        tsddoc = Nothing

                    Next
                End If

            Catch ex As Exception
                ' The handler releases any open document and shows the failure in a message box.
                ' No exception reaches the caller, so the dictionaries may be left partly filled.
                If Me.tsddoc IsNot Nothing Then
                    EDSL.Controls.FileAccess.ClearCOMObject(Me.tsddoc)
                    Me.tsddoc = Nothing
                End If
                MsgBox("Unexpected error starting tasks: " & vbNewLine & vbNewLine & ex.TargetSite.Name & vbNewLine & vbNewLine & ex.StackTrace & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Returns the live dictionary rather than a copy, so later runs of GenerateDictionaries
        ''' change what the caller holds.
        ''' </summary>
        Public Function GetPSHDict() As Dictionary(Of String, Double)
            Return pshDict
        End Function

        Public Function GetPSCDict() As Dictionary(Of String, Double)
            Return pscDict
        End Function

        Public Function GetPGHDict() As Dictionary(Of String, Double)
            Return pghDict
        End Function

        Public Function GetPGCDict() As Dictionary(Of String, Double)
            Return pgcDict
        End Function

        Private Sub GenPSCDict()   'This is peak sensible zone cooling load

            'Check TSD using SimulationData
            Dim pscType(3) As Short
            pscType(0) = 14
            pscType(1) = 15
            pscType(2) = 8
            pscType(3) = 7

            '0 - zoneName, 1 - Sensible Cooling Load (= Casual + Solar)
            Dim outputParams As Object(,) = CType(tsddoc.SimulationData.GetBuildingData().GetPeakZoneGains(pscType), Object(,))
            ' The result is a 2-D array with identifiers in row 0 and values in row 1.
            ' GetUpperBound(1) is the last column index, so the inclusive loop visits every
            ' column, e.g. 12 zones give bound 11 and i runs 0 to 11.
            Dim numberZones As Integer = outputParams.GetUpperBound(1)
            For i = 0 To numberZones
                Dim zoneGUID As String = CStr(outputParams(0, i))
                Dim sensibleCoolingLoad As String = CStr(outputParams(1, i))
                ' Values arrive as Object and pass through CStr and then CDbl, so the number is
                ' parsed with the current culture.
                pscDict.Add(zoneGUID, CDbl(sensibleCoolingLoad))
            Next

        End Sub

        ''' <summary>
        ''' Uses the heating design day named "NCM Design Day" rather than the annual simulation,
        ''' and takes a single gain code.
        ''' </summary>
        Private Sub GenPSHDict()   'This is Peak zone Heating Load

            Dim pshType(0) As Short
            pshType(0) = 5

            Dim dayIndex As Integer = 0
            Dim hddata As TSD.HeatingDesignData = CType(tsddoc.SimulationData.GetHeatingDesignData(dayIndex), TSD.HeatingDesignData)

            'Find the correct design day
            While (Not hddata Is Nothing)
                If hddata.name = "NCM Design Day" Then Exit While
                dayIndex += 1
                hddata = CType(tsddoc.SimulationData.GetHeatingDesignData(dayIndex), TSD.HeatingDesignData)
            End While

            '0 - zoneName, 1 - Sensible Heating Load (= Heat Loss)
            Dim outputParams As Object(,) = CType(hddata.GetPeakZoneGains(pshType), Object(,))
            Dim numberZones As Integer = outputParams.GetUpperBound(1)
            For i = 0 To numberZones
                Dim zoneName As String = CStr(outputParams(0, i))
                Dim sensibleHeatingLoad As String = CStr(outputParams(1, i))
                pshDict.Add(zoneName, CDbl(sensibleHeatingLoad))
            Next

        End Sub

        Private Sub GenPGCDict(model As Model)

            Dim pgcType(3) As Short
            pgcType(0) = 14
            pgcType(1) = 15
            pgcType(2) = 8
            pgcType(3) = 7

            ' Uses the same four gain codes as GenPSCDict, but summed over groups of zones instead
            ' of per zone.
            Dim bldgData As TSD.BuildingData = tsddoc.SimulationData.GetBuildingData()

            Dim ZoneNames As New Collection(Of String)
            For Each system As HVACSystem In model.Systems
                ' Returning here leaves pgcDict unchanged for this file; GenerateDictionaries then
                ' sees the pending cancellation and stops.
                If Me._thread.CancellationPending Then
                    Return
                End If
                If system IsNot Nothing Then
                    ' Each group string is the system GUID followed by its zone GUIDs, joined with
                    ' colons, e.g. "S1:Z1:Z2" for a system serving two zones. Systems that are
                    ' Nothing contribute no group.
                    Dim hvacZoneNames As String = system.TPDxGUID
                    For Each zone In system.Zones
                        hvacZoneNames += ":" & zone.GUID
                    Next
                    ZoneNames.Add(hvacZoneNames)

                End If
            Next
            Dim ZoneNamesArray = ZoneNames.ToArray()

            Dim outputParams As Object(,) = CType(bldgData.GetPeakZoneGroupGains(ZoneNamesArray, pgcType), Object(,))

            Dim ZoneGroupNamesLength As Integer = outputParams.GetUpperBound(1)

            For i As Integer = 0 To ZoneGroupNamesLength
                Dim zonegroupname As String = CStr(outputParams(0, i))
                Dim zonegrouppower As String = CStr(outputParams(1, i))

                ' Totals build up across TSD files, e.g. a group given 4000 by one file and 2500
                ' by another ends at 6500.
                If pgcDict.ContainsKey(zonegroupname) Then
                    pgcDict(zonegroupname) += CDbl(zonegrouppower)
                Else
                    pgcDict.Add(zonegroupname, CDbl(zonegrouppower))
                End If
            Next i

        End Sub

        ''' <summary>
        ''' Combines GenPSHDict's design-day search with GenPGCDict's grouping, so grouped heating
        ''' peaks come from the named design day only.
        ''' </summary>
        Private Sub GenPGHDict(model As Model)

            Dim pghType(0) As Short
            pghType(0) = 5

            Dim dayIndex As Integer = 0
            Dim hddata As TSD.HeatingDesignData = CType(tsddoc.SimulationData.GetHeatingDesignData(dayIndex), TSD.HeatingDesignData)

            'Find the correct design day
            While (Not hddata Is Nothing)
                If hddata.name = "NCM Design Day" Then Exit While
                dayIndex += 1
                hddata = CType(tsddoc.SimulationData.GetHeatingDesignData(dayIndex), TSD.HeatingDesignData)
            End While

            Dim ZoneNames As New Collection(Of String)
            For Each system As HVACSystem In model.Systems
                If Me._thread.CancellationPending Then
                    Return
                End If
                If system IsNot Nothing Then
                    Dim hvacZoneNames As String = system.TPDxGUID
                    For Each zone In system.Zones
                        hvacZoneNames += ":" & zone.GUID
                    Next
                    ZoneNames.Add(hvacZoneNames)
                End If
            Next

            Dim ZoneNamesArray = ZoneNames.ToArray()

            ' The same zone-group strings as in GenPGCDict are passed here, so the heating and
            ' cooling group keys line up when the TSD names them alike.
            Dim outputParams As Object(,) = CType(hddata.GetPeakZoneGroupGains(ZoneNamesArray, pghType), Object(,))

            Dim ZoneGroupNamesLength As Integer = outputParams.GetUpperBound(1)

            For i As Integer = 0 To ZoneGroupNamesLength
                Dim zonegroupname As String = CStr(outputParams(0, i))
                Dim zonegrouppower As String = CStr(outputParams(1, i))
                ' Like the cooling groups, heating totals are summed when several files report the
                ' same group.
                If pghDict.ContainsKey(zonegroupname) Then
                    pghDict(zonegroupname) += CDbl(zonegrouppower)
                Else
                    pghDict.Add(zonegroupname, CDbl(zonegrouppower))
                End If
            Next i

        End Sub

    End Class

End Class

''' <summary>
''' ComClass exposes this type and its public members to COM clients.
''' </summary>
<ComClass()>
Public Class BuildingElement
    Implements IXmlSerialise

    Public Property Name As String
    Public Property GUID As String
    Public Property UValue As Double
    Public Property Area As Double
    Public Property bRemove As Boolean
    ''' <summary>
    ''' New elements start as Unassigned until a type is set.
    ''' </summary>
    Public Property BEType As BuildingElementType = BuildingElementType.Unassigned

    Public ReadOnly Property BETypeString As String
        Get
            ' The display text comes from BETypeToString, so it always follows the current BEType
            ' value.
            Return BETypeToString(Me.BEType)
        End Get
    End Property

    ''' <summary>
    ''' Writes each property under its own property name, with BEType going through SerialiseEnum
    ''' rather than the plain Serialise overloads.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise(NameOf(Name), Me.Name)
        node.Serialise(NameOf(GUID), Me.GUID)
        node.Serialise(NameOf(UValue), Me.UValue)
        node.Serialise(NameOf(Area), Me.Area)
        node.Serialise(NameOf(bRemove), Me.bRemove)
        node.SerialiseEnum(NameOf(BEType), Me.BEType)
    End Sub

End Class
