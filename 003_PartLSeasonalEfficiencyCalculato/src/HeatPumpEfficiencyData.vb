' Collects HeatPumpData records and writes them into one CSV report: fixed introduction lines, the
' systems file path, then each record's rows. After writing, it tries to open the report. Callers
' fill HeatPumpDataCol before calling WriteFile and call ClearData to empty it.
Imports System.Collections.ObjectModel

Public Class HeatPumpEfficiencyData

    Property HeatPumpDataCol As Collection(Of HeatPumpData) = New Collection(Of HeatPumpData)

    Sub WriteFile(strPath As String, strCSVPath As String)

        Try
            Dim oWrite As System.IO.StreamWriter
            ' Opening the StreamWriter with only a path overwrites any existing file at
            ' strCSVPath.
            oWrite = New System.IO.StreamWriter(strCSVPath)
            Dim strLine As String = "This file contains the calculated Heat SSEEF and Cool SSEER values for Air Source and Water Source Heat Pumps."
            oWrite.WriteLine(strLine)

            strLine = "These efficiency values can be entered into the UK Building Regulation 2010 Studio to accurately model the imported manufacturer VRF systems."
            oWrite.WriteLine(strLine)

            strLine = "The Heat SSEEF and Cool SSEER values include indoor unit fan energy."
            oWrite.WriteLine(strLine)

            oWrite.WriteLine("")

            strLine = "Tas Systems File:, " & strPath
            oWrite.WriteLine(strLine)

            ' Two blank rows come before each record to keep the records apart.
            For Each beItem In HeatPumpDataCol

                oWrite.WriteLine("")
                oWrite.WriteLine("")

                beItem.WriteData(oWrite)
            Next

            oWrite.Close()
        Catch ex As Exception
            ' Any error while writing is shown in a message box, and the method still goes on to
            ' the open step.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

        If EDSL.Controls.FileAccess.TryOpenFile(strCSVPath) = True Then
            Try
                If System.IO.File.Exists(strCSVPath) Then
                    ' Process.Start opens the file with the application associated with its
                    ' extension; any failure here is ignored.
                    System.Diagnostics.Process.Start(strCSVPath)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Sub ClearData()
        HeatPumpDataCol.Clear()
    End Sub

End Class
