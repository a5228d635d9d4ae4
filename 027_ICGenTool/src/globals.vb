' Holds one shared TasConverter, created on the first read of Converter unless a caller assigned
' one first; RunICGenTool takes the units system from it.
Option Strict Off
Option Explicit On

Imports System.Math
Imports TBD

Public Module globals

    Private converterField As TasConv.TasConverter
    Public Property Converter() As TasConv.TasConverter
        Get
            If converterField Is Nothing Then
                converterField = New tasconv.TasConverterClass()
            End If

            Return converterField
        End Get
        Set(ByVal value As TasConv.TasConverter)
            converterField = value
        End Set
    End Property

End Module
