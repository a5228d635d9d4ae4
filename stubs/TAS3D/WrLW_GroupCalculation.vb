' Stand-in for the host's TAS3D 3D model library: a named group of stored daylight calculations with keywords.
Public Class WrLW_GroupCalculation
    Implements ILW_GroupCalculation

    Private ReadOnly keywords As New Dictionary(Of String, String)
    Public ReadOnly Calculations As New List(Of ILW_Calculation)

    Public Property name As String = "" Implements ILW_GroupCalculation.name

    ''' <summary>The keyword's text, or "" when it is not set.</summary>
    Public Function GetKeyword(key As String) As String Implements ILW_GroupCalculation.GetKeyword
        Dim value As String = Nothing
        Return If(keywords.TryGetValue(key, value), value, "")
    End Function

    Public Sub SetKeyword(key As String, value As Object) Implements ILW_GroupCalculation.SetKeyword
        keywords(key) = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Sub

    Public Sub AddToGroup(calculation As ILW_Calculation) Implements ILW_GroupCalculation.AddToGroup
        Calculations.Add(calculation)
    End Sub

    ''' <summary>The group is kept by its document; True.</summary>
    Public Function Save() As Boolean Implements ILW_GroupCalculation.Save
        Return True
    End Function
End Class
