Imports System.Reflection
Imports WeatherUtility

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the program's forms the way a user would: private handlers, message boxes, modal dialogs.</summary>
Friend Module Ui

    ''' <summary>The default instance of Form1 that frmGroundTemp and frmOutput write to.</summary>
    Function MainForm() As Form1
        Return WeatherUtility.My.MyProject.Forms.Form1
    End Function

    ''' <summary>Calls a handler or method of the form by name, as its button or dialog would.</summary>
    Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw New Exception(name & " failed", ex.InnerException)
        End Try
    End Function

    Sub Click(target As Object, handler As String)
        Invoke(target, handler, target, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs action; each message box it shows is answered OK and its text returned, each other modal
    ''' dialog is handed to onDialog.
    ''' </summary>
    Function Answering(action As Action, Optional onDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If handled.Contains(f) OrElse Not f.Visible Then Continue For
                    If f.GetType().Name = "MessageBoxForm" Then
                        handled.Add(f)
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                        f.DialogResult = DialogResult.OK
                    ElseIf onDialog IsNot Nothing AndAlso f.Modal Then
                        handled.Add(f)
                        onDialog(f)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return messages
    End Function

    Function Cell(frm As Form1, row As Integer, key As String) As Object
        Return frm.DataTable.Rows(row).Item(FmtStr(key))
    End Function

    ''' <summary>Fills every hour of the grid's columns from hour -> value functions (hour 1 to 8760).</summary>
    Sub FillGrid(frm As Form1, columns As Dictionary(Of String, Func(Of Integer, Object)))
        For r = 0 To 8759
            For Each c In columns
                frm.DataTable.Rows(r).Item(FmtStr(c.Key)) = c.Value(r + 1)
            Next
        Next
    End Sub

    ''' <summary>A small sunny year: 300 W/m2 global (100 diffuse) from 09:00 to 16:00, dry bulb rising through each day.</summary>
    Sub FillSampleYear(frm As Form1)
        FillGrid(frm, New Dictionary(Of String, Func(Of Integer, Object)) From {
            {"LBL_ColumnGlobalRad", Function(h) If(Daytime(h), 300, 0)},
            {"LBL_ColumnDiffuseRad", Function(h) If(Daytime(h), 100, 0)},
            {"LBL_CloudCover", Function(h) 0.5},
            {"LBL_DryBulb", Function(h) 5 + ((h - 1) Mod 24) * 0.5},
            {"LBL_RH", Function(h) 60},
            {"LBL_WindSpeed", Function(h) 3},
            {"LBL_WindDirection", Function(h) 180},
            {"LBL_Wetbulb", Function(h) ""}})
        frm.tbName.Text = "Sample"
        frm.tbDescription.Text = "Made by the test"
        frm.tbLatitude.Text = "51.5"
        frm.tbLongitude.Text = "0"
        frm.tbTimeZone.Text = "0"
        frm.tbAltitude.Text = "20"
        frm.tbGroundTemp.Text = "10"
        frm.tbYear.Text = "2001"
    End Sub

    Function Daytime(hourOfYear As Integer) As Boolean
        Dim h = (hourOfYear - 1) Mod 24 + 1
        Return h >= 10 AndAlso h <= 16
    End Function

    Function TempFile(ext As String) As String
        Return Path.Combine(Path.GetTempPath(), "wu_" & Guid.NewGuid().ToString("N") & ext)
    End Function
End Module
