''' <summary>
''' Turns an EPCAnalysis value into a label that matches its member name.
''' </summary>
Public Module EPCAnalysisHelperMethods


    ''' <summary>
    ''' Case Else sets "" so the result is always assigned.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(ByVal value As EPCAnalysis) As String
        Dim result As String

        ' Each label spells its member name exactly; for example, EPCAnalysis.Typical gives
        ' "Typical".
        Select Case value
            Case EPCAnalysis.Actual
                result = "Actual"

            Case EPCAnalysis.Notional
                result = "Notional"

            Case EPCAnalysis.Reference
                result = "Reference"

            Case EPCAnalysis.Typical
                result = "Typical"

            Case EPCAnalysis.Prescriptive
                result = "Prescriptive"

            Case Else
                result = ""
        End Select

        Return result
    End Function

End Module
