''' <summary>
''' Exposes a COM class through which a host hands over a TBD document and a file path, then runs
''' the geometry tool either behind a modal form or with no UI. It also defines the XML-serializable
''' classes for a document whose root element is NES. The host must call SetPointer first, because
''' the run path reads the stored document before anything else. RunSAPGeomTool and RunHidden both
''' funnel into RunSAPGeomApp, which checks for zones, records the paths and UI mode in shared
''' fields, prepares and loads the project, then either runs the work routines directly or shows the
''' form. Failure travels through the shared ErrorState flag or, for runtime exceptions, an On Error
''' jump, and ShutDown is called before every return. In the NES classes, the root and each group
''' hold an Object array whose XML element name selects the concrete class, and the dwelling,
''' storey, opening, roof, wall and floor classes mark URN and Version XmlIgnore so those two live
''' only in memory.
''' </summary>
<ComClass(SAPGeomApp.ClassId, SAPGeomApp.InterfaceId, SAPGeomApp.EventsId)> _
Public Class SAPGeomApp

    ''' <summary>
    ''' The ComClass attribute above takes these three GUIDs as the class, interface and events
    ''' identities registered for COM. Changing any of them gives the class a new COM identity, so
    ''' clients bound to the old values no longer find it.
    ''' </summary>
    Public Const ClassId As String = "71F85B3D-A2EF-4c0c-BFF7-071A98F5A8C0"
    Public Const InterfaceId As String = "93E8BEBF-D590-4637-B24D-2D567F85AC60"
    Public Const EventsId As String = "27889275-FCF3-48a1-9449-41B86B7B6A2E"

#Region "Public - COM Visible"

    ''' <summary>
    ''' Stores the host's document in the shared myTBDDoc field, and must run before RunSAPGeomTool
    ''' or RunHidden. If myTBDDoc is still Nothing, the zone check in RunSAPGeomApp raises an
    ''' exception, the On Error handler catches it, and the run returns False.
    ''' </summary>
    Sub SetPointer(doc As TBD.TBDDocument)
        myTBDDoc = Nothing
        myTBDDoc = doc
    End Sub

    ''' <summary>
    ''' Runs with the form shown. Because this is a Sub, the Boolean from RunSAPGeomApp is dropped,
    ''' so callers of this entry point get no success flag.
    ''' </summary>
    Sub RunSAPGeomTool(filepath As String)
        RunSAPGeomApp(filepath, False)
    End Sub

    ''' <summary>
    ''' Runs without the form and returns True only when the whole run ends with ErrorState clear
    ''' and no runtime error reaches the handler. The output path comes from filepath through the
    ''' .tbd to .xlsx replacement below.
    ''' </summary>
    Function RunHidden(filepath As String) As Boolean
        Return RunSAPGeomApp(filepath, True)
    End Function

#End Region 'Public - COM Visible

#Region "Private"

    ''' <summary>
    ''' Shared driver for both public entry points, with steps in a fixed order: zone check, path
    ''' and mode setup, PrepareNewProject, InitialLoad, then the hidden or form branch. ErrorState
    ''' is checked after PrepareNewProject and after the panel's Initialise, and each early exit
    ''' calls ShutDown before returning False.
    ''' </summary>
    Private Function RunSAPGeomApp(filepath As String, HideTheUI As Boolean) As Boolean

        ' Covers the whole function. Any exception from here on, including one raised inside a
        ' called routine, jumps to L0, which logs, calls ShutDown and returns False. If the
        ' ShutDown on the normal path throws, ShutDown runs a second time from L0.
        On Error GoTo L0

        ' Only zone index 0 is probed, and a Nothing there is taken to mean the building has no
        ' zones at all. This check runs before HideUI is set from HideTheUI, so the message box
        ' also appears for RunHidden calls and waits for the user to press OK.
        If myTBDDoc.Building.GetZone(0) Is Nothing Then
            MsgBox("TBD contains no zones. Cannot run SAP Geometry Tool.", MsgBoxStyle.OkOnly, "SAP Geometry Tool")
            ShutDown()
            Return False
        End If

        ' Kept in a shared field. The routines called below take no arguments, so any of them that
        ' needs the path has to read it from there.
        myFilepath = filepath

        ' Set after the zone check but before PrepareNewProject and InitialLoad run, so those
        ' routines see the mode of the current run rather than the previous one. The same flag
        ' picks the branch further down.
        HideUI = HideTheUI

        If HideUI Then
            ' The target path is set only in hidden mode. On a form run, myTargetFilepath keeps
            ' whatever value it already held.
            myTargetFilepath = myFilepath
            ' Every match changes, not just the ending, and case is ignored.
            ' "C:\jobs\house.TBD" becomes "C:\jobs\house.xlsx", and "C:\a.tbd\b.tbd" becomes
            ' "C:\a.xlsx\b.xlsx". A mixed-case ".Tbd" becomes ".xlsx" too.
            myTargetFilepath = System.Text.RegularExpressions.Regex.Replace(myTargetFilepath, "\.tbd", ".xlsx", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If

        ' Failure here is read from the shared ErrorState flag, which is tested straight after. An
        ' exception would instead take the On Error jump to L0.
        PrepareNewProject()
        If ErrorState Then
            ShutDown()
            Return False
        End If

        ' ErrorState is not tested after this call, so a failure flagged here does not stop the
        ' branch below. It still makes the final Return give False.
        InitialLoad()

        ' Hidden runs go straight to the work routines. Form runs hand control to frmMain until
        ' the dialog closes.
        If HideUI Then

            ' UpdateKeyring runs before RunMainSub, and neither call is followed by an ErrorState
            ' check here. The flag is read only at the final Return.
            UpdateKeyring()
            RunMainSub()

        Else
            ' A new form instance is built on every form run, so no form-level state carries over
            ' from an earlier call.
            myMainForm = New frmMain
            ' The dwellings panel is initialised before the dialog opens. ErrorState is checked in
            ' between, so a failed initialisation never shows the form.
            myMainForm.PanelCreateDwellings.Initialise()
            If ErrorState Then
                ShutDown()
                Return False
            End If
            ' ShowDialog blocks until the user closes the form, so the ShutDown below runs only
            ' after that.
            myMainForm.ShowDialog()
        End If

        ' Normal-path cleanup. The return value is read from ErrorState after ShutDown has run, so
        ' anything ShutDown does to that flag changes the result.
        ShutDown()

        ' Example: a hidden run in which no routine sets ErrorState returns True. If InitialLoad
        ' sets it, the run still reaches this line and returns False.
        Return Not ErrorState

' Reached only through the On Error jump, since the normal path returns on the line above.
L0:
        DBGVITAL("Error was handled")
        ShutDown()

        Return False

    End Function

#End Region 'Private

End Class

#Region "NES file structure - version 6"

''' <summary>
''' Root of the NES document. XmlRoot sets an empty namespace and IsNullable False, and XmlType
''' renames the class so the element is written and read as NES rather than NES6.
''' DebuggerStepThrough makes the debugger step over its accessors.
''' </summary>
<System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False), System.Xml.Serialization.XmlTypeAttribute("NES"), Serializable(), DebuggerStepThrough(), System.ComponentModel.DesignerCategory("code")> _
Public Class NES6

    ''' <summary>
    ''' Backing array for Items. It holds any mix of the nine mapped types, in document order.
    ''' </summary>
    Private itemsField() As Object

    ''' <summary>
    ''' Each XmlElement pairs a child element name with a class; on read, a Storeys child becomes an
    ''' NESStoreysGroup6 in Items. On write, each item's runtime type picks its element name, so an
    ''' item of a type outside this list makes XmlSerializer throw. Children sit directly under NES
    ''' with no extra wrapper, in array order, and a name may repeat.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Setup", GetType(NESSetup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("JobDetails", GetType(NESJobDetails6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Dwelling", GetType(NESDwelling6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Storeys", GetType(NESStoreysGroup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Openings", GetType(NESOpeningsGroup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Roofs", GetType(NESRoofsGroup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Walls", GetType(NESWallsGroup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Floors", GetType(NESFloorsGroup6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlElementAttribute("Other", GetType(NESOther6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' XmlSerializer writes Product and Version as child elements, its default for public read/write
''' properties. A Nothing string is left out of the output.
''' </summary>
Public Class NESSetup6

    Private ProductField As String
    Private VersionField As String

    Public Property Product() As String
        Get
            Return Me.ProductField
        End Get
        Set(value As String)
            Me.ProductField = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Me.VersionField
        End Get
        Set(value As String)
            Me.VersionField = value
        End Set
    End Property

End Class

''' <summary>
''' Job header record. Unlike the dwelling and element classes, URN and Version carry no XmlIgnore
''' here, so both are written to and read from the XML.
''' </summary>
Public Class NESJobDetails6

    Private URNField As String
    Private VersionField As Short
    Private DescriptionField As String
    ''' <summary>
    ''' Created and LastModified serialise in xs:dateTime text form. If either element is absent on
    ''' read, the field stays at DateTime.MinValue.
    ''' </summary>
    Private CreatedField As DateTime
    Private LastModifiedField As DateTime
    Private FlatLetterNoField As String
    Private BlockHouseNameField As String
    Private HouseNoField As String
    Private StreetField As String
    Private LocalityField As String
    Private TownField As String
    Private CountyField As String
    Private PostcodeField As String
    ''' <summary>
    ''' Numeric fields have no initialiser, so any numeric element missing on read leaves its
    ''' property at 0.
    ''' </summary>
    Private AssessorNumberField As Integer
    Private ClientField As String
    Private DwellingCategoryField As Integer
    Private StatusField As Integer
    Private SurveyCompleteField As Integer
    Private SubmissionRefField As String
    Private DesignReferenceField As String
    Private BatchIDField As Long

    Private SAPVersionField As String

    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    Public Property Version() As Short
        Get
            Return Me.VersionField
        End Get
        Set(value As Short)
            Me.VersionField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(value As String)
            Me.DescriptionField = value
        End Set
    End Property

    Public Property Created() As DateTime
        Get
            Return Me.CreatedField
        End Get
        Set(value As DateTime)
            Me.CreatedField = value
        End Set
    End Property

    Public Property LastModified() As DateTime
        Get
            Return Me.LastModifiedField
        End Get
        Set(value As DateTime)
            Me.LastModifiedField = value
        End Set
    End Property

    Public Property FlatLetterNo() As String
        Get
            Return Me.FlatLetterNoField
        End Get
        Set(value As String)
            Me.FlatLetterNoField = value
        End Set
    End Property

    Public Property BlockHouseName() As String
        Get
            Return Me.BlockHouseNameField
        End Get
        Set(value As String)
            Me.BlockHouseNameField = value
        End Set
    End Property

    Public Property HouseNo() As String
        Get
            Return Me.HouseNoField
        End Get
        Set(value As String)
            Me.HouseNoField = value
        End Set
    End Property

    Public Property Street() As String
        Get
            Return Me.StreetField
        End Get
        Set(value As String)
            Me.StreetField = value
        End Set
    End Property

    Public Property Locality() As String
        Get
            Return Me.LocalityField
        End Get
        Set(value As String)
            Me.LocalityField = value
        End Set
    End Property

    Public Property Town() As String
        Get
            Return Me.TownField
        End Get
        Set(value As String)
            Me.TownField = value
        End Set
    End Property

    Public Property County() As String
        Get
            Return Me.CountyField
        End Get
        Set(value As String)
            Me.CountyField = value
        End Set
    End Property

    Public Property Postcode() As String
        Get
            Return Me.PostcodeField
        End Get
        Set(value As String)
            Me.PostcodeField = value
        End Set
    End Property

    Public Property AssessorNumber() As Integer
        Get
            Return Me.AssessorNumberField
        End Get
        Set(value As Integer)
            Me.AssessorNumberField = value
        End Set
    End Property

    Public Property Client() As String
        Get
            Return Me.ClientField
        End Get
        Set(value As String)
            Me.ClientField = value
        End Set
    End Property

    Public Property DwellingCategory() As Integer
        Get
            Return Me.DwellingCategoryField
        End Get
        Set(value As Integer)
            Me.DwellingCategoryField = value
        End Set
    End Property

    Public Property Status() As Integer
        Get
            Return Me.StatusField
        End Get
        Set(value As Integer)
            Me.StatusField = value
        End Set
    End Property

    Public Property SurveyComplete() As Integer
        Get
            Return Me.SurveyCompleteField
        End Get
        Set(value As Integer)
            Me.SurveyCompleteField = value
        End Set
    End Property

    Public Property SubmissionRef() As String
        Get
            Return Me.SubmissionRefField
        End Get
        Set(value As String)
            Me.SubmissionRefField = value
        End Set
    End Property

    Public Property DesignReference() As String
        Get
            Return Me.DesignReferenceField
        End Get
        Set(value As String)
            Me.DesignReferenceField = value
        End Set
    End Property

    Public Property BatchID() As Long
        Get
            Return Me.BatchIDField
        End Get
        Set(value As Long)
            Me.BatchIDField = value
        End Set
    End Property

    Public Property SAPVersion() As String
        Get
            Return Me.SAPVersionField
        End Get
        Set(value As String)
            Me.SAPVersionField = value
        End Set
    End Property

End Class

''' <summary>
''' Dwelling-level values, mostly integer codes plus a few doubles. Nothing in this class checks
''' ranges or gives the codes meaning; they are stored and serialised as plain numbers.
''' </summary>
Public Class NESDwelling6

    Private URNField As String
    Private VersionField As Short
    Private PropertyTypeField As Integer
    Private FlatTypeField As Integer
    Private TariffField As Integer
    Private SummerOverheatingField As Integer
    Private DegreeDayRegionField As Integer
    Private HeightAboveSeaLevelField As Integer
    Private WindSpeedField As Double
    Private ShelteredSidesField As Integer
    Private TerrainField As Integer
    Private StoreysField As Integer
    Private LivingNonHeatLossAreaField As Double
    Private RegionField As Integer
    Private HabitableRoomsField As Integer
    Private HeatedRoomsField As Integer

    ''' <summary>
    ''' XmlIgnore keeps URN out of the XML in both directions. A value set in memory is not written,
    ''' and a URN element in an input file is not read into this property.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Short
        Get
            Return Me.VersionField
        End Get
        Set(value As Short)
            Me.VersionField = value
        End Set
    End Property

    Public Property PropertyType() As Integer
        Get
            Return Me.PropertyTypeField
        End Get
        Set(value As Integer)
            Me.PropertyTypeField = value
        End Set
    End Property

    Public Property FlatType() As Integer
        Get
            Return Me.FlatTypeField
        End Get
        Set(value As Integer)
            Me.FlatTypeField = value
        End Set
    End Property

    Public Property Tariff() As Integer
        Get
            Return Me.TariffField
        End Get
        Set(value As Integer)
            Me.TariffField = value
        End Set
    End Property

    Public Property SummerOverheating() As Integer
        Get
            Return Me.SummerOverheatingField
        End Get
        Set(value As Integer)
            Me.SummerOverheatingField = value
        End Set
    End Property

    Public Property DegreeDayRegion() As Integer
        Get
            Return Me.DegreeDayRegionField
        End Get
        Set(value As Integer)
            Me.DegreeDayRegionField = value
        End Set
    End Property

    Public Property HeightAboveSeaLevel() As Integer
        Get
            Return Me.HeightAboveSeaLevelField
        End Get
        Set(value As Integer)
            Me.HeightAboveSeaLevelField = value
        End Set
    End Property

    Public Property WindSpeed() As Double
        Get
            Return Me.WindSpeedField
        End Get
        Set(value As Double)
            Me.WindSpeedField = value
        End Set
    End Property

    Public Property ShelteredSides() As Integer
        Get
            Return Me.ShelteredSidesField
        End Get
        Set(value As Integer)
            Me.ShelteredSidesField = value
        End Set
    End Property

    Public Property Terrain() As Integer
        Get
            Return Me.TerrainField
        End Get
        Set(value As Integer)
            Me.TerrainField = value
        End Set
    End Property

    Public Property Storeys() As Integer
        Get
            Return Me.StoreysField
        End Get
        Set(value As Integer)
            Me.StoreysField = value
        End Set
    End Property

    Public Property LivingNonHeatLossArea() As Double
        Get
            Return Me.LivingNonHeatLossAreaField
        End Get
        Set(value As Double)
            Me.LivingNonHeatLossAreaField = value
        End Set
    End Property

    Public Property Region() As Integer
        Get
            Return Me.RegionField
        End Get
        Set(value As Integer)
            Me.RegionField = value
        End Set
    End Property

    Public Property HabitableRooms() As Integer
        Get
            Return Me.HabitableRoomsField
        End Get
        Set(value As Integer)
            Me.HabitableRoomsField = value
        End Set
    End Property

    Public Property HeatedRooms() As Integer
        Get
            Return Me.HeatedRoomsField
        End Get
        Set(value As Integer)
            Me.HeatedRoomsField = value
        End Set
    End Property

End Class

''' <summary>
''' Wrapper written as a Storeys element with its Storey children directly inside it. Items maps
''' only NESStoreys6, so an item of any other type makes serialisation throw.
''' </summary>
Public Class NESStoreysGroup6

    Private itemsField() As Object

    <System.Xml.Serialization.XmlElementAttribute("Storey", GetType(NESStoreys6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' One storey's number, area and height. URN and Version exist only in memory.
''' </summary>
Public Class NESStoreys6

    Private URNField As String
    Private VersionField As Short
    Private StoreyNumberField As Integer
    Private AreaField As Double
    Private HeightField As Double

    ''' <summary>
    ''' URN is typed Object although its field is a String, so the getter hands back the string
    ''' boxed as an Object.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As Object
        Get
            Return Me.URNField
        End Get
        Set(value As Object)
            ' CStr converts whatever is assigned, so setting 12 stores "12". An object CStr cannot
            ' convert raises InvalidCastException here.
            Me.URNField = CStr(value)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Short
        Get
            Return Me.VersionField
        End Get
        Set(value As Short)
            Me.VersionField = value
        End Set
    End Property

    Public Property StoreyNumber() As Integer
        Get
            Return Me.StoreyNumberField
        End Get
        Set(value As Integer)
            Me.StoreyNumberField = value
        End Set
    End Property

    Public Property Area() As Double
        Get
            Return Me.AreaField
        End Get
        Set(value As Double)
            Me.AreaField = value
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return Me.HeightField
        End Get
        Set(value As Double)
            Me.HeightField = value
        End Set
    End Property
End Class

''' <summary>
''' Wrapper for Opening children, laid out like the storeys group: only NESOpenings6 items are
''' mapped.
''' </summary>
Public Class NESOpeningsGroup6

    Private itemsField() As Object

    <System.Xml.Serialization.XmlElementAttribute("Opening", GetType(NESOpenings6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' Opening record. Its Version is a Single, where the dwelling and storey classes use Short; it is
''' XmlIgnore here, so the type matters only in memory.
''' </summary>
Public Class NESOpenings6

    Private URNField As String
    Private VersionField As Single
    Private RefField As Integer
    Private OpeningTypeField As Integer
    Private SourceField As Integer
    Private DescriptionField As String
    Private GlazingTypeField As Integer
    Private LocationDescriptionField As String
    Private PitchField As Integer
    Private OrientationField As Integer
    Private OvershadingField As Integer
    Private WidthField As Double
    Private HeightField As Double
    Private OverhangDepthField As Double
    Private OverhangWidthField As Double
    Private DraughtProofingField As Integer
    Private TransmittanceFactorField As Double
    Private FrameFactorField As Double
    Private UValueField As Double

    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Single
        Get
            Return Me.VersionField
        End Get
        Set(value As Single)
            Me.VersionField = value
        End Set
    End Property

    Public Property Ref() As Integer
        Get
            Return Me.RefField
        End Get
        Set(value As Integer)
            Me.RefField = value
        End Set
    End Property

    Public Property OpeningType() As Integer
        Get
            Return Me.OpeningTypeField
        End Get
        Set(value As Integer)
            Me.OpeningTypeField = value
        End Set
    End Property

    Public Property Source() As Integer
        Get
            Return Me.SourceField
        End Get
        Set(value As Integer)
            Me.SourceField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(value As String)
            Me.DescriptionField = value
        End Set
    End Property

    Public Property GlazingType() As Integer
        Get
            Return Me.GlazingTypeField
        End Get
        Set(value As Integer)
            Me.GlazingTypeField = value
        End Set
    End Property

    Public Property Pitch() As Integer
        Get
            Return Me.PitchField
        End Get
        Set(value As Integer)
            Me.PitchField = value
        End Set
    End Property

    Public Property Orientation() As Integer
        Get
            Return Me.OrientationField
        End Get
        Set(value As Integer)
            Me.OrientationField = value
        End Set
    End Property

    Public Property Overshading() As Integer
        Get
            Return Me.OvershadingField
        End Get
        Set(value As Integer)
            Me.OvershadingField = value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Return Me.WidthField
        End Get
        Set(value As Double)
            Me.WidthField = value
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return Me.HeightField
        End Get
        Set(value As Double)
            Me.HeightField = value
        End Set
    End Property

    Public Property OverhangDepth() As Double
        Get
            Return Me.OverhangDepthField
        End Get
        Set(value As Double)
            Me.OverhangDepthField = value
        End Set
    End Property

    Public Property OverhangWidth() As Double
        Get
            Return Me.OverhangWidthField
        End Get
        Set(value As Double)
            Me.OverhangWidthField = value
        End Set
    End Property

    Public Property DraughtProofing() As Integer
        Get
            Return Me.DraughtProofingField
        End Get
        Set(value As Integer)
            Me.DraughtProofingField = value
        End Set
    End Property

    Public Property TransmittanceFactor() As Double
        Get
            Return Me.TransmittanceFactorField
        End Get
        Set(value As Double)
            Me.TransmittanceFactorField = value
        End Set
    End Property

    Public Property FrameFactor() As Double
        Get
            Return Me.FrameFactorField
        End Get
        Set(value As Double)
            Me.FrameFactorField = value
        End Set
    End Property

    Public Property UValue() As Double
        Get
            Return Me.UValueField
        End Get
        Set(value As Double)
            Me.UValueField = value
        End Set
    End Property

    Public Property LocationDescription() As String
        Get
            Return Me.LocationDescriptionField
        End Get
        Set(value As String)
            Me.LocationDescriptionField = value
        End Set
    End Property
End Class

''' <summary>
''' Wrapper for Roof children. Only NESRoofs6 items are mapped.
''' </summary>
Public Class NESRoofsGroup6

    Private itemsField() As Object

    <System.Xml.Serialization.XmlElementAttribute("Roof", GetType(NESRoofs6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' Roof record. Area and GrossArea are independent stored values, and nothing in this class derives
''' one from the other.
''' </summary>
Public Class NESRoofs6

    Private URNField As String
    Private VersionField As Single
    Private DescriptionField As String
    Private TypeField As Integer
    Private AreaField As Double
    Private GrossAreaField As Double
    Private UValueField As Double

    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Single
        Get
            Return Me.VersionField
        End Get
        Set(value As Single)
            Me.VersionField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(value As String)
            Me.DescriptionField = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return Me.TypeField
        End Get
        Set(value As Integer)
            Me.TypeField = value
        End Set
    End Property

    Public Property Area() As Double
        Get
            Return Me.AreaField
        End Get
        Set(value As Double)
            Me.AreaField = value
        End Set
    End Property

    Public Property GrossArea() As Double
        Get
            Return Me.GrossAreaField
        End Get
        Set(value As Double)
            Me.GrossAreaField = value
        End Set
    End Property

    Public Property UValue() As Double
        Get
            Return Me.UValueField
        End Get
        Set(value As Double)
            Me.UValueField = value
        End Set
    End Property
End Class

''' <summary>
''' Wrapper for Wall children. Only NESWalls6 items are mapped.
''' </summary>
Public Class NESWallsGroup6

    Private itemsField() As Object

    <System.Xml.Serialization.XmlElementAttribute("Wall", GetType(NESWalls6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' Wall record, laid out like the roof record plus an integer Construction code.
''' </summary>
Public Class NESWalls6

    Private URNField As String
    Private VersionField As Single
    Private DescriptionField As String
    Private TypeField As Integer
    Private ConstructionField As Integer
    Private AreaField As Double
    Private GrossAreaField As Double
    Private UValueField As Double

    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Single
        Get
            Return Me.VersionField
        End Get
        Set(value As Single)
            Me.VersionField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(value As String)
            Me.DescriptionField = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return Me.TypeField
        End Get
        Set(value As Integer)
            Me.TypeField = value
        End Set
    End Property

    Public Property Construction() As Integer
        Get
            Return Me.ConstructionField
        End Get
        Set(value As Integer)
            Me.ConstructionField = value
        End Set
    End Property

    Public Property Area() As Double
        Get
            Return Me.AreaField
        End Get
        Set(value As Double)
            Me.AreaField = value
        End Set
    End Property

    Public Property GrossArea() As Double
        Get
            Return Me.GrossAreaField
        End Get
        Set(value As Double)
            Me.GrossAreaField = value
        End Set
    End Property

    Public Property UValue() As Double
        Get
            Return Me.UValueField
        End Get
        Set(value As Double)
            Me.UValueField = value
        End Set
    End Property
End Class

''' <summary>
''' Wrapper for Floor children. Only NESFloors6 items are mapped.
''' </summary>
Public Class NESFloorsGroup6

    Private itemsField() As Object

    <System.Xml.Serialization.XmlElementAttribute("Floor", GetType(NESFloors6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

Public Class NESFloors6

    Private URNField As String
    Private VersionField As Single
    Private DescriptionField As String
    ''' <summary>
    ''' A plain integer. Nothing here ties it to a StoreyNumber in NESStoreys6 or checks that such a
    ''' storey exists.
    ''' </summary>
    Private StoreyField As Integer
    Private TypeField As Integer
    Private ConstructionField As Integer
    Private AreaField As Double
    Private LivingAreaField As Double
    Private UValueField As Double

    <System.Xml.Serialization.XmlIgnore>
    Public Property URN() As String
        Get
            Return Me.URNField
        End Get
        Set(value As String)
            Me.URNField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore>
    Public Property Version() As Single
        Get
            Return Me.VersionField
        End Get
        Set(value As Single)
            Me.VersionField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(value As String)
            Me.DescriptionField = value
        End Set
    End Property

    Public Property Storey() As Integer
        Get
            Return Me.StoreyField
        End Get
        Set(value As Integer)
            Me.StoreyField = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return Me.TypeField
        End Get
        Set(value As Integer)
            Me.TypeField = value
        End Set
    End Property

    Public Property Construction() As Integer
        Get
            Return Me.ConstructionField
        End Get
        Set(value As Integer)
            Me.ConstructionField = value
        End Set
    End Property

    Public Property Area() As Double
        Get
            Return Me.AreaField
        End Get
        Set(value As Double)
            Me.AreaField = value
        End Set
    End Property

    Public Property LivingArea() As Double
        Get
            Return Me.LivingAreaField
        End Get
        Set(value As Double)
            Me.LivingAreaField = value
        End Set
    End Property

    Public Property UValue() As Double
        Get
            Return Me.UValueField
        End Get
        Set(value As Double)
            Me.UValueField = value
        End Set
    End Property

End Class

''' <summary>
''' Unlike the other groups, Other mixes four scalar elements with repeated ThermalBridge children.
''' XmlElement on Items places each bridge directly under Other, beside the scalar elements, with no
''' wrapping element.
''' </summary>
Public Class NESOther6

    Private ThermalBridgingSpecificationField As Integer
    Private ThermalMassField As Integer
    Private ThermalMassParameterField As Double
    Private AutoPopulateThermalBridgeOpeningsField As Integer

    Private itemsField() As Object

    Public Property ThermalBridgingSpecification() As Integer
        Get
            Return Me.ThermalBridgingSpecificationField
        End Get
        Set(value As Integer)
            Me.ThermalBridgingSpecificationField = value
        End Set
    End Property

    Public Property ThermalMass() As Integer
        Get
            Return Me.ThermalMassField
        End Get
        Set(value As Integer)
            Me.ThermalMassField = value
        End Set
    End Property

    Public Property ThermalMassParameter() As Double
        Get
            Return Me.ThermalMassParameterField
        End Get
        Set(value As Double)
            Me.ThermalMassParameterField = value
        End Set
    End Property

    Public Property AutoPopulateThermalBridgeOpenings() As Integer
        Get
            Return Me.AutoPopulateThermalBridgeOpeningsField
        End Get
        Set(value As Integer)
            Me.AutoPopulateThermalBridgeOpeningsField = value
        End Set
    End Property

    ''' <summary>
    ''' Only NESThermalBridges6 is mapped, so any other item type in this array makes serialisation
    ''' throw.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ThermalBridge", GetType(NESThermalBridges6), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

End Class

''' <summary>
''' One thermal-bridge entry. Every property is a plain stored value with no XmlIgnore, so all six
''' are written and read.
''' </summary>
Public Class NESThermalBridges6

    Private ThermalBridgeTypeIDField As Integer
    Private JunctionNameField As String
    Private LengthField As Double
    Private PsiValueTypeField As Integer
    Private PsiValueField As Double
    Private ResultField As Double

    Public Property ThermalBridgeTypeID() As Integer
        Get
            Return Me.ThermalBridgeTypeIDField
        End Get
        Set(value As Integer)
            Me.ThermalBridgeTypeIDField = value
        End Set
    End Property

    Public Property JunctionName() As String
        Get
            Return Me.JunctionNameField
        End Get
        Set(value As String)
            Me.JunctionNameField = value
        End Set
    End Property

    Public Property Length() As Double
        Get
            Return Me.LengthField
        End Get
        Set(value As Double)
            Me.LengthField = value
        End Set
    End Property

    Public Property PsiValueType() As Integer
        Get
            Return Me.PsiValueTypeField
        End Get
        Set(value As Integer)
            Me.PsiValueTypeField = value
        End Set
    End Property

    Public Property PsiValue() As Double
        Get
            Return Me.PsiValueField
        End Get
        Set(value As Double)
            Me.PsiValueField = value
        End Set
    End Property

    ''' <summary>
    ''' Result is stored, not computed: changing Length or PsiValue leaves it as it was.
    ''' </summary>
    Public Property Result() As Double
        Get
            Return Me.ResultField
        End Get
        Set(value As Double)
            Me.ResultField = value
        End Set
    End Property

End Class

#End Region 'NES file structure - version 6
