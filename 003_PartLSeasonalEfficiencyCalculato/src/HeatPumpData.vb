''' <summary>
''' Holds one heat pump's identity and its annual heating and cooling energy totals, with the
''' derived Heat SSEEF and Cool SSEER values. It writes them as label and value rows of a CSV report
''' through a StreamWriter that the caller supplies.
''' </summary>
Public Class HeatPumpData
    Property Name As String = ""
    Property Type As String = ""
    Property ManufacturerName As String = ""
    Property ProductName As String = ""
    Property RefrigerantCircuitName As String = ""
    Property HeatingDemand As Single = 0
    Property HeatingConsumption As Single = 0
    Property CoolingDemand As Single = 0
    Property CoolingConsumption As Single = 0

    Property HeatSSEEF As Single = 0
    Property CoolSSEER As Single = 0

    ''' <summary>
    ''' Resets the fields to empty or zero so the object can be filled again; ManufacturerName and
    ''' ProductName are not reset and keep their earlier values.
    ''' </summary>
    Sub Initialize()
        Name = ""
        Type = ""
        RefrigerantCircuitName = ""
        HeatingDemand = 0
        HeatingConsumption = 0
        CoolingDemand = 0
        CoolingConsumption = 0

        HeatSSEEF = 0
        CoolSSEER = 0
    End Sub

    ''' <summary>
    ''' Each row has the form "label, value", which gives two CSV columns; the caller opens and
    ''' closes the writer.
    ''' </summary>
    Sub WriteData(oWrite As System.IO.StreamWriter)
        Dim strLine As String = ""

        strLine = "Heat Pump Name, " & Name
        oWrite.WriteLine(strLine)

        strLine = "Heat Pump Type, " & Type
        oWrite.WriteLine(strLine)

        strLine = "Manufacturer, " & ManufacturerName
        oWrite.WriteLine(strLine)

        strLine = "Product Name, " & ProductName
        oWrite.WriteLine(strLine)

        ' Blank rows split the record into identity, heating and cooling blocks.
        oWrite.WriteLine("")

        ' Single values are converted to text using the invariant culture's number format.
        strLine = "Heating Demand (kWh), " & HeatingDemand.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        ' With the invariant format the decimal mark is always a dot, so 1234.5 is written as
        ' "1234.5", not "1234,5", whose comma would split the value across two columns.
        strLine = "Heating Consumption (kWh), " & HeatingConsumption.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        strLine = "Heat SSEEF, " & HeatSSEEF.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        oWrite.WriteLine("")

        strLine = "Cooling Demand (kWh), " & CoolingDemand.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        strLine = "Cooling Consumption (kWh), " & CoolingConsumption.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        strLine = "Cool SSEER, " & CoolSSEER.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)
    End Sub
End Class
