Imports TAS3D

Namespace LocalCBDM
''' <summary>
''' Constains parameters and results for the local simulations
''' </summary>
Public Class LocalSimulatorArgs
    Public SourceT3D As T3DDocument = Nothing
    Public ReadOnly Property SimulateHourUpperLimit() As Integer
        Get
            ' Rounds EndHour up to the next whole hour and returns its hour part, e.g. 16:20 gives
            ' 17. An EndHour past 23:00 rounds to a full day, which gives 24.
            Return CInt(TimeSpan.FromMinutes(60 * System.Math.Ceiling(EndHour.TotalMinutes / 60)).TotalHours)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to one thread per logical processor.
    ''' </summary>
    Public MaximumThreads As Integer = Environment.ProcessorCount
    ''' <summary>
    ''' Array with days to sample, overview matrix is saved as <code>Day#</code> and <code>Hour#</code> column.
    ''' </summary>
    Public SampleDays() As Integer = {356, 22, 52, 82, 112, 142, 172}
    ''' <summary>
    ''' Starting hour to sample, overview matrix is saved as <code>Day#</code> and <code>Hour#</code> column.
    ''' </summary>
    Public StartHour As TimeSpan
    ''' <summary>
    ''' Last hour to sample, overview matrix is saved as <code>Day#</code> and <code>Hour#</code> column.
    ''' </summary>
    Public EndHour As TimeSpan
    ''' <summary>
    ''' Defines the zones to calculate CBDM results on. Other zones will be used to calculation complex daylight factors but will not be included in the CBDM results.
    ''' </summary>
    Public IncludedZoneGuids As List(Of Guid)
    ''' <summary>
    ''' Defines what sort of CBDM Calculation should be run 
    ''' </summary>
    Public CBDMCalculationType As CBDMCalcType = CBDMCalcType.PrioritySchool

End Class
End Namespace
