' Stand-in for the host's TPD type library: the interface of Controller (members as the callers use them).
Public Interface IController
    Inherits ITPDComponent

    Sub AddDayType(dayType As Object)
    Sub SetPosition(x As Integer, y As Integer)
    Property SensorArc1 As SensorArc
    Property SensorArc2 As SensorArc
    Function AddChainArc(controller As Object) As ControlArc
    Function AddControlArc(component As Object) As ControlArc
    Function AddSensorArc(connection As Object) As SensorArc
    Function AddSensorArcToComponent(component As Object, port As Integer) As SensorArc
    Property ControlType As tpdControlType
    Property SensorType As tpdSensorType
    Property Setpoint As Double
    Property Band As Double
    Property Gradient As Double
    Property Min As Double
    Property Max As Double
End Interface
