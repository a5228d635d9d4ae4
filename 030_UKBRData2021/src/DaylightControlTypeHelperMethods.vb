''' <summary>
''' Gives each DaylightControlType a long and a short display label, which
''' DaylightControlTypeFromString in APDTypeHelperMethods compares case-insensitively to parse text
''' back.
''' </summary>
Public Module DaylightControlTypeHelperMethods

    ''' <summary>
    ''' This text and ToShortString's text are what DaylightControlTypeFromString matches, so
    ''' changing them changes what parses. Any other value returns "".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(ByVal value As DaylightControlType) As String
        Dim result As String = ""

        Select Case value
            Case DaylightControlType.None
                result = "No Daylight Control"

            Case DaylightControlType.Manual
                result = "Manual Daylight Control"

            Case DaylightControlType.PhotocellOnOff
                result = "Photocell Control On/Off"

            Case DaylightControlType.PhotocellDimming
                result = "Photocell Control Dimming"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Short labels for the same four values; with no Case Else, any other value returns "". They
    ''' must differ from all full labels, since the parser accepts either form.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToShortString(ByVal value As DaylightControlType) As String
        Dim result As String = ""

        Select Case value
            Case DaylightControlType.Manual
                result = "Man"

            Case DaylightControlType.None
                result = "None"

            Case DaylightControlType.PhotocellDimming
                result = "PCDim"

            Case DaylightControlType.PhotocellOnOff
                ' The slash is part of the label, so "pcon/off" parses but "pconoff" does not.
                result = "PCOn/Off"
        End Select

        Return result
    End Function


End Module
