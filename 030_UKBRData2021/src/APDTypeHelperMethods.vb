''' <summary>
''' Converts APDType values to and from display text and maps each value to a numeric coefficient.
''' ToFullString and ToShortString hold the long and short label for each value. APDTypeFromString
''' lower-cases its input and compares it with both labels of every value, so those labels alone
''' decide what parses. DaylightControlTypeFromString does the same against the labels in
''' DaylightControlTypeHelperMethods. When no label matches, a parser throws one of the two
''' module-private exception types, while GetAPDCoefficient works apart from the text functions.
''' </summary>
Public Module APDTypeHelperMethods

    ''' <summary>
    ''' These types are private, so callers outside this module can only catch them as Exception.
    ''' </summary>
    <Serializable>
    Private Class InvalidAPDTypeException
        Inherits Exception

        ''' <summary>
        ''' Leaves the message to the base Exception default.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Rebuilds the exception from serialized data, pairing with the Serializable attribute
        ''' above.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as InvalidAPDTypeException; within this module it is thrown by
    ''' DaylightControlTypeFromString when the text matches no label.
    ''' </summary>
    <Serializable>
    Private Class InvalidDaylightControlTypeException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' The text for each value here, and in ToShortString, is what APDTypeFromString matches on.
    ''' Changing either changes which strings parse. A value not listed returns "".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(ByVal value As APDType) As String
        ' With no Case Else, this starting value is what an unlisted value returns.
        Dim result As String = ""

        Select Case value
            Case APDType.ManualOnOff
                result = "Manual On/ Manual Off"

            Case APDType.ManualOnOff_WithAutoSweepingExtinctionSignal
                result = "Manual On/ Manual Off with additional automatic sweeping extinction signal"

            Case APDType.ManualOn_AutoOff
                result = "Manual On / Auto Off"

            Case APDType.ManualOn_Dimmed
                result = "Manual On / Dimmed"

            Case APDType.AutoOn_AutoOff
                result = "Auto On / Auto Off"

            Case APDType.AutoOn_Dimmed
                result = "Auto On / Dimmed"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Matches the full or short text, ignoring case, and throws when nothing matches. A new
    ''' APDType needs a branch here and text in both string functions, or its text will not parse. A
    ''' null text throws on ToLower.
    ''' </summary>
    Public Function APDTypeFromString(ByVal text As String) As APDType
        Dim result As APDType
        ' Both sides are lower-cased with the current culture's rules, which makes the comparison
        ' case-insensitive; the original text is kept for the error message.
        Dim lowerCaseText As String = text.ToLower()
        ' Each value's full and short label are checked together, and because all twelve labels
        ' differ, branch order does not change the result. Example: "aon/dim" fails this branch
        ' and matches the short label of AutoOn_Dimmed on the next one.
        If lowerCaseText = ToFullString(APDType.AutoOn_AutoOff).ToLower() OrElse lowerCaseText = ToShortString(APDType.AutoOn_AutoOff).ToLower() Then
            result = APDType.AutoOn_AutoOff
        ElseIf lowerCaseText = ToFullString(APDType.AutoOn_Dimmed).ToLower() OrElse lowerCaseText = ToShortString(APDType.AutoOn_Dimmed).ToLower() Then
            result = APDType.AutoOn_Dimmed
        ElseIf lowerCaseText = ToFullString(APDType.ManualOnOff).ToLower() OrElse lowerCaseText = ToShortString(APDType.ManualOnOff).ToLower() Then
            result = APDType.ManualOnOff
        ElseIf lowerCaseText = ToFullString(APDType.ManualOnOff_WithAutoSweepingExtinctionSignal).ToLower() OrElse lowerCaseText = ToShortString(APDType.ManualOnOff_WithAutoSweepingExtinctionSignal).ToLower() Then
            result = APDType.ManualOnOff_WithAutoSweepingExtinctionSignal
        ElseIf lowerCaseText = ToFullString(APDType.ManualOn_AutoOff).ToLower() OrElse lowerCaseText = ToShortString(APDType.ManualOn_AutoOff).ToLower() Then
            result = APDType.ManualOn_AutoOff
        ElseIf lowerCaseText = ToFullString(APDType.ManualOn_Dimmed).ToLower() OrElse lowerCaseText = ToShortString(APDType.ManualOn_Dimmed).ToLower() Then
            result = APDType.ManualOn_Dimmed
        Else
            ' The message quotes the caller's text as given, not the lower-cased copy.
            Throw New InvalidAPDTypeException(String.Format("{0} is not a type of Automatic Presence Detection, so has not been set.", text))
        End If
        Return result
    End Function

    ''' <summary>
    ''' The calls are qualified because this module has its own ToFullString and ToShortString for
    ''' APDType. Unmatched text throws.
    ''' </summary>
    Public Function DaylightControlTypeFromString(ByVal text As String) As DaylightControlType
        Dim result As DaylightControlType
        ' A null text throws here on ToLower before any branch runs. Example: "PCDIM" becomes
        ' "pcdim", misses Manual ("man") and None ("none"), and matches the short label of
        ' PhotocellDimming.
        Dim lowerCaseText As String = text.ToLower()
        If lowerCaseText = DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.Manual).ToLower() OrElse lowerCaseText = DaylightControlTypeHelperMethods.ToShortString(DaylightControlType.Manual).ToLower() Then
            result = DaylightControlType.Manual
        ElseIf lowerCaseText = DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.None).ToLower() OrElse lowerCaseText = DaylightControlTypeHelperMethods.ToShortString(DaylightControlType.None).ToLower() Then
            result = DaylightControlType.None
        ElseIf lowerCaseText = DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.PhotocellDimming).ToLower() OrElse lowerCaseText = DaylightControlTypeHelperMethods.ToShortString(DaylightControlType.PhotocellDimming).ToLower() Then
            result = DaylightControlType.PhotocellDimming
        ElseIf lowerCaseText = DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.PhotocellOnOff).ToLower() OrElse lowerCaseText = DaylightControlTypeHelperMethods.ToShortString(DaylightControlType.PhotocellOnOff).ToLower() Then
            result = DaylightControlType.PhotocellOnOff
        Else
            Throw New InvalidDaylightControlTypeException(String.Format("{0} is not a type of Daylight Control, so has not been set.", text))
        End If
        Return result
    End Function

    ''' <summary>
    ''' A value not listed returns "".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToShortString(ByVal value As APDType) As String
        ' Short labels must also differ from every full label, since APDTypeFromString accepts
        ' either form in the same branch.
        Dim result As String = ""

        Select Case value
            Case APDType.AutoOn_AutoOff
                result = "AOn/AOff"

            Case APDType.AutoOn_Dimmed
                result = "AOn/Dim"

            Case APDType.ManualOn_AutoOff
                result = "MOn/AOff"

            Case APDType.ManualOn_Dimmed
                result = "MOn/Dim"

            Case APDType.ManualOnOff
                result = "MOn/MOff"

            Case APDType.ManualOnOff_WithAutoSweepingExtinctionSignal
                ' The " + ASES" suffix, spaces included, is part of what must be typed to parse
                ' this value.
                result = "MOn/MOff + ASES"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' A value not listed leaves the result at its default of 0 rather than throwing.
    ''' </summary>
    Public Function GetAPDCoefficient(ByVal value As APDType) As Double
        Dim result As Double

        ' Values run from 1 for ManualOnOff down to 0.82 for ManualOn_AutoOff; a comma list gives
        ' two APD types one coefficient.
        Select Case value
            Case APDType.ManualOnOff
                result = CDbl(1)

            ' Example: AutoOn_Dimmed lands here and returns 0.95, the same as the sweeping-signal
            ' type.
            Case APDType.ManualOnOff_WithAutoSweepingExtinctionSignal, APDType.AutoOn_Dimmed
                result = 0.95

            Case APDType.ManualOn_Dimmed, APDType.AutoOn_AutoOff
                result = 0.9

            Case APDType.ManualOn_AutoOff
                result = 0.82
        End Select
        Return result
    End Function


End Module
