''' <summary>
''' Ignores the constructor text: Description always joins three fixed resource strings, with a
''' blank line after the first and a single line break after the second.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class OptimiserDescriptionAttribute
    Inherits ComponentModel.DescriptionAttribute

    Sub New(str As String)
        MyBase.New(str)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get

            Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

            Return rm.GetString("STR_DefinesHowTheMixingBoxWillOperate") & ControlChars.NewLine & ControlChars.NewLine & rm.GetString("STR_FreshAirOnlyTheFreshAirRateEtc") & ControlChars.NewLine & rm.GetString("STR_OptimiserFreshAirAndRecirculatedEtc")

        End Get
    End Property

End Class
