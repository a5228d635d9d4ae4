' Holds nine check results as strings and writes them out in two ways: WriteCheck prints a text
' block with numeric formatting, and Serialise passes the raw strings to the XML wrapper. Clone
' copies the fields into an instance the caller supplies. The values stay unparsed until
' WriteCheck, so a non-numeric value only causes a failure there.
Option Strict On
Option Explicit On
Public Class BRUKL_CHECK1
    Implements TPDx.IXmlSerialise

    Private KG_CO2_NOT_per_M2Field As String = "0.0"
    Public Property KG_CO2_NOT_per_M2() As String
        Get
            Return Me.KG_CO2_NOT_per_M2Field
        End Get
        Set(value As String)
            Me.KG_CO2_NOT_per_M2Field = value
        End Set
    End Property

    Private BERField As String = "0.0"
    Public Property BER() As String
        Get
            Return Me.BERField
        End Get
        Set(value As String)
            Me.BERField = value
        End Set
    End Property

    Private TERField As String = "0.0"
    Public Property TER() As String
        Get
            Return Me.TERField
        End Get
        Set(ByVal value As String)
            Me.TERField = value
        End Set
    End Property

    Private strIFField As String = "0.0"
    Public Property strIF() As String
        Get
            Return Me.strIFField
        End Get
        Set(ByVal value As String)
            Me.strIFField = value
        End Set
    End Property

    Private RBField As String = "0.0"
    Public Property RB() As String
        Get
            Return Me.RBField
        End Get
        Set(ByVal value As String)
            Me.RBField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other fields, this one defaults to "1", so an unset factor is written as "1.00".
    ''' </summary>
    Private MODULAR_TER_FACTORField As String = "1"
    Public Property MODULAR_TER_FACTOR() As String
        Get
            Return Me.MODULAR_TER_FACTORField
        End Get
        Set(ByVal value As String)
            Me.MODULAR_TER_FACTORField = value
        End Set
    End Property

    Private KWH_PRIM_NOT_per_M2Field As String = "0.0"
    Public Property KWH_PRIM_NOT_per_M2() As String
        Get
            Return Me.KWH_PRIM_NOT_per_M2Field
        End Get
        Set(ByVal value As String)
            Me.KWH_PRIM_NOT_per_M2Field = value
        End Set
    End Property

    Private BPECField As String = "0.0"
    Public Property BPEC() As String
        Get
            Return Me.BPECField
        End Get
        Set(ByVal value As String)
            Me.BPECField = value
        End Set
    End Property

    Private TPECField As String = "0.0"
    Public Property TPEC() As String
        Get
            Return Me.TPECField
        End Get
        Set(ByVal value As String)
            Me.TPECField = value
        End Set
    End Property

    ''' <summary>
    ''' Each value goes through CDbl, which uses the current culture, and then Format "0.00": "1"
    ''' becomes "1.00" and "27.456" becomes "27.46". An empty or non-numeric string throws
    ''' InvalidCastException partway through, after the earlier lines have already been written.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        sLine = """CHECK1"" = CHECK1"
        oWrite.WriteLine(sLine)

        sLine = "KG-CO2-NOT/M2 = " & Format(CDbl(KG_CO2_NOT_per_M2), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "BER = " & Format(CDbl(BER), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "TER = " & Format(CDbl(TER), "0.00")
        oWrite.WriteLine(sLine)
        ' The output key is "IF", while the property and XML name is strIF.
        sLine = "IF = " & Format(CDbl(strIF), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "RB = " & Format(CDbl(RB), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "MODULAR-TER-FACTOR = " & Format(CDbl(MODULAR_TER_FACTOR), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "KWH-PRIM-NOT/M2 = " & Format(CDbl(KWH_PRIM_NOT_per_M2), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "BPEC = " & Format(CDbl(BPEC), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "TPEC = " & Format(CDbl(TPEC), "0.00")
        oWrite.WriteLine(sLine)
        ' This line closes the CHECK1 block, so it must come after the last value.
        sLine = " .."
        oWrite.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' The unformatted strings are written under the field names, including strIF, so "0.0" stays
    ''' "0.0" here, not "0.00".
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("KG_CO2_NOT_per_M2", Me.KG_CO2_NOT_per_M2Field)
        node.Serialise("BER", Me.BERField)
        node.Serialise("TER", Me.TERField)
        node.Serialise("strIF", Me.strIFField)
        node.Serialise("RB", Me.RBField)
        node.Serialise("MODULAR_TER_FACTOR", Me.MODULAR_TER_FACTORField)
        node.Serialise("KWH_PRIM_NOT_per_M2", Me.KWH_PRIM_NOT_per_M2Field)
        node.Serialise("BPEC", Me.BPECField)
        node.Serialise("TPEC", Me.TPECField)
    End Sub

    ''' <summary>
    ''' The target must already exist and not be Nothing. No new instance is returned.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_CHECK1 As BRUKL_CHECK1)
        newBRUKL_CHECK1.KG_CO2_NOT_per_M2Field = Me.KG_CO2_NOT_per_M2Field
        newBRUKL_CHECK1.BERField = Me.BERField

        newBRUKL_CHECK1.TERField = Me.TERField
        newBRUKL_CHECK1.strIFField = Me.strIFField
        newBRUKL_CHECK1.RBField = Me.RBField
        newBRUKL_CHECK1.MODULAR_TER_FACTORField = Me.MODULAR_TER_FACTORField
        newBRUKL_CHECK1.KWH_PRIM_NOT_per_M2Field = Me.KWH_PRIM_NOT_per_M2Field

        newBRUKL_CHECK1.BPECField = Me.BPECField
        newBRUKL_CHECK1.TPECField = Me.TPECField


    End Sub

End Class
