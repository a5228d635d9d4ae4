Imports System.IO

Partial Public Class Project

    ''' <summary>
    ''' True once something has changed that the file does not hold yet.
    ''' </summary>
    Public Property IsDirty As Boolean

    Public Sub MarkDirty()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' The NCM monthly heating hours of an activity (table Sys_Heat_T_Hours_v2021.csv beside the
    ''' assembly: activity ID and twelve monthly values a line). Nothing for an ID it lacks.
    ''' </summary>
    Public Shared Function Sys_Heat_T_HoursLookupv2021(ByVal ActivityID As Integer) As HelperClasses.Sys_Heat_T_Hours
        Dim v As Double() = NCMTableRow("Sys_Heat_T_Hours_v2021.csv", ActivityID)
        If v Is Nothing Then Return Nothing
        Return New HelperClasses.Sys_Heat_T_Hours(v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7), v(8), v(9), v(10), v(11))
    End Function

    ''' <summary>
    ''' The NCM monthly hot water demand of an activity (table HWS_Demand_v2021.csv, same layout).
    ''' </summary>
    Public Shared Function HWS_DemandLookupv2021(ByVal ActivityID As Integer) As HWS_Demand
        Dim v As Double() = NCMTableRow("HWS_Demand_v2021.csv", ActivityID)
        If v Is Nothing Then Return Nothing
        Return New HWS_Demand(v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7), v(8), v(9), v(10), v(11))
    End Function

    Private Shared ReadOnly NCMTables As New Dictionary(Of String, Dictionary(Of Integer, Double()))

    Private Shared Function NCMTableRow(ByVal fileName As String, ByVal ActivityID As Integer) As Double()
        SyncLock NCMTables
            If Not NCMTables.ContainsKey(fileName) Then
                Dim table As New Dictionary(Of Integer, Double())
                Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project).Assembly.Location), fileName)
                If File.Exists(path) Then
                    For Each line In File.ReadAllLines(path)
                        Dim cells = line.Split(","c)
                        Dim id As Integer
                        If cells.Length >= 13 AndAlso Integer.TryParse(cells(0), id) Then
                            table(id) = cells.Skip(1).Take(12).Select(Function(c) Double.Parse(c, Globalization.CultureInfo.InvariantCulture)).ToArray()
                        End If
                    Next
                End If
                NCMTables(fileName) = table
            End If
            Dim row As Double() = Nothing
            NCMTables(fileName).TryGetValue(ActivityID, row)
            Return row
        End SyncLock
    End Function

End Class
