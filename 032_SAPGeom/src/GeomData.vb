' Plain records that hold the input and calculated values for roof and floor elements. They carry
' descriptions, construction, U-value and kappa, sheltering and area. They have no behaviour, so
' whatever fills them must keep related fields consistent.
Imports System.Xml.Serialization

''' <summary>
''' Gross Area, OpeningsArea and NettArea are stored separately, and nothing here derives NettArea
''' from the other two.
''' </summary>
Public Class DesignSAPRoofRec
    Public Property Description As String
    Public Property Type As Integer
    Public Property StoreyIndex As Integer
    Public Property Construction As String
    Public Property Uvalue As Single
    Public Property UValueCalculationID As Integer
    Public Property UValueCalculated As Single
    Public Property KappaCalculated As Single
    Public Property ShelterFactor As Integer
    Public Property ShelterCode As String
    Public Property Kappa As Integer
    Public Property AreaCalculationType As String
    Public Property Area As Single
    Public Property OpeningsArea As Single
    Public Property NettArea As Single
End Class

''' <summary>
''' Unlike the roof record, floors carry no openings or net area and add the TimberFloorSealed flag.
''' </summary>
Public Class DesignSAPFloorRec
    Public Property Description As String
    Public Property Type As Integer
    Public Property Construction As String
    Public Property Uvalue As Single
    Public Property UValueCalculationID As Integer
    Public Property UValueCalculated As Single
    Public Property KappaCalculated As Single
    Public Property ShelterFactor As Integer
    Public Property ShelterCode As String
    ''' <summary>
    ''' Kappa is an Integer input, while KappaCalculated above is a Single.
    ''' </summary>
    Public Property Kappa As Integer
    Public Property Area As Single
    Public Property StoreyIndex As Integer
    Public Property TimberFloorSealed As Boolean
End Class
