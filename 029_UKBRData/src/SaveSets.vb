' Stores the input values for two compliance checks, their per-zone fan-power entries and a
' building's set of files, and copies, XML-serialises and writes them as text. Each Clone copies
' fields into a target instance the caller supplies rather than returning a new object. Each
' WriteCheck writes a header line with the quoted name and the check kind, then one "KEY = value"
' line per value, then a closing " .." line. Serialise hands every field to an XmlWrapper under a
' fixed key. BuildingSet writes its SourceSet as an index into
' Project.CurrentSavingProject.Building.SourceSets, so that project must be set before it is
' serialised.
Imports System.XML
Imports System.xml.serialization
Imports System.collections.generic
Imports TPDx
Imports System.io
Imports System.collections.ObjectModel
Public Class BRUKL_CHECK3
	Implements TPDx.IXmlSerialise
	Private SOLAR_GAIN_OVER_LIMITField As Boolean = False
	Private OVER_LIMIT_PERCField As Single
	Private INTERNAL_BLINDSField As Boolean = False
	Private strNameField As String
	''' <summary>
	''' Overwrites all four fields of the given instance with this one's values. The target must
	''' already exist and must not be Nothing.
	''' </summary>
	Public Sub Clone(ByVal newBRUKL_CHECK3 As BRUKL_CHECK3)
		newBRUKL_CHECK3.SOLAR_GAIN_OVER_LIMITField = Me.SOLAR_GAIN_OVER_LIMITField
		newBRUKL_CHECK3.OVER_LIMIT_PERCField = Me.OVER_LIMIT_PERCField
		newBRUKL_CHECK3.INTERNAL_BLINDSField = Me.INTERNAL_BLINDSField
		newBRUKL_CHECK3.strNameField = Me.strNameField
	End Sub
	Public Property strName() As String
		Get
			Return Me.strNameField
		End Get
		Set(value As String)
			strNameField = value
		End Set
	End Property
	Public Property SOLAR_GAIN_OVER_LIMIT() As Boolean
		Get
			Return Me.SOLAR_GAIN_OVER_LIMITField
		End Get
		Set(value As Boolean)
			Me.SOLAR_GAIN_OVER_LIMITField = value
		End Set
	End Property
	''' <summary>
	''' Converts only the argument, not this instance's field: True gives "YES" and False gives
	''' "NO". Either branch replaces the initial "NO".
	''' </summary>
	Public Function SOLAR_GAIN_OVER_LIMITToString(ByVal bVal As Boolean) As String
		Dim strVal As String = _
		"NO"
		If bVal Then
			strVal = "YES"
		Else
			strVal = "NO"
		End If
		SOLAR_GAIN_OVER_LIMITToString = strVal
	End Function
	Public Property OVER_LIMIT_PERC() As Single
		Get
			Return Me.OVER_LIMIT_PERCField
		End Get
		Set(value As Single)
			Me.OVER_LIMIT_PERCField = value
		End Set
	End Property
	Public Property INTERNAL_BLINDS() As Boolean
		Get
			Return Me.INTERNAL_BLINDSField
		End Get
		Set(value As Boolean)
			Me.INTERNAL_BLINDSField = value
		End Set
	End Property
	Public Function INTERNAL_BLINDSToString(ByVal bVal As Boolean) As String
		Dim strVal As String = _
		"NO"
		If bVal Then
			strVal = "YES"
		Else
			strVal = "NO"
		End If
		INTERNAL_BLINDSToString = strVal
	End Function
	Public Sub WriteCheck(ByVal oWrite As StreamWriter)
		Dim strLine As String = ""
		' The name is wrapped in double quotes, so a name of Z1 gives the line "Z1" = CHECK3. A
		' Nothing name joins as empty text and gives "" = CHECK3.
		strLine = """" & strName & """" & " = CHECK3"
		oWrite.WriteLine(strLine)
		strLine = "SOLAR-GAIN-OVER-LIMIT = " & SOLAR_GAIN_OVER_LIMITToString(SOLAR_GAIN_OVER_LIMIT)
		oWrite.WriteLine(strLine)
		' CInt rounds to the nearest integer and sends halves to the even neighbour: 12.7 gives
		' 13, 12.5 gives 12 and 13.5 gives 14. A value outside the Integer range throws
		' OverflowException.
		strLine = "OVER-LIMIT-PERC = " & CInt(OVER_LIMIT_PERC)
		oWrite.WriteLine(strLine)
		strLine = "INTERNAL-BLINDS = " & INTERNAL_BLINDSToString(INTERNAL_BLINDS)
		oWrite.WriteLine(strLine)
		strLine = " .."
		oWrite.WriteLine(strLine)
	End Sub
	''' <summary>
	''' Writes the backing fields directly under fixed keys, so renaming a key changes the stored
	''' XML layout.
	''' </summary>
	Public Sub Serialise(ByVal node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
		node.Serialise("SOLAR_GAIN_OVER_LIMIT", SOLAR_GAIN_OVER_LIMITField)
		node.Serialise("OVER_LIMIT_PERC", OVER_LIMIT_PERCField)
		node.Serialise("INTERNAL_BLINDS", INTERNAL_BLINDSField)
		node.Serialise("strName", strNameField)
	End Sub
End Class
Public Class BRUKL_CHECK2_ZONE
	Implements TPDx.IXmlSerialise
	Private VENT_SFPField As Single = -6666
	Private HEAT_REC_SEFFField As Single = -6666
	Private EXH_SFPField As Single = -6666
	Private LAMP_BALLAST_EFF_DLField As Single = -6666
	Private LIGHT_WATTField As Double = -6666
	Private SHELL_ASSUMEDField As TPDx.ShellAssumedType
	Private HVACGUIDE_SFPColField As New Collection(Of HVACGUIDE_SFP)
	Private HVACGUIDE_HEAT_RECField As String = "0"
	Private LIGHT_EFF_LAMPField As Single = -6666
	Private LIGHT_EFF_LUMINField As Single = -6666
	Private HVACGUIDE_LIGHTField As Single = 0
	Private HVACGUIDE_DSP_LIGHTField As Single = 0
	'set up some default HVAC guide values
	Public Sub New()
		' The field initialiser has already created an empty list, so each new instance starts
		' with one default entry whose ID is 0 and whose SFP is -6666.
		If HVACGUIDE_SFPColField.Count = 0 Then
			Dim HVACGuideSFP As New HVACGUIDE_SFP()
			HVACGuideSFP.ID = 0
			HVACGuideSFP.SFP = -6666
			HVACGUIDE_SFPColField.Add(HVACGuideSFP)
		End If
	End Sub
	''' <summary>
	''' Copies scalar fields by value and copies the SFP list entry by entry. Later edits to one
	''' object's entries therefore do not reach the other.
	''' </summary>
	Public Sub Clone(ByVal newBRUKL_CHECK2_ZONE As BRUKL_CHECK2_ZONE)
		newBRUKL_CHECK2_ZONE.VENT_SFPField = Me.VENT_SFPField
		newBRUKL_CHECK2_ZONE.HEAT_REC_SEFFField = Me.HEAT_REC_SEFFField
		newBRUKL_CHECK2_ZONE.EXH_SFPField = Me.EXH_SFPField
		newBRUKL_CHECK2_ZONE.LAMP_BALLAST_EFF_DLField = Me.LAMP_BALLAST_EFF_DLField
		newBRUKL_CHECK2_ZONE.LIGHT_WATTField = Me.LIGHT_WATTField
		newBRUKL_CHECK2_ZONE.SHELL_ASSUMEDField = Me.SHELL_ASSUMEDField
		' The target's constructor added a default entry, so the list is cleared first. Otherwise
		' that entry would stay ahead of the copied ones.
		newBRUKL_CHECK2_ZONE.HVACGUIDE_SFPColField.Clear()
		For Each ToCopy As HVACGUIDE_SFP In Me.HVACGUIDE_SFPColField
			Dim newHVACGUIDE_SFP As New HVACGUIDE_SFP()
			ToCopy.Clone(newHVACGUIDE_SFP)
			newBRUKL_CHECK2_ZONE.HVACGUIDE_SFPColField.Add(newHVACGUIDE_SFP)
		Next
		newBRUKL_CHECK2_ZONE.HVACGUIDE_HEAT_RECField = Me.HVACGUIDE_HEAT_RECField
		newBRUKL_CHECK2_ZONE.LIGHT_EFF_LAMPField = Me.LIGHT_EFF_LAMPField
		newBRUKL_CHECK2_ZONE.LIGHT_EFF_LUMINField = Me.LIGHT_EFF_LUMINField
		newBRUKL_CHECK2_ZONE.HVACGUIDE_LIGHTField = Me.HVACGUIDE_LIGHTField
		newBRUKL_CHECK2_ZONE.HVACGUIDE_DSP_LIGHTField = Me.HVACGUIDE_DSP_LIGHTField
		' bRemove and strName are declared further down but are copied here as well.
		newBRUKL_CHECK2_ZONE.bRemoveField = Me.bRemoveField
		newBRUKL_CHECK2_ZONE.strNameField = Me.strNameField
	End Sub
	Private bRemoveField As Boolean
	Public Property bRemove() As Boolean
		Get
			Return bRemoveField
		End Get
		Set(value As Boolean)
			bRemoveField = value
		End Set
	End Property
	Private strNameField As String
	Public Property strName() As String
		Get
			Return strNameField
		End Get
		Set(value As String)
			strNameField = value
		End Set
	End Property
	Public Property VENT_SFP() As Single
		Get
			Return Me.VENT_SFPField
		End Get
		Set(value As Single)
			Me.VENT_SFPField = value
		End Set
	End Property
	Public Property HEAT_REC_SEFF() As Single
		Get
			Return Me.HEAT_REC_SEFFField
		End Get
		Set(value As Single)
			Me.HEAT_REC_SEFFField = value
		End Set
	End Property
	Public Property EXH_SFP() As Single
		Get
			Return Me.EXH_SFPField
		End Get
		Set(value As Single)
			Me.EXH_SFPField = value
		End Set
	End Property
	Public Property LAMP_BALLAST_EFF_DL() As Single
		Get
			Return Me.LAMP_BALLAST_EFF_DLField
		End Get
		Set(value As Single)
			Me.LAMP_BALLAST_EFF_DLField = value
		End Set
	End Property
	Public Property LIGHT_WATT() As Double
		Get
			Return Me.LIGHT_WATTField
		End Get
		Set(value As Double)
			Me.LIGHT_WATTField = value
		End Set
	End Property
	Public Property SHELL_ASSUMED() As TPDx.ShellAssumedType
		Get
			Return SHELL_ASSUMEDField
		End Get
		Set(value As TPDx.ShellAssumedType)
			Me.SHELL_ASSUMEDField = value
		End Set
	End Property
	''' <summary>
	''' The setter stores the caller's list reference without copying it, so the caller and this
	''' object share one list. Nothing must not be assigned, because Clone, the two ID/SFP list
	''' properties and Serialise all iterate this list.
	''' </summary>
	Public Property HVACGUIDE_SFPCol() As Collection(Of HVACGUIDE_SFP)
		Get
			Return Me.HVACGUIDE_SFPColField
		End Get
		Set(value As Collection(Of HVACGUIDE_SFP))
			Me.HVACGUIDE_SFPColField = value
		End Set
	End Property
	''' <summary>
	''' Joins the entry IDs inside braces with ", " between them and none after the last. IDs 0, 3
	''' and 5 give "{0, 3, 5}", and an empty list gives "{}".
	''' </summary>
	Public ReadOnly Property HVACGUIDE_SFP_ID() As String
		Get
			Dim strVal As String = "{"
			For I As Integer = 0 To HVACGUIDE_SFPCol.Count - 1 Step 1
				strVal = strVal & HVACGUIDE_SFPCol(I).ID
				If I <> HVACGUIDE_SFPCol.Count - 1 Then
					strVal = strVal & ", "
				End If
			Next I
			strVal = strVal & "}"
			Return strVal
		End Get
	End Property
	''' <summary>
	''' Builds the same brace list from the SFP values using the default Single-to-string
	''' conversion. The single default entry gives "{-6666}".
	''' </summary>
	Public ReadOnly Property HVACGUIDE_SFP_SFP() As String
		Get
			Dim strVal As String = "{"
			For I As Integer = 0 To HVACGUIDE_SFPCol.Count - 1 Step 1
				strVal = strVal & HVACGUIDE_SFPCol(I).SFP
				If I <> HVACGUIDE_SFPCol.Count - 1 Then
					strVal = strVal & ", "
				End If
			Next I
			strVal = strVal & "}"
			Return strVal
		End Get
	End Property
	Public Property HVACGUIDE_HEAT_REC() As String
		Get
			Return Me.HVACGUIDE_HEAT_RECField
		End Get
		Set(value As String)
			Me.HVACGUIDE_HEAT_RECField = value
		End Set
	End Property
	Public Property LIGHT_EFF_LAMP() As Single
		Get
			Return Me.LIGHT_EFF_LAMPField
		End Get
		Set(value As Single)
			Me.LIGHT_EFF_LAMPField = value
		End Set
	End Property
	Public Property LIGHT_EFF_LUMIN() As Single
		Get
			Return Me.LIGHT_EFF_LUMINField
		End Get
		Set(value As Single)
			Me.LIGHT_EFF_LUMINField = value
		End Set
	End Property
	Public Property HVACGUIDE_LIGHT() As Single
		Get
			Return Me.HVACGUIDE_LIGHTField
		End Get
		Set(value As Single)
			Me.HVACGUIDE_LIGHTField = value
		End Set
	End Property
   Public Property HVACGUIDE_DSP_LIGHT() As Single
      Get
         Return Me.HVACGUIDE_DSP_LIGHTField
      End Get
      Set(value As Single)
         Me.HVACGUIDE_DSP_LIGHTField = value
      End Set
   End Property
   ''' <summary>
   ''' Format with "0.00" rounds to two decimals, so 1.234 is written as 1.23 and -6666 as -6666.00.
   ''' The "0" format writes whole numbers. The lines follow a fixed order that differs from the
   ''' field order, with LIGHT-WATT last. Only VENT-SFP has a space after "=".
   ''' </summary>
   Public Sub WriteCheck(ByVal oWrite As StreamWriter)
		Dim strLine As String = ""
		strLine = """" & strName & """" & " = CHECK2-ZONE"
		oWrite.WriteLine(strLine)
		strLine = "VENT-SFP = " & Format(VENT_SFP, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "HEAT-REC-SEFF =" & Format(HEAT_REC_SEFF, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "EXH-SFP =" & Format(EXH_SFP, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "HVACGUIDE-SFP =" & HVACGUIDE_SFP_ID
		oWrite.WriteLine(strLine)
		strLine = "SFP =" & HVACGUIDE_SFP_SFP
		oWrite.WriteLine(strLine)
		strLine = "HVACGUIDE-HEAT-REC =" & HVACGUIDE_HEAT_REC
		oWrite.WriteLine(strLine)
		strLine = "LIGHT-EFF-LAMP =" & Format(LIGHT_EFF_LAMP, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "LIGHT-EFF-LUMIN =" & Format(LIGHT_EFF_LUMIN, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "HVACGUIDE-LIGHT =" & Format(HVACGUIDE_LIGHT, "0")
		oWrite.WriteLine(strLine)
		strLine = "LAMP-BALLAST-EFF-DL =" & Format(LAMP_BALLAST_EFF_DL, "0.00")
		oWrite.WriteLine(strLine)
		strLine = "HVACGUIDE-DSP-LIGHT =" & Format(HVACGUIDE_DSP_LIGHT, "0")
		oWrite.WriteLine(strLine)
		' The text for the enum comes from TPDx.BRUKLFuncs.ShellAssumedTypeToString rather than
		' from the enum's own name.
		strLine = "SHELL-ASSUMED =" & TPDx.BRUKLFuncs.ShellAssumedTypeToString(SHELL_ASSUMED)
		oWrite.WriteLine(strLine)
		strLine = "LIGHT-WATT =" & Format(LIGHT_WATT, "0.00")
		oWrite.WriteLine(strLine)
		strLine = " .."
		oWrite.WriteLine(strLine)
	End Sub
	''' <summary>
	''' The enum goes through SerialiseEnum. The list goes through the generic overload, and each
	''' entry writes itself through HVACGUIDE_SFP.Serialise. Unlike the text output, this also
	''' stores bRemove and strName.
	''' </summary>
	Public Sub Serialise(ByVal node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
		node.Serialise("VENT_SFP", VENT_SFPField)
		node.Serialise("HEAT_REC_SEFF", HEAT_REC_SEFFField)
		node.Serialise("EXH_SFP", EXH_SFPField)
		node.Serialise("LAMP_BALLAST_EFF_DL", LAMP_BALLAST_EFF_DLField)
		node.Serialise("LIGHT_WATT", LIGHT_WATTField)
		node.SerialiseEnum("SHELL_ASSUMED", SHELL_ASSUMEDField)
		node.Serialise(Of HVACGUIDE_SFP)("HVACGUIDE_SFPCol", HVACGUIDE_SFPColField)
		node.Serialise("HVACGUIDE_HEAT_REC", HVACGUIDE_HEAT_RECField)
		node.Serialise("LIGHT_EFF_LAMP", LIGHT_EFF_LAMPField)
		node.Serialise("LIGHT_EFF_LUMIN", LIGHT_EFF_LUMINField)
		node.Serialise("HVACGUIDE_LIGHT", HVACGUIDE_LIGHTField)
		node.Serialise("HVACGUIDE_DSP_LIGHT", HVACGUIDE_DSP_LIGHTField)
		node.Serialise("bRemove", bRemoveField)
		node.Serialise("strName", strNameField)
	End Sub
End Class
''' <summary>
''' One fan-power entry: an integer ID, which defaults to 0, paired with an SFP value, which
''' defaults to -6666.
''' </summary>
Public Class HVACGUIDE_SFP
	Implements TPDx.IXmlSerialise
	Private IDField As Integer = 0
	Private SFPField As Single = -6666
	''' <summary>
	''' Copies both values into the given target, which must not be Nothing.
	''' </summary>
	Public Sub Clone(ByVal newHVACGUIDE_SFP As HVACGUIDE_SFP)
		newHVACGUIDE_SFP.IDField = Me.IDField
		newHVACGUIDE_SFP.SFPField = Me.SFPField
	End Sub
	Public Property ID() As Integer
		Get
			Return Me.IDField
		End Get
		Set(value As Integer)
			Me.IDField = value
		End Set
	End Property
	Public Property SFP() As Single
		Get
			Return Me.SFPField
		End Get
		Set(value As Single)
			Me.SFPField = value
		End Set
	End Property
	Public Sub Serialise(ByVal node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
		node.Serialise("ID", IDField)
		node.Serialise("SFP", SFPField)
	End Sub
End Class
''' <summary>
''' A class marked ComClass needs a public parameterless constructor, which the empty New below
''' provides.
''' </summary>
<ComClass()> _
Public Class BuildingSet
	Implements TPDx.IXmlSerialise
	#Region "Variables"
	''' <summary>
	''' The TBD file is created lazily by its getter, while the TSD list is created here with the
	''' object.
	''' </summary>
	Private TBDFileField As FileDetails
	Private TSDFilesField As New Collection(Of FileDetails)
	Private SourceSetField As SourceSet
	#End Region
	#Region "Constructors"
	Public Sub New()
	End Sub
	''' <summary>
	''' Rebuilds each file path under the parent run's directory and keeps only the file name. A
	''' RunDirectory of RunDir with a file name of a.tsd gives RunDir\a.tsd.
	''' </summary>
	Public Sub New(ByVal toCopy As BuildingSet, ByVal parent As Run)
		TBDFile = New FileDetails(parent.RunDirectory & "\" & toCopy.TBDFile.FileName)
		Dim newFileDetail As FileDetails
		For Each fd As FileDetails In toCopy.TSDFiles
			newFileDetail = New FileDetails(parent.RunDirectory & "\" & fd.FileName)
			TSDFiles.Add(newFileDetail)
		Next fd
		' Assigns the same SourceSet reference, so the copy and the original share one SourceSet
		' object.
		SourceSet = toCopy.SourceSet
	End Sub
	#End Region
	#Region "Properties"
	Public Property TBDFile() As FileDetails
		Get
			' Creates an empty FileDetails on first read, so this getter never returns Nothing.
			' Serialise reads the backing field instead, so an unread TBDFile is passed to the
			' wrapper as Nothing.
			If TBDFileField Is Nothing Then
				TBDFileField = New FileDetails()
			End If
			Return TBDFileField
		End Get
		Set(value As FileDetails)
			TBDFileField = value
		End Set
	End Property
	Public Property TSDFiles() As Collection(Of FileDetails)
		Get
			Return TSDFilesField
		End Get
		Set(value As Collection(Of FileDetails))
			TSDFilesField = value
		End Set
	End Property
	Public Property SourceSet() As SourceSet
		Get
			Return SourceSetField
		End Get
		Set(value As SourceSet)
			SourceSetField = value
		End Set
	End Property
	#End Region
	#Region "Public Methods"
	''' <summary>
	''' Passed with AddressOf to SerialiseIndex as the setter that call may use to assign the
	''' SourceSet.
	''' </summary>
	Public Sub SetSourceSet(ByVal y As SourceSet)
		SourceSetField = y
	End Sub
	#End Region
	#Region "IXmlSerialise Methods"
	Public Sub Serialise(ByVal node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
		node.Serialise(Of FileDetails)("TBDFile", TBDFileField)
		' The list is stored under the singular key "TSDFile" even though the property is named
		' TSDFiles.
		node.Serialise(Of FileDetails)("TSDFile", TSDFilesField)
		' The SourceSet is written as its position in the current saving project's building
		' SourceSets rather than as a full object. Project.CurrentSavingProject must therefore be
		' set before this runs.
		node.SerialiseIndex(Of SourceSet)("SourceSet", Project.CurrentSavingProject.Building.SourceSets, SourceSetField, AddressOf SetSourceSet)
	End Sub
	#End Region
End Class
