''' <summary>
''' Contains Results
''' </summary>
''' <remarks>Result Annual values are STORED IN KWH NOT THE BASE UNIT</remarks>
Public Class ResultContainer
    Private objField As Object

    Private resultTypeField As ResultCategoryType

    Private fuelSourceField As FuelSource

    Private valuesField As Single()

    Private bruklHVACMonitoringField As Boolean
    ''' <summary>
    ''' Default constructor of results
    ''' </summary>
    ''' <param name="obj">The object the results belong to</param>
    ''' <param name="type">The result type</param>
    ''' <param name="src">The FuelSource used in the results</param>
    ''' <param name="vals">An array of 8760 values</param>
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, vals As System.Array)
        ' Takes an array indexed 1 to 8760, as read from the document, and repacks it to 0 to
        ' 8759.
        objField = obj
        fuelSourceField = src
        resultTypeField = type

        'store the results
        Dim f As Single
        ' There is always exactly 8760 slots. A shorter input array fails when indexed.
        Dim b As Single() = New Single(8759) {}
        For i As Integer = 1 To 8760
            'copy the raw values to our buffer
            f = CSng(vals(i))

            'check for nans (ignore them)
            If Single.IsNaN(f) Then f = 0
            ' NaN hours count as 0, so they do not poison GetAnnualValue.
            b(i - 1) = f
        Next

        'store results
        valuesField = b
    End Sub

    ''' <summary>
    ''' Constructor for FEE models. Values are taken to be in SI units
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="type"></param>
    ''' <param name="src"></param>
    ''' <param name="vals"></param>
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, vals As Single())
        objField = obj
        fuelSourceField = src
        resultTypeField = type
        ' The caller's array is stored as given, without NaN cleaning. GetAnnualValue needs at
        ' least 8760 entries.
        valuesField = vals
    End Sub

    ''' <summary>
    ''' Constructor for THUNDERHEAD(UKBR HVAC Results)
    ''' Here the values are stored in the Thunderhead unit (May or may not be same as SI unit) and the proportions are expected to be in per user configured time unit
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="type"></param>
    ''' <param name="src"></param>
    ''' <param name="vals"></param>
    ''' <param name="prop">Proportion of results expressed as % </param>
    Public Sub New(obj As Object, type As ResultCategoryType, src As FuelSource, ByVal vals As Single(), ByVal prop As Single())
        objField = obj
        fuelSourceField = src
        resultTypeField = type

        ' NOTE: Here prop represents % (e.g. 30, 40, 30 for three heating FuelUses and there vals are expressed in KWh
        For i As Integer = 0 To 8759
            ' This scales the caller's array in place, for example 10 x 30 / 100 = 3. Both arrays need
            ' at least 8760 entries.
            vals(i) *= prop(i) / 100.0F
        Next

        'store results
        valuesField = vals
    End Sub

    Public Property BRUKL_HVACMonitoring() As Boolean
        Get
            Return Me.bruklHVACMonitoringField
        End Get
        Set(ByVal value As Boolean)
            Me.bruklHVACMonitoringField = value
        End Set
    End Property

    Public Property Obj As Object
        Set(value As Object)
            Me.objField = value
        End Set
        Get
            Return Me.objField
        End Get
    End Property

    Public Property Type As ResultCategoryType
        Set(value As ResultCategoryType)
            Me.resultTypeField = value
        End Set
        Get
            Return Me.resultTypeField
        End Get
    End Property

    Public Property FuelSource As FuelSource
        Set(value As FuelSource)
            Me.fuelSourceField = value
        End Set
        Get
            Return Me.fuelSourceField
        End Get
    End Property

    Public Property Values As Single()
        Set(value As Single())
            Me.valuesField = value
        End Set
        Get
            Return Me.valuesField
        End Get
    End Property

    ''' <summary>
    ''' Sums the 8760 hourly values. It fails if Values is shorter or Nothing.
    ''' </summary>
    Public Function GetAnnualValue() As Single
        Dim f As Single = 0
        For j As Integer = 0 To 8759
            f += valuesField(j)
        Next
        Return f
    End Function


End Class
