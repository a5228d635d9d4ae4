' Holds building-regulation check records and writes each one to a text stream as a keyword block:
' a quoted name with "= CHECK...", then "KEY = value" lines, then a " .." closing line. Each class
' also copies itself into an instance the caller supplies (Clone) and pushes the same properties
' to an XmlWrapper node (Serialise). BRUKL_CHECK2_ZONE owns a collection of HVACGUIDE_SFP items.
' Clone deep-copies that collection, and WriteCheck turns it into brace-delimited lists. Many
' numeric properties default to -6666, and WriteCheck writes that default as a normal number
' unless a sign check replaces it.
Imports TPDx2021
''' <summary>
''' Hot-water check record. DHW_MIN_EFF is carried by Clone and Serialise, but WriteCheck does not
''' write it.
''' </summary>
Public Class BRUKL_CHECK2_DHW
    Implements IXmlSerialise
    Public Property bRemove As Boolean
    Public Property strName As String
    Public Property HVACGUIDE_DHW As Integer = 0
    Public Property DHW_ACT_EFF As Single
    Public Property DHW_MIN_EFF As Single
    Public Property STORE_LOSS_DAY As Single

    ''' <summary>
    ''' Copies every property into a target the caller has already created, rather than returning a
    ''' new object.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2_DHW As BRUKL_CHECK2_DHW)
        newBRUKL_CHECK2_DHW.HVACGUIDE_DHW = Me.HVACGUIDE_DHW
        newBRUKL_CHECK2_DHW.DHW_ACT_EFF = Me.DHW_ACT_EFF
        newBRUKL_CHECK2_DHW.DHW_MIN_EFF = Me.DHW_MIN_EFF
        newBRUKL_CHECK2_DHW.STORE_LOSS_DAY = Me.STORE_LOSS_DAY
        newBRUKL_CHECK2_DHW.bRemove = Me.bRemove
        newBRUKL_CHECK2_DHW.strName = Me.strName
    End Sub
    ''' <summary>
    ''' Writes the block in a fixed order: the name line, the guide number, the actual efficiency,
    ''' the store loss, and then the terminator.
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim strTemp As String = ""

        'Opening line
        strTemp = """" & Me.strName & """" & " = CHECK2-DHW"
        oWrite.WriteLine(strTemp)

        ' The integer is joined with its default string conversion, so 5 becomes "HVACGUIDE-DHW =
        ' 5".
        strTemp = "HVACGUIDE-DHW = " & Me.HVACGUIDE_DHW
        oWrite.WriteLine(strTemp)

        ' A negative efficiency is written as the literal -6666 instead of its own value. For
        ' example, -1 gives "DHW-ACT-EFF = -6666" and 0.9 gives "DHW-ACT-EFF = 0.90".
        If Me.DHW_ACT_EFF >= 0 Then
            strTemp = "DHW-ACT-EFF = " & Format(Me.DHW_ACT_EFF, "0.00")
        Else
            strTemp = "DHW-ACT-EFF = -6666"
        End If
        oWrite.WriteLine(strTemp)

        ' A negative store loss is written as 0. Any zero or positive value is written to two
        ' decimals.
        If Me.STORE_LOSS_DAY >= 0 Then
            strTemp = "STORE-LOSS-DAY = " & Format(Me.STORE_LOSS_DAY, "0.00")
        Else
            strTemp = "STORE-LOSS-DAY = 0"
        End If
        oWrite.WriteLine(strTemp)

        'Closing line
        strTemp = " .."
        oWrite.WriteLine(strTemp)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("HVACGUIDE_DHW", Me.HVACGUIDE_DHW)
        node.Serialise("DHW_ACT_EFF", Me.DHW_ACT_EFF)
        node.Serialise("DHW_MIN_EFF", Me.DHW_MIN_EFF)
        node.Serialise("STORE_LOSS_DAY", Me.STORE_LOSS_DAY)

        node.Serialise("bRemove", Me.bRemove)
        node.Serialise("strName", Me.strName)
    End Sub
End Class

Public Class BRUKL_CHECK2_DHN
    Implements IXmlSerialise
    Public Property strName As String
    Public Property DH_CO2F As Single
    Public Property DH_PRIMF As Single
    Public Property HVACGUIDE_DHN As Integer = 87  'Ground coupled heat pump

    ''' <summary>
    ''' Like the other Clone methods, this fills the supplied instance field by field. The target's
    ''' own default of 87 is always overwritten.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2_DHN As BRUKL_CHECK2_DHN)
        newBRUKL_CHECK2_DHN.DH_CO2F = Me.DH_CO2F
        newBRUKL_CHECK2_DHN.DH_PRIMF = Me.DH_PRIMF
        newBRUKL_CHECK2_DHN.HVACGUIDE_DHN = Me.HVACGUIDE_DHN
        newBRUKL_CHECK2_DHN.strName = Me.strName
    End Sub
    ''' <summary>
    ''' Writes the values with no sign checks, so negative factors appear as they are. For example,
    ''' -0.5 gives "DH-CO2F = -0.50".
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim strTemp As String = ""

        'Opening line
        strTemp = """" & Me.strName & """" & " = CHECK2-DHN"
        oWrite.WriteLine(strTemp)

        strTemp = "DH-CO2F = " & Format(Me.DH_CO2F, "0.00")
        oWrite.WriteLine(strTemp)
        strTemp = "DH-PRIMF = " & Format(Me.DH_PRIMF, "0.00")
        oWrite.WriteLine(strTemp)
        strTemp = "HVACGUIDE-DHN = " & Me.HVACGUIDE_DHN
        oWrite.WriteLine(strTemp)

        'Closing line
        strTemp = " .."
        oWrite.WriteLine(strTemp)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("DH_CO2F", Me.DH_CO2F)
        node.Serialise("DH_PRIMF", Me.DH_PRIMF)
        node.Serialise("HVACGUIDE_DHN", Me.HVACGUIDE_DHN)

        node.Serialise("strName", Me.strName)
    End Sub
End Class

Public Class BRUKL_CHECK3
    Implements IXmlSerialise
    Public Property strName As String
    Public Property SOLAR_GAIN_OVER_LIMIT As Boolean = False
    Public Property OVER_LIMIT_PERC As Single
    Public Property INTERNAL_BLINDS As Boolean = False

    ''' <summary>
    ''' Uses only the argument, not instance state. This is why WriteCheck passes in the property
    ''' explicitly.
    ''' </summary>
    Public Function SOLAR_GAIN_OVER_LIMITToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
    Public Function INTERNAL_BLINDSToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function

    Public Sub Clone(newBRUKL_CHECK3 As BRUKL_CHECK3)
        newBRUKL_CHECK3.SOLAR_GAIN_OVER_LIMIT = Me.SOLAR_GAIN_OVER_LIMIT
        newBRUKL_CHECK3.OVER_LIMIT_PERC = Me.OVER_LIMIT_PERC
        newBRUKL_CHECK3.INTERNAL_BLINDS = Me.INTERNAL_BLINDS
        newBRUKL_CHECK3.strName = Me.strName
    End Sub
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim strTemp As String = ""

        'Opening line
        strTemp = """" & Me.strName & """" & " = CHECK3"
        oWrite.WriteLine(strTemp)

        strTemp = "SOLAR-GAIN-OVER-LIMIT = " & SOLAR_GAIN_OVER_LIMITToString(Me.SOLAR_GAIN_OVER_LIMIT)
        oWrite.WriteLine(strTemp)
        ' CInt rounds to the nearest whole number and sends halves to the even neighbour. So 12.7
        ' writes 13, 12.5 writes 12 and 13.5 writes 14.
        strTemp = "OVER-LIMIT-PERC = " & CInt(Me.OVER_LIMIT_PERC)
        oWrite.WriteLine(strTemp)
        strTemp = "INTERNAL-BLINDS = " & INTERNAL_BLINDSToString(Me.INTERNAL_BLINDS)
        oWrite.WriteLine(strTemp)

        'Closing line
        strTemp = " .."
        oWrite.WriteLine(strTemp)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("SOLAR_GAIN_OVER_LIMIT", Me.SOLAR_GAIN_OVER_LIMIT)
        node.Serialise("OVER_LIMIT_PERC", Me.OVER_LIMIT_PERC)
        node.Serialise("INTERNAL_BLINDS", Me.INTERNAL_BLINDS)
        node.Serialise("strName", Me.strName)
    End Sub
End Class


''' <summary>
''' Zone check record. Its numeric fields start at -6666, and its SFP list starts with one default
''' entry added by the constructor.
''' </summary>
Public Class BRUKL_CHECK2_ZONE
    Implements IXmlSerialise
    Public Property bRemove As Boolean
    Public Property strName As String
    Public Property VENT_SFP As Single = -6666
    Public Property HEAT_REC_SEFF As Single = -6666
    Public Property EXH_SFP As Single = -6666
    Public Property LAMP_BALLAST_EFF_DL As Single = -6666 'this is a mandatory field
    Public Property LIGHT_WATT As Double = -6666
    Public Property SHELL_ASSUMED As ShellAssumedType = ShellAssumedType.SAT_STANDARD_FABRIC '0
    ''' <summary>
    ''' Owned list of SFP entries. It is read by the two brace-list properties and deep-copied by
    ''' Clone.
    ''' </summary>
    Public Property HVACGUIDE_SFPCol As New Collections.ObjectModel.Collection(Of HVACGUIDE_SFP)
    Public Property HVACGUIDE_HEAT_REC As String = "0"
    Public Property LIGHT_EFF_LAMP As Single = -6666
    Public Property LIGHT_EFF_LUMIN As Single = -6666
    Public Property HVACGUIDE_LIGHT As Single = 0
    Public Property HVACGUIDE_DSP_LIGHT As Single = 0
    ''' <summary>
    ''' The target's list is cleared first because the target's constructor has already added a
    ''' default entry. Without the Clear, the copy would keep that extra entry ahead of the source
    ''' items.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2_ZONE As BRUKL_CHECK2_ZONE)
        newBRUKL_CHECK2_ZONE.VENT_SFP = Me.VENT_SFP
        newBRUKL_CHECK2_ZONE.HEAT_REC_SEFF = Me.HEAT_REC_SEFF
        newBRUKL_CHECK2_ZONE.EXH_SFP = Me.EXH_SFP

        newBRUKL_CHECK2_ZONE.LAMP_BALLAST_EFF_DL = Me.LAMP_BALLAST_EFF_DL
        newBRUKL_CHECK2_ZONE.LIGHT_WATT = Me.LIGHT_WATT
        newBRUKL_CHECK2_ZONE.SHELL_ASSUMED = Me.SHELL_ASSUMED
        newBRUKL_CHECK2_ZONE.HVACGUIDE_SFPCol.Clear()
        ' Each entry is copied into a fresh HVACGUIDE_SFP, so source and target never share entry
        ' objects and later edits to one do not reach the other.
        For Each oSFP As HVACGUIDE_SFP In Me.HVACGUIDE_SFPCol
            Dim newSFP As New HVACGUIDE_SFP
            oSFP.Clone(newSFP)
            newBRUKL_CHECK2_ZONE.HVACGUIDE_SFPCol.Add(newSFP)
        Next
        newBRUKL_CHECK2_ZONE.HVACGUIDE_HEAT_REC = Me.HVACGUIDE_HEAT_REC
        newBRUKL_CHECK2_ZONE.LIGHT_EFF_LAMP = Me.LIGHT_EFF_LAMP
        newBRUKL_CHECK2_ZONE.LIGHT_EFF_LUMIN = Me.LIGHT_EFF_LUMIN

        newBRUKL_CHECK2_ZONE.HVACGUIDE_LIGHT = Me.HVACGUIDE_LIGHT
        newBRUKL_CHECK2_ZONE.HVACGUIDE_DSP_LIGHT = Me.HVACGUIDE_DSP_LIGHT

        newBRUKL_CHECK2_ZONE.bRemove = Me.bRemove
        newBRUKL_CHECK2_ZONE.strName = Me.strName
    End Sub

    ''' <summary>
    ''' Joins the entry IDs inside braces, separated by ", ". For example, IDs 3 and 5 give "{3,
    ''' 5}", one ID 0 gives "{0}", and an empty list gives "{}".
    ''' </summary>
    Public ReadOnly Property HVACGUIDE_SFP_ID() As String
        Get
            Dim strTemp As String = "{"
            For i As Integer = 0 To HVACGUIDE_SFPCol.Count - 1
                strTemp = strTemp & HVACGUIDE_SFPCol(i).ID
                If i <> HVACGUIDE_SFPCol.Count - 1 Then
                    strTemp = strTemp & ", "
                End If
            Next
            strTemp = strTemp & "}"
            Return strTemp
        End Get
    End Property

    ''' <summary>
    ''' Joins the SFP values the same way, using the default Single-to-string conversion. So entries
    ''' with SFP 1.5 and -6666 give "{1.5, -6666}".
    ''' </summary>
    Public ReadOnly Property HVACGUIDE_SFP_SFP() As String
        Get
            Dim strTemp As String = "{"
            For i As Integer = 0 To HVACGUIDE_SFPCol.Count - 1
                strTemp = strTemp & HVACGUIDE_SFPCol(i).SFP
                If i <> HVACGUIDE_SFPCol.Count - 1 Then
                    strTemp = strTemp & ", "
                End If
            Next
            strTemp = strTemp & "}"
            Return strTemp
        End Get
    End Property

    ''' <summary>
    ''' The order of the lines here is the order in which they appear in the written block. Unlike
    ''' DHW, none of these values is checked for a negative sign.
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim strTemp As String = ""

        'Opening line
        strTemp = """" & Me.strName & """" & " = CHECK2-ZONE"
        oWrite.WriteLine(strTemp)

        strTemp = "VENT-SFP = " & Format(Me.VENT_SFP, "0.00")
        oWrite.WriteLine(strTemp)

        strTemp = "HEAT-REC-SEFF =" & Format(Me.HEAT_REC_SEFF, "0.00")
        oWrite.WriteLine(strTemp)

        strTemp = "EXH-SFP =" & Format(Me.EXH_SFP, "0.00")
        oWrite.WriteLine(strTemp)

        ' HVACGUIDE-SFP and SFP come from the same list in the same order, so the nth ID and the
        ' nth SFP belong to the same entry.
        strTemp = "HVACGUIDE-SFP =" & Me.HVACGUIDE_SFP_ID
        oWrite.WriteLine(strTemp)

        strTemp = "SFP =" & Me.HVACGUIDE_SFP_SFP
        oWrite.WriteLine(strTemp)

        strTemp = "HVACGUIDE-HEAT-REC =" & Me.HVACGUIDE_HEAT_REC
        oWrite.WriteLine(strTemp)

        strTemp = "LIGHT-EFF-LAMP =" & Format(Me.LIGHT_EFF_LAMP, "0.00")
        oWrite.WriteLine(strTemp)

        strTemp = "LIGHT-EFF-LUMIN =" & Format(Me.LIGHT_EFF_LUMIN, "0.00")
        oWrite.WriteLine(strTemp)

        ' The "0" format rounds the Single to a whole number. For example, 2.6 writes
        ' "HVACGUIDE-LIGHT =3".
        strTemp = "HVACGUIDE-LIGHT =" & Format(Me.HVACGUIDE_LIGHT, "0")
        oWrite.WriteLine(strTemp)

        strTemp = "LAMP-BALLAST-EFF-DL =" & Format(Me.LAMP_BALLAST_EFF_DL, "0.00")
        oWrite.WriteLine(strTemp)

        strTemp = "HVACGUIDE-DSP-LIGHT =" & Format(Me.HVACGUIDE_DSP_LIGHT, "0")
        oWrite.WriteLine(strTemp)

        ' The enum's text comes from BRUKLFuncs rather than from the enum member name.
        strTemp = "SHELL-ASSUMED =" & BRUKLFuncs.ShellAssumedTypeToString(Me.SHELL_ASSUMED)
        oWrite.WriteLine(strTemp)

        strTemp = "LIGHT-WATT =" & Format(Me.LIGHT_WATT, "0.00")
        oWrite.WriteLine(strTemp)

        'Closing line
        strTemp = " .."
        oWrite.WriteLine(strTemp)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("VENT_SFP", Me.VENT_SFP)
        node.Serialise("HEAT_REC_SEFF", Me.HEAT_REC_SEFF)
        node.Serialise("EXH_SFP", Me.EXH_SFP)
        node.Serialise("LAMP_BALLAST_EFF_DL", Me.LAMP_BALLAST_EFF_DL)
        node.Serialise("LIGHT_WATT", Me.LIGHT_WATT)
        ' The enum goes through SerialiseEnum, while the SFP collection on the next line goes
        ' through the general Serialise overload.
        node.SerialiseEnum("SHELL_ASSUMED", Me.SHELL_ASSUMED)
        node.Serialise("HVACGUIDE_SFPCol", Me.HVACGUIDE_SFPCol)
        node.Serialise("HVACGUIDE_HEAT_REC", Me.HVACGUIDE_HEAT_REC)
        node.Serialise("LIGHT_EFF_LAMP", Me.LIGHT_EFF_LAMP)
        node.Serialise("LIGHT_EFF_LUMIN", Me.LIGHT_EFF_LUMIN)
        node.Serialise("HVACGUIDE_LIGHT", Me.HVACGUIDE_LIGHT)
        node.Serialise("HVACGUIDE_DSP_LIGHT", Me.HVACGUIDE_DSP_LIGHT)
        node.Serialise("bRemove", Me.bRemove)
        node.Serialise("strName", Me.strName)
    End Sub

    ''' <summary>
    ''' Property initialisers run before this body, so the list is always empty at this point. Every
    ''' new zone therefore starts with exactly one entry with ID 0 and SFP -6666.
    ''' </summary>
    Public Sub New()
        If Me.HVACGUIDE_SFPCol.Count = 0 Then
            Dim SFPToAdd As New HVACGUIDE_SFP
            SFPToAdd.ID = 0
            SFPToAdd.SFP = -6666
            Me.HVACGUIDE_SFPCol.Add(SFPToAdd)
        End If
    End Sub
End Class

''' <summary>
''' One SFP list entry: an integer ID with an SFP value that defaults to -6666.
''' </summary>
Public Class HVACGUIDE_SFP
    Implements IXmlSerialise

    Public Property ID As Integer = 0
    Public Property SFP As Single = -6666

    ''' <summary>
    ''' Copies both values into a caller-supplied entry. The zone Clone relies on this for each list
    ''' item.
    ''' </summary>
    Public Sub Clone(newHVACGUIDE_SFP As HVACGUIDE_SFP)
        newHVACGUIDE_SFP.ID = Me.ID
        newHVACGUIDE_SFP.SFP = Me.SFP
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("ID", Me.ID)
        node.Serialise("SFP", Me.SFP)
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets both values at once, as an alternative to the empty constructor followed by property
    ''' assignment.
    ''' </summary>
    Public Sub New(theID As Integer, theSFP As Single)
        Me.ID = theID
        Me.SFP = theSFP
    End Sub


End Class
