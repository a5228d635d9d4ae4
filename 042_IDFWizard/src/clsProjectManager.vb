' Ties one conversion run together: the TBD document, the IDF data, the options and the file
' paths. Options must be assigned before Import or Export is called. Those methods record the
' paths and then hand this object to ImportIDFtoTas or ExportTBDtoIDF.
Imports EDSL.Controls

Public Class clsProjectManager
    Public TBD As TBD.TBDDocument
    Public IDF As clsIDFData
    Public Options As clsOptions
    Public IDFPath As String
    Public TBDPath As String
    Public Tas3DPath As String
    Public useTBD As Boolean = False
    Public useTas3D As Boolean = False
    Public GUID3D As String


    ''' <summary>
    ''' Returns an instance of clsProjectManager.
    ''' </summary>
    ''' <param name="t">TBD document.</param>
    ''' <param name="i">IDF data.</param>
    Public Sub New(ByVal t As TBD.TBDDocument, ByVal i As clsIDFData)
        TBD = t
        IDF = i


    End Sub

    ''' <summary>
    ''' A TBD document is created only when withTBD is True, and through Retry.RetryAction.
    ''' Otherwise TBD stays Nothing, while IDF is always a new clsIDFData.
    ''' </summary>
    Public Sub New(withTas3D As Boolean, withTBD As Boolean)

        useTas3D = withTas3D
        useTBD = withTBD
        TBD = Nothing

        If withTBD Then

            Retry.RetryAction(
                Sub()
                    Me.TBD = New TBD.TBDDocument
                End Sub,
                5,
                100
            )

        End If

        IDF = New clsIDFData

    End Sub

    Public Sub [Import](pathIDF As String, pathTBD As String, path3D As String, theWeatherYear As GALDAVIA.WeatherYear)

        IDFPath = pathIDF
        TBDPath = pathTBD
        Tas3DPath = path3D

        ' If Options is Nothing, ErrorOhHeck is called with code 0158 ahead of ImportIDFtoTas.
        If Options Is Nothing Then ErrorOhHeck(Me, "0158")
        ImportIDFtoTas(Me, theWeatherYear)

    End Sub

    Public Sub [Export](pathTBD As String, pathIDF As String)

        IDFPath = pathIDF
        TBDPath = pathTBD

        ' Here the missing-Options code is 0159, reported through ErrorOhHeckExport.
        If Options Is Nothing Then ErrorOhHeckExport(Me, "0159")
        ExportTBDtoIDF(Me)

    End Sub

End Class
