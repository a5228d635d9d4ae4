''' <summary>
''' Three record classes hold values for a named check or system entry. Each can be copied field by
''' field into an instance the caller supplies, passed to a TPDx.XmlWrapper through Serialise, and
''' written as a plain-text block by WriteCheck. Each WriteCheck block starts with the quoted name
''' and a block tag, continues with one "KEY = value" line per field, and ends with a " .." line.
''' Zero or negative numbers in the two check classes become fixed negative sentinel values. The
''' system-data class keeps its numbers as text and converts them only when it writes, so a bad
''' string shows up there as an exception.
''' </summary>
Public Class BRUKL_CHECK2_CHP
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Any value above zero is written with two decimals; zero, which is also the default, is
    ''' written as the -6666 sentinel.
    ''' </summary>
    Private CHP_ELEC_EFFField As Single

    ''' <summary>
    ''' Follows the same rule as CHP_ELEC_EFFField: above zero it is printed with two decimals,
    ''' otherwise as -6666.
    ''' </summary>
    Private CHPQA_QIField As Single

    ''' <summary>
    ''' Starts at 0 and is printed as it is, with no sentinel check, so an unset value still
    ''' produces "HVACGUIDE-CHP = 0".
    ''' </summary>
    Private HVACGUIDE_CHPField As Integer = 0

    ''' <summary>
    ''' Wrapped in double quotes on the first line of the WriteCheck block.
    ''' </summary>
    Private strNameField As String

    ''' <summary>
    ''' Copies every field into an object the caller already holds instead of creating a new one, so
    ''' the target must not be Nothing. Any field added to the class must also be added here and in
    ''' Serialise, or copies and saved data will lose it.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2_CHP As BRUKL_CHECK2_CHP)
        newBRUKL_CHECK2_CHP.CHP_ELEC_EFFField = CHP_ELEC_EFFField
        newBRUKL_CHECK2_CHP.CHPQA_QIField = CHPQA_QIField
        newBRUKL_CHECK2_CHP.HVACGUIDE_CHPField = HVACGUIDE_CHPField
        newBRUKL_CHECK2_CHP.strNameField = strNameField
    End Sub

    Public Property strName() As String
        Get
            Return Me.strNameField
        End Get

        Set(ByVal value As String)
            Me.strNameField = value
        End Set
    End Property

    Public Property CHP_ELEC_EFF() As Single
        Get
            Return Me.CHP_ELEC_EFFField
        End Get

        Set(ByVal value As Single)
            Me.CHP_ELEC_EFFField = value
        End Set
    End Property

    Public Property CHPQA_QI() As Single
        Get
            Return Me.CHPQA_QIField
        End Get

        Set(ByVal value As Single)
            Me.CHPQA_QIField = value
        End Set
    End Property

    Public Property HVACGUIDE_CHP() As Integer
        Get
            Return Me.HVACGUIDE_CHPField
        End Get

        Set(ByVal value As Integer)
            Me.HVACGUIDE_CHPField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one block of five lines to oWrite: the quoted name with the CHECK2-CHP tag, three
    ''' value lines, then the terminator. The caller owns the writer and must open and close it;
    ''' nothing is flushed here.
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim NextLine As String = ""

        NextLine = Chr(34) & strName & Chr(34) & " = CHECK2-CHP"
        oWrite.WriteLine(NextLine)

        ' The test is strictly greater than zero, so 0 and any negative value both fall to the
        ' sentinel. For example, 0.4 prints as "CHP-ELEC-EFF = 0.40" and 0 prints as "CHP-ELEC-EFF
        ' = -6666". Format follows the current culture, so the decimal separator may differ by
        ' locale.
        If CHP_ELEC_EFF > 0 Then
            NextLine = "CHP-ELEC-EFF = " & Format(CHP_ELEC_EFF, "0.00")
        Else
            NextLine = "CHP-ELEC-EFF = -6666"
        End If

        oWrite.WriteLine(NextLine)

        If CHPQA_QI > 0 Then
            NextLine = "CHPQA-QI = " & Format(CHPQA_QI, "0.00")
        Else
            NextLine = "CHPQA-QI = -6666"
        End If

        oWrite.WriteLine(NextLine)

        ' An Integer joined with & needs no formatting step; a value of 3 prints as "HVACGUIDE-CHP
        ' = 3".
        NextLine = "HVACGUIDE-CHP = " & HVACGUIDE_CHP

        oWrite.WriteLine(NextLine)

        ' The leading space and the two dots close the block, and every WriteCheck in this file
        ' ends with the same line.
        NextLine = " .."
        oWrite.WriteLine(NextLine)
    End Sub

    ''' <summary>
    ''' Passes each backing field to the wrapper under a key that repeats the property name with
    ''' underscores, not the hyphenated keys WriteCheck uses. strName comes last here, while
    ''' BRUKL_HVAC_SYSTEM_DATA puts it first.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("CHP_ELEC_EFF", CHP_ELEC_EFFField)
        node.Serialise("CHPQA_QI", CHPQA_QIField)
        node.Serialise("HVACGUIDE_CHP", HVACGUIDE_CHPField)
        node.Serialise("strName", strNameField)
    End Sub
End Class
''' <summary>
''' Holds heating, cooling, fan and heat-recovery figures plus guide codes, and writes them as a
''' CHECK2-HVAC block. The three *_MIN* fields are only copied and serialised; WriteCheck never
''' prints them.
''' </summary>
Public Class BRUKL_CHECK2_11
    Implements TPDx.IXmlSerialise

    Private HEAT_GEN_SEFFField As Single

    Private RADIANT_EFFField As Single

    Private COOL_GEN_EERField As Single

    Private HEAT_REC_SEFFField As Single

    Private SFP_ACTField As Single

    Private METERINGField As Single

    ''' <summary>
    ''' The guide codes are strings with a default of "0" and are printed verbatim, but only when
    ''' the figure they belong to is above zero.
    ''' </summary>
    Private HVACGUIDE_HEATField As String = "0"

    Private HVACGUIDE_COOLField As String = "0"

    Private HVACGUIDE_SFPField As String = "0"

    Private HVACGUIDE_HEAT_RECField As String = "0"

    ''' <summary>
    ''' This field, COOL_MIN_EFFField and SFP_MINField travel through Clone and Serialise but never
    ''' reach the text output.
    ''' </summary>
    Private HEAT_MIN_EFFField As Single

    Private COOL_MIN_EFFField As Single

    Private SFP_MINField As Single

    Private strNameField As String

    ''' <summary>
    ''' Copies all fourteen fields into the supplied instance, including the three minimum values
    ''' that WriteCheck leaves out. The target must already exist.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2_11 As BRUKL_CHECK2_11)
        newBRUKL_CHECK2_11.HEAT_GEN_SEFFField = HEAT_GEN_SEFFField
        newBRUKL_CHECK2_11.RADIANT_EFFField = RADIANT_EFFField
        newBRUKL_CHECK2_11.COOL_GEN_EERField = COOL_GEN_EERField
        newBRUKL_CHECK2_11.HEAT_REC_SEFFField = HEAT_REC_SEFFField
        newBRUKL_CHECK2_11.SFP_ACTField = SFP_ACTField
        newBRUKL_CHECK2_11.METERINGField = METERINGField
        newBRUKL_CHECK2_11.HVACGUIDE_HEATField = HVACGUIDE_HEATField
        newBRUKL_CHECK2_11.HVACGUIDE_COOLField = HVACGUIDE_COOLField
        newBRUKL_CHECK2_11.HVACGUIDE_SFPField = HVACGUIDE_SFPField
        newBRUKL_CHECK2_11.HVACGUIDE_HEAT_RECField = HVACGUIDE_HEAT_RECField
        newBRUKL_CHECK2_11.HEAT_MIN_EFFField = HEAT_MIN_EFFField
        newBRUKL_CHECK2_11.COOL_MIN_EFFField = COOL_MIN_EFFField
        newBRUKL_CHECK2_11.SFP_MINField = SFP_MINField
        newBRUKL_CHECK2_11.strNameField = strNameField
    End Sub


    Public Property strName() As String
        Get
            Return Me.strNameField
        End Get

        Set(ByVal value As String)
            Me.strNameField = value
        End Set
    End Property

    Public Property HEAT_GEN_SEFF() As Single
        Get
            Return Me.HEAT_GEN_SEFFField
        End Get

        Set(ByVal value As Single)
            Me.HEAT_GEN_SEFFField = value
        End Set
    End Property

    Public Property RADIANT_EFF() As Single
        Get
            Return Me.RADIANT_EFFField
        End Get

        Set(ByVal value As Single)
            Me.RADIANT_EFFField = value
        End Set
    End Property

    Public Property HEAT_REC_SEFF() As Single
        Get
            Return Me.HEAT_REC_SEFFField
        End Get

        Set(ByVal value As Single)
            Me.HEAT_REC_SEFFField = value
        End Set
    End Property

    Public Property COOL_GEN_EER() As Single
        Get
            Return Me.COOL_GEN_EERField
        End Get

        Set(ByVal value As Single)
            Me.COOL_GEN_EERField = value
        End Set
    End Property

    Public Property SFP_ACT() As Single
        Get
            Return Me.SFP_ACTField
        End Get

        Set(ByVal value As Single)
            Me.SFP_ACTField = value
        End Set
    End Property

    Public Property METERING() As Single
        Get
            Return Me.METERINGField
        End Get

        Set(ByVal value As Single)
            Me.METERINGField = value
        End Set
    End Property

    Public Property HVACGUIDE_HEAT() As String
        Get
            Return Me.HVACGUIDE_HEATField
        End Get

        Set(ByVal value As String)
            Me.HVACGUIDE_HEATField = value
        End Set
    End Property

    Public Property HVACGUIDE_COOL() As String
        Get
            Return Me.HVACGUIDE_COOLField
        End Get

        Set(ByVal value As String)
            Me.HVACGUIDE_COOLField = value
        End Set
    End Property

    Public Property HVACGUIDE_SFP() As String
        Get
            Return Me.HVACGUIDE_SFPField
        End Get

        Set(ByVal value As String)
            Me.HVACGUIDE_SFPField = value
        End Set
    End Property

    Public Property HVACGUIDE_HEAT_REC() As String
        Get
            Return Me.HVACGUIDE_HEAT_RECField
        End Get

        Set(ByVal value As String)
            Me.HVACGUIDE_HEAT_RECField = value
        End Set
    End Property

    Public Property HEAT_MIN_EFF() As Single
        Get
            Return Me.HEAT_MIN_EFFField
        End Get

        Set(ByVal value As Single)
            Me.HEAT_MIN_EFFField = value
        End Set
    End Property

    Public Property COOL_MIN_EFF() As Single
        Get
            Return Me.COOL_MIN_EFFField
        End Get

        Set(ByVal value As Single)
            Me.COOL_MIN_EFFField = value
        End Set
    End Property

    Public Property SFP_MIN() As Single
        Get
            Return Me.SFP_MINField
        End Get

        Set(ByVal value As Single)
            Me.SFP_MINField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the quoted name with the CHECK2-HVAC tag, six value lines, four guide lines and the
    ''' terminator. Each guide line is controlled by the value of its related figure, not by the
    ''' guide string, so a guide code is printed only when that figure is positive.
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim NextLine As String = ""

        NextLine = Chr(34) & strName & Chr(34) & " = CHECK2-HVAC"
        oWrite.WriteLine(NextLine)

        ' Unlike the other efficiency figures, this one has no sentinel branch: 0 prints as
        ' "HEAT-GEN-SEFF = 0.00". It is still the condition for the HVACGUIDE-HEAT line further
        ' down.
        NextLine = "HEAT-GEN-SEFF = " & Format(HEAT_GEN_SEFF, "0.00")

        oWrite.WriteLine(NextLine)

        ' Uses the usual rule that only positive values are formatted; 0.85 gives "RADIANT-EFF =
        ' 0.85", and 0 or less gives -6666.
        If RADIANT_EFF > 0 Then
            NextLine = "RADIANT-EFF = " & Format(RADIANT_EFF, "0.00")
        Else
            NextLine = "RADIANT-EFF = -6666"
        End If

        oWrite.WriteLine(NextLine)

        ' This value also decides whether the real HVACGUIDE-COOL code is printed.
        If COOL_GEN_EER > 0 Then
            NextLine = "COOL-GEN-EER = " & Format(COOL_GEN_EER, "0.00")
        Else
            NextLine = "COOL-GEN-EER = -6666"
        End If

        oWrite.WriteLine(NextLine)

        ' This value also decides whether the real HVACGUIDE-SFP code is printed.
        If SFP_ACT > 0 Then
            NextLine = "SFP-ACT = " & Format(SFP_ACT, "0.00")
        Else
            NextLine = "SFP-ACT = -6666"
        End If

        oWrite.WriteLine(NextLine)

        ' This value also decides whether the real HVACGUIDE-HEAT-REC code is printed.
        If HEAT_REC_SEFF > 0 Then
            NextLine = "HEAT-REC-SEFF = " & Format(HEAT_REC_SEFF, "0.00")
        Else
            NextLine = "HEAT-REC-SEFF = -6666"
        End If

        oWrite.WriteLine(NextLine)

        ' Math.Round keeps at most two decimals but, unlike Format, does not pad trailing zeros,
        ' so 1.5 prints as "METERING = 1.5" and 0 as "METERING = 0". Rounding uses the Math.Round
        ' default, which sends midpoints to the even digit. There is no sentinel branch, so
        ' negative values print as they are.
        NextLine = "METERING = " & Math.Round(METERING, 2)

        oWrite.WriteLine(NextLine)


        ' For example, with HEAT_GEN_SEFF = 0 and HVACGUIDE_HEAT = "2", this line prints
        ' "HVACGUIDE-HEAT = -1111". The stored guide code is ignored until the efficiency becomes
        ' positive.
        If HEAT_GEN_SEFF > 0 Then
            NextLine = "HVACGUIDE-HEAT = " & HVACGUIDE_HEAT
        Else
            NextLine = "HVACGUIDE-HEAT = -1111"
        End If

        oWrite.WriteLine(NextLine)

        ' Depends on COOL_GEN_EER in the same way, so when COOL-GEN-EER is -6666 the guide line is
        ' always -1111.
        If COOL_GEN_EER > 0 Then
            NextLine = "HVACGUIDE-COOL = " & HVACGUIDE_COOL
        Else
            NextLine = "HVACGUIDE-COOL = -1111"
        End If

        oWrite.WriteLine(NextLine)

        ' Depends on SFP_ACT in the same way as the other guide lines.
        If SFP_ACT > 0 Then
            NextLine = "HVACGUIDE-SFP = " & Me.HVACGUIDE_SFP
        Else
            NextLine = "HVACGUIDE-SFP = -1111"
        End If

        oWrite.WriteLine(NextLine)

        ' Depends on HEAT_REC_SEFF, so -6666 for the value line always comes with -1111 here.
        If HEAT_REC_SEFF > 0 Then
            NextLine = "HVACGUIDE-HEAT-REC = " & HVACGUIDE_HEAT_REC
        Else
            NextLine = "HVACGUIDE-HEAT-REC = -1111"
        End If

        oWrite.WriteLine(NextLine)

        NextLine = " .."
        oWrite.WriteLine(NextLine)
    End Sub

    ''' <summary>
    ''' Passes all fourteen backing fields to the wrapper, including the minimum values that the
    ''' text output leaves out, with strName last.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("HEAT_GEN_SEFF", HEAT_GEN_SEFFField)
        node.Serialise("RADIANT_EFF", RADIANT_EFFField)
        node.Serialise("COOL_GEN_EER", COOL_GEN_EERField)
        node.Serialise("HEAT_REC_SEFF", HEAT_REC_SEFFField)
        node.Serialise("SFP_ACT", SFP_ACTField)
        node.Serialise("METERING", METERINGField)
        node.Serialise("HVACGUIDE_HEAT", HVACGUIDE_HEATField)
        node.Serialise("HVACGUIDE_COOL", HVACGUIDE_COOLField)
        node.Serialise("HVACGUIDE_SFP", HVACGUIDE_SFPField)
        node.Serialise("HVACGUIDE_HEAT_REC", HVACGUIDE_HEAT_RECField)
        node.Serialise("HEAT_MIN_EFF", HEAT_MIN_EFFField)
        node.Serialise("COOL_MIN_EFF", COOL_MIN_EFFField)
        node.Serialise("SFP_MIN", SFP_MINField)
        node.Serialise("strName", strNameField)
    End Sub

End Class
''' <summary>
''' Keeps one system's figures as strings and converts them to numbers only in WriteCheck. Fields
''' that are not numeric there raise an exception partway through the block. buildingType is copied
''' and serialised but never printed.
''' </summary>
Public Class BRUKL_HVAC_SYSTEM_DATA
    Implements TPDx.IXmlSerialise

    Private strNameField As String
    ''' <summary>
    ''' Stored as text; WriteCheck reads it with CDbl and then rounds it to a whole number.
    ''' </summary>
    Private AREAField As String

    Private TYPEField As String

    Private HEAT_SOURCEField As String

    Private FUEL_TYPEField As String

    Private FUEL_TYPE_COOLField As String

    ''' <summary>
    ''' This field and the next five are formatted through CDbl with no empty check, so they must
    ''' hold numeric text when WriteCheck runs.
    ''' </summary>
    Private MJPerM2_HEAT_DEMField As String

    Private MJPerM2_COOL_DEMField As String

    Private KWHPerM2_HEATField As String

    Private KWHPerM2_COOLField As String

    Private KWHPerM2_AUXField As String

    Private HEAT_SSEFFField As String

    ''' <summary>
    ''' This field, HEAT_GEN_SEFFField and COOL_GEN_SEERField are optional in the output: when
    ''' empty, their lines are left out instead of failing.
    ''' </summary>
    Private COOL_SSEERField As String

    Private HEAT_GEN_SEFFField As String

    Private COOL_GEN_SEERField As String

    ''' <summary>
    ''' Printed exactly as stored, with no numeric conversion, unlike AREAField.
    ''' </summary>
    Private ACT_AREAField As String

    ''' <summary>
    ''' Handled by SerialiseEnum, not by the plain Serialise calls, and never written to the text
    ''' block.
    ''' </summary>
    Private buildingTypeField As epcAnalysis

    ''' <summary>
    ''' Copies all seventeen fields, including buildingType, into the instance the caller supplies,
    ''' which must not be Nothing.
    ''' </summary>
    Public Sub Clone(newBRUKL_HVAC_SYSTEM_DATA As BRUKL_HVAC_SYSTEM_DATA)
        newBRUKL_HVAC_SYSTEM_DATA.strNameField = strNameField
        newBRUKL_HVAC_SYSTEM_DATA.AREAField = AREAField
        newBRUKL_HVAC_SYSTEM_DATA.TYPEField = TYPEField
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_SOURCEField = HEAT_SOURCEField
        newBRUKL_HVAC_SYSTEM_DATA.FUEL_TYPEField = FUEL_TYPEField
        newBRUKL_HVAC_SYSTEM_DATA.FUEL_TYPE_COOLField = FUEL_TYPE_COOLField
        newBRUKL_HVAC_SYSTEM_DATA.MJPerM2_HEAT_DEMField = MJPerM2_HEAT_DEMField
        newBRUKL_HVAC_SYSTEM_DATA.MJPerM2_COOL_DEMField = MJPerM2_COOL_DEMField
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_HEATField = KWHPerM2_HEATField
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_COOLField = KWHPerM2_COOLField
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_AUXField = KWHPerM2_AUXField
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_SSEFFField = HEAT_SSEFFField
        newBRUKL_HVAC_SYSTEM_DATA.COOL_SSEERField = COOL_SSEERField
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_GEN_SEFFField = HEAT_GEN_SEFFField
        newBRUKL_HVAC_SYSTEM_DATA.COOL_GEN_SEERField = COOL_GEN_SEERField
        newBRUKL_HVAC_SYSTEM_DATA.ACT_AREAField = ACT_AREAField
        newBRUKL_HVAC_SYSTEM_DATA.buildingTypeField = buildingTypeField
    End Sub

    Public Property strName() As String
        Get
            Return Me.strNameField
        End Get

        Set(ByVal value As String)
            Me.strNameField = value
        End Set
    End Property
    Public Property AREA() As String
        Get
            Return Me.AREAField
        End Get

        Set(ByVal value As String)
            Me.AREAField = value
        End Set
    End Property

    Public Property TYPE() As String
        Get
            Return Me.TYPEField
        End Get

        Set(ByVal value As String)
            Me.TYPEField = value
        End Set
    End Property

    Public Property HEAT_SOURCE() As String
        Get
            Return Me.HEAT_SOURCEField
        End Get

        Set(ByVal value As String)
            Me.HEAT_SOURCEField = value
        End Set
    End Property

    Public Property FUEL_TYPE() As String
        Get
            Return Me.FUEL_TYPEField
        End Get

        Set(ByVal value As String)
            Me.FUEL_TYPEField = value
        End Set
    End Property

    Public Property FUEL_TYPE_COOL() As String
        Get
            Return Me.FUEL_TYPE_COOLField
        End Get

        Set(ByVal value As String)
            Me.FUEL_TYPE_COOLField = value
        End Set
    End Property

    Public Property MJPerM2_HEAT_DEM() As String
        Get
            Return Me.MJPerM2_HEAT_DEMField
        End Get

        Set(ByVal value As String)
            Me.MJPerM2_HEAT_DEMField = value
        End Set
    End Property

    Public Property MJPerM2_COOL_DEM() As String
        Get
            Return Me.MJPerM2_COOL_DEMField
        End Get

        Set(ByVal value As String)
            Me.MJPerM2_COOL_DEMField = value
        End Set
    End Property

    Public Property KWHPerM2_HEAT() As String
        Get
            Return Me.KWHPerM2_HEATField
        End Get

        Set(ByVal value As String)
            Me.KWHPerM2_HEATField = value
        End Set
    End Property

    Public Property KWHPerM2_COOL() As String
        Get
            Return Me.KWHPerM2_COOLField
        End Get

        Set(ByVal value As String)
            Me.KWHPerM2_COOLField = value
        End Set
    End Property

    Public Property KWHPerM2_AUX() As String
        Get
            Return Me.KWHPerM2_AUXField
        End Get

        Set(ByVal value As String)
            Me.KWHPerM2_AUXField = value
        End Set
    End Property

    Public Property HEAT_SSEFF() As String
        Get
            Return Me.HEAT_SSEFFField
        End Get

        Set(ByVal value As String)
            Me.HEAT_SSEFFField = value
        End Set
    End Property

    Public Property COOL_SSEER() As String
        Get
            Return Me.COOL_SSEERField
        End Get

        Set(ByVal value As String)
            Me.COOL_SSEERField = value
        End Set
    End Property

    Public Property HEAT_GEN_SEFF() As String
        Get
            Return Me.HEAT_GEN_SEFFField
        End Get

        Set(ByVal value As String)
            Me.HEAT_GEN_SEFFField = value
        End Set
    End Property

    Public Property COOL_GEN_SEER() As String
        Get
            Return Me.COOL_GEN_SEERField
        End Get

        Set(ByVal value As String)
            Me.COOL_GEN_SEERField = value
        End Set
    End Property

    Public Property ACT_AREA() As String
        Get
            Return Me.ACT_AREAField
        End Get

        Set(ByVal value As String)
            Me.ACT_AREAField = value
        End Set
    End Property

    Public Property buildingType() As epcAnalysis
        Get
            Return Me.buildingTypeField
        End Get

        Set(ByVal value As epcAnalysis)
            Me.buildingTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the quoted name with the HVAC-SYSTEM-DATA tag, then the field lines in a fixed order,
    ''' with three lines that may be left out, and then the terminator. If any conversion throws,
    ''' the lines already written stay in the stream, leaving a partial block.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As IO.StreamWriter)
        Dim NextLine As String

        ' Reads the backing field directly, which gives the same value as the strName property.
        NextLine = Chr(34) & strNameField & Chr(34) & " = HVAC-SYSTEM-DATA"
        oWrite.WriteLine(NextLine)

        ' CDbl parses using the current culture, and CInt then rounds to the nearest even number
        ' at .5. So "12.5" gives "AREA = 12" and "13.5" gives "AREA = 14". An empty or non-numeric
        ' AREA throws here, before any later line is written.
        NextLine = "AREA = " & CInt(CDbl(AREAField))
        oWrite.WriteLine(NextLine)

        NextLine = "TYPE = " & TYPEField
        oWrite.WriteLine(NextLine)

        NextLine = "HEAT-SOURCE = " & HEAT_SOURCEField
        oWrite.WriteLine(NextLine)

        NextLine = "FUEL-TYPE = " & FUEL_TYPEField
        oWrite.WriteLine(NextLine)

        NextLine = "FUEL-TYPE-COOL = " & FUEL_TYPE_COOLField
        oWrite.WriteLine(NextLine)

        ' Every value from here through HEAT-SSEFF goes through CDbl with no guard, so an empty
        ' string stops the write. "3.456" becomes "3.46".
        NextLine = "MJ/M2-HEAT-DEM = " & Format(CDbl(MJPerM2_HEAT_DEMField), "0.00")
        oWrite.WriteLine(NextLine)

        NextLine = "MJ/M2-COOL-DEM = " & Format(CDbl(MJPerM2_COOL_DEMField), "0.00")
        oWrite.WriteLine(NextLine)

        NextLine = "KWH/M2-HEAT = " & Format(CDbl(KWHPerM2_HEATField), "0.00")
        oWrite.WriteLine(NextLine)

        NextLine = "KWH/M2-COOL = " & Format(CDbl(KWHPerM2_COOLField), "0.00")
        oWrite.WriteLine(NextLine)

        NextLine = "KWH/M2-AUX = " & Format(CDbl(KWHPerM2_AUXField), "0.00")
        oWrite.WriteLine(NextLine)

        NextLine = "HEAT-SSEFF = " & Format(CDbl(HEAT_SSEFFField), "0.00")
        oWrite.WriteLine(NextLine)

        ' In VB a Nothing string compares equal to "", so both Nothing and empty skip this line,
        ' while any other non-numeric text still makes CDbl throw.
        If COOL_SSEERField <> "" Then
            NextLine = "COOL-SSEER = " & Format(CDbl(COOL_SSEERField), "0.00")
            oWrite.WriteLine(NextLine)
        End If

        ' Uses the same optional rule as COOL-SSEER: the line appears only when the field holds
        ' text.
        If HEAT_GEN_SEFFField <> "" Then
            NextLine = "HEAT-GEN-SEFF = " & Format(CDbl(HEAT_GEN_SEFFField), "0.00")
            oWrite.WriteLine(NextLine)
        End If

        ' The last optional line; when it is skipped, ACT-AREA comes straight after the previous
        ' line that was written.
        If COOL_GEN_SEERField <> "" Then
            NextLine = "COOL-GEN-SEER = " & Format(CDbl(COOL_GEN_SEERField), "0.00")
            oWrite.WriteLine(NextLine)
        End If

        ' Written as raw text, so its formatting is whatever the caller stored; an empty value
        ' prints as "ACT-AREA = ".
        NextLine = "ACT-AREA = " & ACT_AREAField
        oWrite.WriteLine(NextLine)

        NextLine = " .."
        oWrite.WriteLine(NextLine)

    End Sub

    ''' <summary>
    ''' Passes the sixteen string fields to the wrapper in the same order as Clone, with strName
    ''' first, then hands the enum to SerialiseEnum at the end.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("strName", strNameField)
        node.Serialise("AREA", AREAField)
        node.Serialise("TYPE", TYPEField)
        node.Serialise("HEAT_SOURCE", HEAT_SOURCEField)
        node.Serialise("FUEL_TYPE", FUEL_TYPEField)
        node.Serialise("FUEL_TYPE_COOL", FUEL_TYPE_COOLField)
        node.Serialise("MJPerM2_HEAT_DEM", MJPerM2_HEAT_DEMField)
        node.Serialise("MJPerM2_COOL_DEM", MJPerM2_COOL_DEMField)
        node.Serialise("KWHPerM2_HEAT", KWHPerM2_HEATField)
        node.Serialise("KWHPerM2_COOL", KWHPerM2_COOLField)
        node.Serialise("KWHPerM2_AUX", KWHPerM2_AUXField)
        node.Serialise("HEAT_SSEFF", HEAT_SSEFFField)
        node.Serialise("COOL_SSEER", COOL_SSEERField)
        node.Serialise("HEAT_GEN_SEFF", HEAT_GEN_SEFFField)
        node.Serialise("COOL_GEN_SEER", COOL_GEN_SEERField)
        node.Serialise("ACT_AREA", ACT_AREAField)

        ' The type argument tells the wrapper which enum type buildingTypeField uses.
        node.SerialiseEnum(Of epcAnalysis)("buildingType", buildingTypeField)
    End Sub
End Class
