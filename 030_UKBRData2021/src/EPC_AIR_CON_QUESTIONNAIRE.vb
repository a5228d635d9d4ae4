' Holds the air-conditioning answers for an EPC, with defaults of not installed, the over-250 kW
' band, 0 exact kW and "don't know" for inspection. WriteComponent appends them to the generator
' input file as one named block, Clone copies them into another instance, and Serialise stores
' them through XmlWrapper.
Option Strict On
Option Explicit On

Imports TPDx2021

Public Class EPC_AIR_CON_QUESTIONNAIRE
    Implements IXmlSerialise

    Public Sub WriteComponent(ByVal oWrite As System.IO.StreamWriter)

        Dim aString As String = ""

        ' The block opens with a quoted name set to its type, e.g. "AIR_CON_QUESTIONNAIRE" =
        ' AIR-CON-QUESTIONNAIRE, followed by KEY = value lines.
        aString = Chr(34) & "AIR_CON_QUESTIONNAIRE" & Chr(34) & " = AIR-CON-QUESTIONNAIRE"
        oWrite.WriteLine(aString)


        aString = "AIR-CON-INSTALLED = " & Functions.AIR_CON_INSTALLEDToString((Me.AIR_CON_INSTALLED))
        oWrite.WriteLine(aString)

        aString = "AIR-CON-INSPECTION = " & Functions.AIR_CON_INSPECTIONToString((Me.AIR_CON_INSPECTION))
        oWrite.WriteLine(aString)

        ' Both the capacity band and the exact value are always written, whichever band is
        ' selected.
        aString = "AIR-CON-KW = " & Functions.AIR_CON_KWToString((Me.AIR_CON_KW))
        oWrite.WriteLine(aString)

        ' The invariant culture keeps the decimal point whatever the machine's regional settings.
        aString = "AIR-CON-KW-EXACT = " & Me.AIR_CON_KW_EXACT.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(aString)

        ' This line closes the block in the input file.
        aString = " .."
        oWrite.WriteLine(aString)
    End Sub
    Property AIR_CON_INSTALLED As epcAirConInstalled = epcAirConInstalled.NO

    Property AIR_CON_KW As epcAirConKw = epcAirConKw.GREATER_THAN_250KW

    Property AIR_CON_KW_EXACT As Double = 0 ' for the greater than 250KW option so we can calculate emissions factor

    Property AIR_CON_INSPECTION As epcAirConInspection = epcAirConInspection.DONT_KNOW

    ''' <summary>
    ''' Sets the same defaults as the property initialisers.
    ''' </summary>
    Sub New()
        Me.AIR_CON_INSTALLED = epcAirConInstalled.NO
        Me.AIR_CON_KW = epcAirConKw.GREATER_THAN_250KW
        Me.AIR_CON_KW_EXACT = 0
        Me.AIR_CON_INSPECTION = epcAirConInspection.DONT_KNOW
    End Sub

    ''' <summary>
    ''' Copies the four answers into an existing instance instead of creating a new one.
    ''' </summary>
    Public Sub Clone(ByVal newEPC_AIR_CON_QUESTIONNAIRE As EPC_AIR_CON_QUESTIONNAIRE)

        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = Me.AIR_CON_INSTALLED
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_KW = Me.AIR_CON_KW
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT = Me.AIR_CON_KW_EXACT
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION = Me.AIR_CON_INSPECTION

    End Sub

    ''' <summary>
    ''' The three enums go through SerialiseEnum, and the exact kW value goes through the plain
    ''' Serialise overload.
    ''' </summary>
    Public Sub Serialise(Node As XmlWrapper) Implements IXmlSerialise.Serialise
        Node.SerialiseEnum("AIR_CON_INSTALLED", AIR_CON_INSTALLED)
        Node.SerialiseEnum("AIR_CON_KW", AIR_CON_KW)
        Node.Serialise("AIR_CON_KW_EXACT", AIR_CON_KW_EXACT)
        Node.SerialiseEnum("AIR_CON_INSPECTION", AIR_CON_INSPECTION)
    End Sub
End Class
