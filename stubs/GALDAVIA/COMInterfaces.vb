' Stand-in for the host's GALDAVIA weather library: the day and year interfaces (moved from 001_WeatherUtility).
Imports WeatherUtility
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Global.GALDAVIA
''' <summary>
''' Calls bind by DispId at run time, so a wrong number fails only when called.
''' </summary>
<ComImport>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
<Guid("A47A3DC7-91FA-418B-A738-4359D980785A")>
Public Interface IWeatherDay

    ''' <summary>
    ''' Default property, so indexing a day directly, as day(hour), reads or writes global
    ''' radiation.
    ''' </summary>
    <DispId(1)> Default Property globalRadiation(hour As Integer) As Single
    <DispId(2)> Property diffuseRadiation(hour As Integer) As Single
    <DispId(3)> Property cloudCover(hour As Integer) As Single
    <DispId(4)> Property dryBulb(hour As Integer) As Single
    <DispId(5)> Property humidity(hour As Integer) As Single
    <DispId(6)> Property windSpeed(hour As Integer) As Single
    <DispId(7)> Property windDirection(hour As Integer) As Single

End Interface

''' <summary>
''' Bound through IDispatch by DispId, so declaration order need not follow the numbers, but each
''' DispId must match the component's.
''' </summary>
<ComImport>
<Guid("79ECC724-EB49-4812-8D52-7FF8AA99B54E")>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface IWeatherYear

    <DispId(7)> Property name As String
    <DispId(8)> Property description As String
    <DispId(1)> Property latitude As Single
    <DispId(2)> Property longitude As Single
    <DispId(3)> Property timeZone As Single
    <DispId(4)> Property year As Integer
    <DispId(5)> Property groundTemperature As Single
    <DispId(6)> Property altitude As Single


    <MethodImpl(MethodImplOptions.PreserveSig)>
    <DispId(9)>
    Function weatherDays(day As Integer) As <MarshalAs(UnmanagedType.Interface)> WeatherDay

End Interface

End Namespace
