''' <summary>
''' Holds CHECK 2 data for SBEM and the HVAC Guide
''' </summary>
''' <remarks></remarks>
Public Class BRUKL_CHECK2_DHW
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Only HVACGUIDE_DHW is set explicitly; the other fields keep their defaults of 0, False and
    ''' Nothing, and a Nothing strName is written by WriteCheck as an empty quoted name.
    ''' </summary>
    Public Sub New()
        HVACGUIDE_DHWField = 0
    End Sub

    ''' <summary>
    ''' Copies all six properties into an instance the caller has already created, rather than
    ''' returning a new one, so that instance's existing values are overwritten.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_CHECK2_DHW As BRUKL_CHECK2_DHW)
        newBRUKL_CHECK2_DHW.HVACGUIDE_DHW = HVACGUIDE_DHW
        newBRUKL_CHECK2_DHW.DHW_ACT_EFF = DHW_ACT_EFF
        newBRUKL_CHECK2_DHW.DHW_MIN_EFF = DHW_MIN_EFF
        newBRUKL_CHECK2_DHW.STORE_LOSS_DAY = STORE_LOSS_DAY
        newBRUKL_CHECK2_DHW.bRemove = bRemove
        newBRUKL_CHECK2_DHW.strName = strName
    End Sub

    ''' <summary>
    ''' Copied by Clone and stored by Serialise, but WriteCheck never writes it.
    ''' </summary>
    Private bRemoveField As Boolean

    Public Property bRemove() As Boolean
        Get
            Return Me.bRemoveField
        End Get
        Set(ByVal value As Boolean)
            Me.bRemoveField = value
        End Set
    End Property

    Private strNameField As String

    Public Property strName() As String
        Get
            Return Me.strNameField
        End Get
        Set(ByVal value As String)
            Me.strNameField = value
        End Set
    End Property


    Private HVACGUIDE_DHWField As Integer
    Public Property HVACGUIDE_DHW() As Integer
        Get
            Return Me.HVACGUIDE_DHWField
        End Get
        Set(ByVal value As Integer)
            Me.HVACGUIDE_DHWField = value
        End Set
    End Property

    Private DHW_ACT_EFFField As Single
    Public Property DHW_ACT_EFF() As Single
        Get
            Return Me.DHW_ACT_EFFField
        End Get
        Set(ByVal value As Single)
            Me.DHW_ACT_EFFField = value
        End Set
    End Property

    ''' <summary>
    ''' Copied by Clone and stored by Serialise, but WriteCheck never writes it.
    ''' </summary>
    Private DHW_MIN_EFFField As Single
    Public Property DHW_MIN_EFF() As Single
        Get
            Return Me.DHW_MIN_EFFField
        End Get
        Set(ByVal value As Single)
            Me.DHW_MIN_EFFField = value
        End Set
    End Property

    Private STORE_LOSS_DAYField As Single
    Public Property STORE_LOSS_DAY() As Single
        Get
            Return Me.STORE_LOSS_DAYField
        End Get
        Set(ByVal value As Single)
            Me.STORE_LOSS_DAYField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one block of key = value lines, headed by the quoted name and closed by the " .."
    ''' line; the caller owns the writer and must flush or close it.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)

        Dim s As String = ""

        s = """" & strName & """ = CHECK2-DHW"
        oWrite.WriteLine(s)
        s = "HVACGUIDE-DHW = " & HVACGUIDE_DHW
        oWrite.WriteLine(s)
        ' Any negative efficiency is written as -6666; otherwise the value is rounded to two
        ' decimals, so 0.856 is written as 0.86.
        If (DHW_ACT_EFF >= 0) Then
            s = "DHW-ACT-EFF = " & Format(DHW_ACT_EFF, "0.00")
        Else
            s = "DHW-ACT-EFF = -6666"
        End If
        oWrite.WriteLine(s)
        ' Negative losses are written as 0 rather than as a marker, and 1.234 is written as 1.23.
        If (STORE_LOSS_DAY >= 0) Then
            s = "STORE-LOSS-DAY = " & Format(STORE_LOSS_DAY, "0.00")
        Else
            s = "STORE-LOSS-DAY = 0"
        End If
        oWrite.WriteLine(s)
        s = " .."
        oWrite.WriteLine(s)
    End Sub
#Region "IXmlSerialise Members"

    ''' <summary>
    ''' Stores every field, including the ones WriteCheck omits, each under its property's name.
    ''' </summary>
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("HVACGUIDE_DHW", Me.HVACGUIDE_DHWField)
        node.Serialise("DHW_ACT_EFF", Me.DHW_ACT_EFFField)
        node.Serialise("DHW_MIN_EFF", Me.DHW_MIN_EFFField)
        node.Serialise("STORE_LOSS_DAY", Me.STORE_LOSS_DAYField)
        node.Serialise("bRemove", Me.bRemoveField)
        node.Serialise("strName", Me.strNameField)
    End Sub

#End Region
End Class
