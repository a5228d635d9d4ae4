''' <summary>
''' Maps each BuildingType value to a display label, called as an extension method on the value.
''' </summary>
Public Module BuildingTypeHelperMethods


    ''' <summary>
    ''' One display label per building type. Any other value returns "".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(ByVal value As BuildingType) As String
        ' Every branch, Case Else included, overwrites this starting value.
        Dim result As String = ""

        Select Case value
            Case BuildingType.A1A2
                result = "A1/A2 Retail and Financial/Professional services"

            Case BuildingType.A3A4A5
                result = "A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways"

            Case BuildingType.B1
                result = "B1 Offices and Workshop businesses"

            Case BuildingType.B2B7
                result = "B2 to B7 General Industrial and Special Industrial Groups"

            Case BuildingType.B8
                result = "B8 Storage or Distribution"

            Case BuildingType.C1
                result = "C1 Hotels"

            ' The C2 labels, like the D1 and Others labels below, share a common lead-in and
            ' differ only after the dash.
            Case BuildingType.C2Hosp
                result = "C2 Residential Institutions - Hospitals and Care Homes"

            Case BuildingType.C2Res
                result = "C2 Residential Institutions - Residential schools"

            Case BuildingType.C2Uni
                result = "C2 Residential Institutions - Universities and colleges"

            Case BuildingType.C2A
                result = "C2A Secure Residential Institutions"

            ' This label has no use-class prefix, unlike the others.
            Case BuildingType.Rs
                result = "Residential spaces"

            Case BuildingType.D1Com
                result = "D1 Non-residential Institutions - Community/Day Centre"

            Case BuildingType.D1Lib
                result = "D1 Non-residential Institutions - Libraries Museums and Galleries"

            Case BuildingType.D1Edu
                result = "D1 Non-residential Institutions - Education"

            Case BuildingType.D1Prim
                result = "D1 Non-residential Institutions - Primary Health Care Building"

            Case BuildingType.D1Crown
                result = "D1 Non-residential Institutions - Crown and County Courts"

            Case BuildingType.D2
                result = "D2 General Assembly and Leisure plus Night Clubs and Theatres"

            ' Labels under Others carry no use-class code and start with the word Others instead.
            Case BuildingType.OtherPass
                result = "Others - Passenger terminals"

            Case BuildingType.OtherEmerg
                result = "Others - Emergency services"

            Case BuildingType.OtherTel
                ' The marker in brackets is part of the label, so it shows wherever the label is
                ' shown.
                result = "Others - Telephone exchanges (NO LONGER IN USE)"

            Case BuildingType.OtherMisc
                result = "Others - Miscellaneous 24hr activities"

            Case BuildingType.OtherCar
                result = "Others - Car Parks 24 hrs"

            Case BuildingType.OtherStand
                result = "Others - Stand alone utility block"

            ' Catches any BuildingType value without a branch above, such as an integer cast to
            ' the enum that names no member.
            Case Else
                result = ""
        End Select
        Return result
    End Function


End Module
