' Stand-in for the host's TPD type library: members common to every component of a systems document.
Public Interface ITPDComponent
    Property Name As String
    Property Description As String
    Property GUID As String
    Function GetResultsData(period As tpdResultsPeriod, combiner As tpdCombinerType, series As Integer, startPeriod As Integer, endPeriod As Integer) As Object
    Function GetInputPortCount() As Integer
    Function GetOutputPortCount() As Integer
    Function GetInputDuctCount(port As Integer) As Integer
    Function GetOutputDuctCount(port As Integer) As Integer
    Function GetInputDuct(port As Integer, index As Integer) As Duct
    Function GetOutputDuct(port As Integer, index As Integer) As Duct
    Function GetInputPipeCount(port As Integer) As Integer
    Function GetOutputPipeCount(port As Integer) As Integer
    Function GetInputPipe(port As Integer, index As Integer) As Pipe
    Function GetOutputPipe(port As Integer, index As Integer) As Pipe
End Interface
