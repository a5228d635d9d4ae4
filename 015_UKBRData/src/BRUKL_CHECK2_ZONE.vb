' Holds one named zone check and writes it either as a text block or through XmlWrapper. Its
' numeric fields start at -6666 until set, so an unset value is written as -6666.00.
Imports TPDx

Public Class BRUKL_CHECK2_ZONE
    Implements IXmlSerialise

    ''' <summary>
    ''' Starts at the enum's zero value; SHELL_ASSUMED exposes it as its integer in text form.
    ''' </summary>
    Private SHELL_ASSUMEDField As ShellAssumedType = CType(0, ShellAssumedType)
    ''' <summary>
    ''' Kept as text so Serialise records the string form; the bRemove property converts in both
    ''' directions.
    ''' </summary>
    Private bRemoveField As String

    Public Property VENT_SFP As Single = -6666
    Public Property EXH_SFP As Single = -6666
    Public Property LAMP_BALLAST_EFF_DL As Single = -6666
    Public Property LIGHT_WATT As Double = -6666
    Public Property SHELL_ASSUMED As String
        Get
            Return CStr(CInt(SHELL_ASSUMEDField))
        End Get
        Set(value As String)
            ' CInt of the text must succeed, so "abc" throws InvalidCastException, and "2.5"
            ' rounds half to even to 2 before the cast.
            SHELL_ASSUMEDField = CType(CInt(value), ShellAssumedType)
        End Set
    End Property
    Public Property bRemove As Boolean
        Get
            ' A null or empty field reads as False; otherwise CBool parses the stored text, which
            ' the setter writes as "True" or "False".
            Return Not String.IsNullOrEmpty(bRemoveField) AndAlso CBool(bRemoveField)
        End Get
        Set(value As Boolean)
            bRemoveField = CStr(value)
        End Set
    End Property
    Public Property strName As String

    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)

        Dim strWrite As String = ""

        strWrite = """" & strName & """" & " = " & "CHECK2-ZONE"
        oWrite.WriteLine(strWrite)

        strWrite = "VENT-SFP = " & Format(VENT_SFP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "EXH-SFP =" & Format(EXH_SFP, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "LAMP-BALLAST-EFF-DL =" & Format(LAMP_BALLAST_EFF_DL, "0.00")
        oWrite.WriteLine(strWrite)

        ' Turns the text property back into the enum before BRUKLFuncs formats it.
        strWrite = "SHELL-ASSUMED =" & BRUKLFuncs.ShellAssumedTypeToString(CType(CInt(SHELL_ASSUMED), ShellAssumedType))
        oWrite.WriteLine(strWrite)

        strWrite = "LIGHT-WATT =" & Format(LIGHT_WATT, "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)

    End Sub

    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("VENT_SFP", VENT_SFP)
        node.Serialise("EXH_SFP", EXH_SFP)
        node.Serialise("LAMP_BALLAST_EFF_DL", LAMP_BALLAST_EFF_DL)
        node.Serialise("LIGHT_WATT", LIGHT_WATT)
        node.SerialiseEnum("SHELL_ASSUMED", SHELL_ASSUMEDField)
        node.Serialise("bRemove", bRemoveField)
        node.Serialise("strName", strName)
    End Sub
End Class
