' Holds one group of inputs for a Run: the TPD, BRUKL import and EPC import file references, a
' TPDx template model, a collection of BuildingSets and a ResultSet. The copy constructor rebinds
' file references to the new run's directory by file name and builds new BuildingSet and ResultSet
' objects against the new parent Run. RetrieveTSDData opens each TSD file of each BuildingSet and
' sums hourly lighting and equipment results over all exported zones, weighting each zone by its
' system multiplicity. It then replaces the Lighting and Equipment entries in the ResultSet, and
' for the run's actual file set it also totals each zone's summer solar gain. Serialise writes the
' fields in a fixed order and publishes this instance through CurrentSavingFileSet while it runs.
Imports System.Runtime.InteropServices
Imports TPDx
Imports EDSL.Controls

''' <summary>
''' Represents a group of related data files: TPD, BREMIMP, EPCIMP and AllTSD;
''' has a constructor allowing partial completion.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class FileSet : Implements IXmlSerialise

#Region "Private fields"
    ''' <summary>
    ''' The owning Run. RetrieveTSDData reaches the project building through it and compares this
    ''' instance with the run's ActualFileSet, so it must be set before that call.
    ''' </summary>
    Private parentRunField As Run
    Private TPDxTemplateField As TPDx.Model
    Private TPDFileField As FileDetails
    Private BRUKLIMPFileField As FileDetails
    Private EPCIMPFileField As FileDetails
    Private BuildingSetField As New Collections.ObjectModel.Collection(Of BuildingSet)
    Private ResultSetField As ResultSet
    ''' <summary>
    ''' Shared across the process: set only while Serialise runs and Nothing otherwise, so only one
    ''' FileSet at a time can be reported as being saved.
    ''' </summary>
    Private Shared CurrentSavingFileSetField As FileSet = Nothing
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Used by deserialisation. The parent run stays Nothing until a Run assigns ParentRun.
    ''' </summary>
    Public Sub New() ' Need this to avoid XML serialising issues
    End Sub

    Public Sub New(parent As Run)
        Me.parentRunField = parent
    End Sub

    Public Sub New(toCopy As FileSet, parent As Run)
        Me.parentRunField = parent

        'Copy files - they should have already been copied to the run directory
        If toCopy.TPDxTemplate IsNot Nothing Then
            Me.TPDxTemplate = toCopy.TPDxTemplate.Clone
        End If
        ' The getters never return Nothing, so an unset source file simply has FileName "". A set
        ' one is rebuilt as run directory, separator and file name, e.g. "a.tpd" under run folder
        ' R2 becomes R2\a.tpd, and its constructor reads that file's last write time.
        If Not toCopy.TPDFile.FileName = "" Then
            Me.TPDFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.TPDFile.FileName)
        End If
        If Not toCopy.BRUKLIMPFile.FileName = "" Then
            Me.BRUKLIMPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLIMPFile.FileName)
        End If
        If Not toCopy.EPCIMPFile.FileName = "" Then
            Me.EPCIMPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCIMPFile.FileName)
        End If

        'Copy all BuildingSets
        For Each sourceBS In toCopy.BuildingSet
            ' Each copied BuildingSet is bound to the new parent run, not the source run.
            Dim newBS = New BuildingSet(sourceBS, parent)
            Me.BuildingSet.Add(newBS)
        Next

        'Copy the resultset
        If toCopy.ResultSet IsNot Nothing Then Me.ResultSet = New ResultSet(toCopy.ResultSet, parent)
    End Sub
#End Region

#Region "Properties"
    Public Property EPCIMPFile As FileDetails
        Get
            ' Created lazily on first read, so callers such as the copy constructor can read
            ' FileName without a null check. The same pattern is used for BRUKLIMPFile and
            ' TPDFile.
            If EPCIMPFileField Is Nothing Then EPCIMPFileField = New FileDetails()
            Return EPCIMPFileField
        End Get
        Set(value As FileDetails)
            EPCIMPFileField = value
        End Set
    End Property

    Public Property BRUKLIMPFile As FileDetails
        Get
            If BRUKLIMPFileField Is Nothing Then BRUKLIMPFileField = New FileDetails()
            Return BRUKLIMPFileField
        End Get
        Set(value As FileDetails)
            BRUKLIMPFileField = value
        End Set
    End Property

    Public Property TPDFile As FileDetails
        Get
            If TPDFileField Is Nothing Then TPDFileField = New FileDetails()
            Return TPDFileField
        End Get
        Set(value As FileDetails)
            TPDFileField = value
        End Set
    End Property

    Public Property BuildingSet As Collections.ObjectModel.Collection(Of BuildingSet)
        Get
            Return BuildingSetField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of BuildingSet))
            BuildingSetField = value
        End Set
    End Property

    Public Property TPDxTemplate As TPDx.Model
        Get
            Return TPDxTemplateField
        End Get
        Set(value As TPDx.Model)
            TPDxTemplateField = value
        End Set
    End Property

    Public Property ResultSet As ResultSet
        Get
            Return ResultSetField
        End Get
        Set(value As ResultSet)
            ResultSetField = value
        End Set
    End Property

    Public Property ParentRun As Run
        Get
            Return parentRunField
        End Get
        Set(value As Run)
            parentRunField = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Rebuilds the hourly lighting and equipment load data from TSD simulation files. An optional
    ''' BackgroundWorker is polled for cancellation between steps, and every exit path releases the
    ''' COM document.
    ''' </summary>
    Public Sub RetrieveTSDData(Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing)
        'NOTE it's quite inefficient to potentially go reopening the same tsd file again and again

        Dim tsdDoc As TSD.TSDDocument : tsdDoc = Nothing
        ' Names the current stage so that the catch block can report where a failure happened.
        Dim step_ = ""
        Try
            ' This check runs before anything is cleared, so a cancellation here leaves the
            ' existing results untouched. Later exits happen after the clearing below.
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                FileAccess.ClearCOMObject(tsdDoc)
                tsdDoc = Nothing
                Exit Sub
            End If
            If Me.ResultSet Is Nothing Then Me.ResultSet = New ResultSet
            step_ = "preparing variables"
            Me.ResultSet.Lighting.Clear()
            Me.ResultSet.Equipment.Clear()
            ' Walks backwards so that removing an item does not shift the indices still to be
            ' visited. Only Lighting and Equipment demand items are removed; other demand types
            ' are kept.
            For ldae = Me.ResultSet.Demand.Count - 1 To 0 Step -1
                Dim demi = Me.ResultSet.Demand(ldae)
                If (demi.type = DemandType.Equipment) Or (demi.type = DemandType.Lighting) Then
                    Me.ResultSet.Demand.Remove(demi)
                End If
            Next
            Dim resi = New ResultItem
            Dim rese = New ResultItem

            Dim thisRun = Me.ParentRun
            'Initialise the load data to 0
            Dim lo(8759) As Single
            Dim le(8759) As Single
            For j = 0 To 8759
                lo(j) = 0
                le(j) = 0
            Next
            'For each building
            For Each bv In Me.BuildingSet
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                    FileAccess.ClearCOMObject(tsdDoc)
                    tsdDoc = Nothing
                    Exit Sub
                End If
                For Each tf In bv.TSDFiles
                    If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                        FileAccess.ClearCOMObject(tsdDoc)
                        tsdDoc = Nothing
                        Exit Sub
                    End If
                    ' If any TSD file cannot be opened read-only, the whole method returns. The
                    ' Lighting and Equipment entries have already been cleared by then and are not
                    ' rebuilt.
                    If Not FileAccess.TryOpenFileReadOnly(tf.FilePath, False) Then
                        Exit Sub
                    End If
                    step_ = "opening tsd: " + tf.FilePath
                    tsdDoc = Nothing
                    ' tsdDoc is reset first so that a failed creation leaves Nothing for
                    ' ClearCOMObject rather than the previous file's document.
                    Retry.RetryAction(Sub() tsdDoc = New TSD.TSDDocument, 5, 100)
                    If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                        FileAccess.ClearCOMObject(tsdDoc)
                        tsdDoc = Nothing
                        Exit Sub
                    End If
                    tsdDoc.openReadOnly(tf.FilePath)
                    If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                        FileAccess.ClearCOMObject(tsdDoc)
                        tsdDoc = Nothing
                        Exit Sub
                    End If
                    step_ = "retrieving zone data"
                    Dim bd = tsdDoc.SimulationData.GetBuildingData
                    ' Runs before the zone loop so that ExcludeFromExport reflects the current
                    ' system selection when zones are filtered below.
                    Me.ParentRun.Parent.Building.ExcludeNonShellAsBuiltSystems(Me.ParentRun.Parent.Building.TPDxSource) ' Avoids an error where systems can be added to zones after being de-selected
                    'for each day of the year
                    For j = 1 To 365
                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                            FileAccess.ClearCOMObject(tsdDoc)
                            tsdDoc = Nothing
                            Exit Sub
                        End If
                        'for each zone
                        Dim i As Integer = 1
                        ' Zone indices start at 1, and the loop stops at the first index for which
                        ' GetZoneData returns Nothing.
                        While bd.GetZoneData(i) IsNot Nothing
                            Dim zd = bd.GetZoneData(i)
                            Dim zguid = zd.zoneGUID
                            Dim z = Me.ParentRun.Parent.Building.TPDxSource.ZoneByGUID(zguid)
                            ' Zones with no system, or whose system is excluded from export, add
                            ' nothing to any total.
                            If z.System IsNot Nothing AndAlso z.System.ExcludeFromExport = False Then
                                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                    FileAccess.ClearCOMObject(tsdDoc)
                                    tsdDoc = Nothing
                                    Exit Sub
                                End If
                                Dim zb = bv.SourceSet.ZoneByGUID(zd.zoneGUID)
                                ' The solar gain total is reset on day 1 of each TSD file, and
                                ' only for the run's actual file set.
                                If j = 1 AndAlso Me Is thisRun.ActualFileSet AndAlso zb IsNot Nothing Then zb.ActualSolarGain = 0
                                Dim ll As Array = zd.GetDailyZoneResult(j, 8) 'Lights are category 8
                                Dim ee As Array = zd.GetDailyZoneResult(j, 15) 'Plant are category 15
                                Dim gains As Array = Nothing
                                Dim getGains = False
                                ' Solar gains are summed only for days 91 to 273 inclusive (183
                                ' days), and only when this is the actual file set and the zone
                                ' exists in the building set.
                                If j >= 91 AndAlso j <= 273 AndAlso Me Is thisRun.ActualFileSet AndAlso zb IsNot Nothing Then
                                    gains = zd.GetDailyZoneResult(j, 7) 'Solar gains
                                    getGains = True
                                End If
                                'calculate zone load for each hour of the day and add to total
                                For k = 1 To 24
                                    ' Maps a day and hour to a 1-based hour of the year. For
                                    ' example, day 2 hour 1 gives 25 and slot 24; day 365 hour 24
                                    ' gives 8760 and slot 8759.
                                    Dim hour As Integer = k + (j - 1) * 24
                                    ' The load is scaled by the system's multiplicity; the solar
                                    ' gain on the next lines is not.
                                    lo(hour - 1) += (ll(k) * z.System.Multiplicity)
                                    le(hour - 1) += (ee(k) * z.System.Multiplicity)
                                    If getGains Then zb.ActualSolarGain += gains(k)
                                Next
                            End If
                            i += 1
                        End While
                    Next
                    ' Each file's COM document is released before the next file is opened.
                    FileAccess.ClearCOMObject(tsdDoc)
                    tsdDoc = Nothing
                Next
            Next
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                FileAccess.ClearCOMObject(tsdDoc)
                tsdDoc = Nothing
                Exit Sub
            End If
            step_ = "saving tsd load data"
            Dim HVACDataL(8759) As Single
            Dim HVACDataE(8759) As Single
            ' CopyTo copies the values, so the demand items get arrays separate from lo and le,
            ' which the result items hold directly.
            lo.CopyTo(HVACDataL, 0)
            le.CopyTo(HVACDataE, 0)

            resi.HourlyValues = lo
            rese.HourlyValues = le

            ' Appended after the earlier removal, so a completed call leaves one Lighting and one
            ' Equipment demand item from this run.
            Dim demL As New DemandItem(DemandType.Lighting)
            demL.HourlyValues = HVACDataL
            Me.ResultSet.Demand.Add(demL)

            Dim demE As New DemandItem(DemandType.Equipment)
            demE.HourlyValues = HVACDataE
            Me.ResultSet.Demand.Add(demE)

            step_ = "saving tsd load data"

            Me.ResultSet.Lighting.Add(resi)
            Me.ResultSet.Equipment.Add(rese)
        Catch ex As Exception
            ' The error is shown to the user in a message box and not rethrown, so the caller sees
            ' a normal return.
            FileAccess.ClearCOMObject(tsdDoc)
            tsdDoc = Nothing
            MsgBox("failed at step: " + step_ + ", Error: " + ex.Message, , "Error")
        End Try
    End Sub

    Public Sub Serialise(node As TPDx.XmlWrapper) Implements IXmlSerialise.Serialise
        ' Makes this instance reachable through CurrentSavingFileSet while the nested objects
        ' below are serialised; it is cleared after the last element.
        CurrentSavingFileSetField = Me
        node.Serialise(Of TPDx.Model)("TPDxTemplate", TPDxTemplateField)
        node.Serialise(Of FileDetails)("TPDFile", TPDFileField)
        node.Serialise(Of FileDetails)("BRUKLIMPFile", BRUKLIMPFileField)
        node.Serialise(Of FileDetails)("EPCIMPFile", EPCIMPFileField)
        node.Serialise(Of BuildingSet)("BuildingSet", BuildingSetField)
        node.Serialise(Of ResultSet)("ResultSet", ResultSetField)
        CurrentSavingFileSetField = Nothing
    End Sub

    Public Shared ReadOnly Property CurrentSavingFileSet As FileSet
        Get
            Return CurrentSavingFileSetField
        End Get
    End Property
#End Region

End Class
