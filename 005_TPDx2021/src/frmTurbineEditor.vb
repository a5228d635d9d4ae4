' An editor form for a caller-supplied list of turbine points, where X is wind speed and Y is
' efficiency; every edit changes that list in place. Each change goes through InitTree, which
' sorts the list by X, rebuilds one TurbineNode per point in the tree, and then calls InitGraph to
' redraw the chart. Closing the form checks the list and cancels the close until the points are
' valid.
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Math
Imports System.Threading

Public Class frmTurbineEditor

    ''' <summary>
    ''' The caller's own list, edited directly rather than copied, and re-sorted by X on every
    ''' rebuild.
    ''' </summary>
    Private ParentField As List(Of TurbinePoint)
    Private ModelField As New TreeModel


    ''' <summary>
    ''' Each node holds its displayed values and the point it edits. A successful edit writes
    ''' through to the point and then calls InitTree, which replaces every node, this one included.
    ''' Text that does not parse is ignored, and the point keeps its old value.
    ''' </summary>
    Private Class TurbineNode
        Inherits Node

        Private wsField As Double
        Private effField As Double
        Private TurbinePointField As TurbinePoint
        Private FormField As frmTurbineEditor

        Public Sub New(wsVal As Double, effVal As Double, pnt As TurbinePoint, frm As frmTurbineEditor)
            MyBase.New()
            FormField = frm
            wsField = wsVal
            effField = effVal
            TurbinePointField = pnt
            MyBase.Tag = pnt
        End Sub

        Public Property WindSpeed As String
            Get
                ' Only the displayed text is rounded to six decimals; the stored value is left as
                ' it is.
                Return Round(wsField, 6).ToString
            End Get
            Set(value As String)
                Dim d As Double
                If Double.TryParse(value, d) Then
                    ' The entered speed is converted with the unit arguments in the reverse order
                    ' from InitTree's display conversion before being stored as X.
                    TurbinePointField.X = Converter.GetValueByValue(d, 32, -1, 0)
                    wsField = d
                    FormField.InitTree()
                End If
            End Set
        End Property

        Public Property Efficiency As String
            Get
                Return effField.ToString
            End Get
            Set(value As String)
                Dim d As Double
                If Double.TryParse(value, d) Then
                    TurbinePointField.Y = d
                    effField = d
                    FormField.InitTree()
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Orders points by ascending X. Equal X values return 0, and List.Sort is unstable, so points
    ''' that share a speed may end up in any relative order.
    ''' </summary>
    Private Class TurbineComparer
        Inherits Comparer(Of TurbinePoint)

        Sub New()

        End Sub

        Public Overrides Function Compare(x As TurbinePoint, y As TurbinePoint) As Integer
            Dim result As Integer = 0
            If x.X > y.X Then
                result = 1
            End If
            If x.X < y.X Then
                result = -1
            End If
            Return result
        End Function

    End Class

    Public Sub New(col As List(Of TurbinePoint))
        ' The UI culture is set before InitializeComponent and the resource lookups, so the labels
        ' load in the chosen language.
        Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage())
        InitializeComponent()
        tcWindSpeed.Header = RM.GetString("LBL_WindSpeedMS")
        tcEfficiency.Header = RM.GetString("LBL_EfficiencyPC")
        btnOK.Text = RM.GetString("LBL_OK")
        Me.Text = RM.GetString("LBL_TurbineEfficiencyEditor")
        ParentField = col
        InitTree()
    End Sub

    Private Sub InitTree()
        ' The tree is cleared before sorting, so node order follows ascending X.
        ModelField.Nodes.Clear()
        SortPoints()
        tvwEfficiency.Columns(0).Header = FmtStr("FMT_WindSpeedUnit", Converter.GetUnitString(Converter.GetUnitMeasure(32, -1)))
        For Each tp As TurbinePoint In ParentField
            ' X is converted for display, while Y is shown unchanged.
            Dim n As New TurbineNode(Converter.GetValueByValue(tp.X, 32, 0, -1), tp.Y, tp, Me)
            ModelField.Nodes.Add(n)
        Next

        tvwEfficiency.Model = ModelField
        tvwEfficiency.Refresh()
        InitGraph()
    End Sub

    Private Sub SortPoints()
        Dim v As New TurbineComparer
        ParentField.Sort(v)
    End Sub

    Public Sub InitGraph()
        rptGraph.LocalReport.DataSources.Clear()
        Dim rd As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")
        Dim col As New Collection
        ' The curve always starts at converted speed 0 with the first point's efficiency. For
        ' example, a single point with efficiency 40 gives chart points (0, 40) and (10, 40), a
        ' flat line. With no points, the chart gets no data.
        If ParentField.Count > 0 Then
            col.Add(New ProfilePoint(Converter.GetValueByValue(0, 32, 0, -1), ParentField(0).Y))
        End If
        If ParentField.Count = 1 Then
            col.Add(New ProfilePoint(Converter.GetValueByValue(10, 32, 0, -1), ParentField(0).Y))
        Else
            ' With several points, the first point follows the added zero-speed point, so it is
            ' plotted after it.
            For Each tp As TurbinePoint In ParentField
                col.Add(New ProfilePoint(Converter.GetValueByValue(tp.X, 32, 0, -1), tp.Y))
            Next
        End If
        rd.Value = col

        rptGraph.LocalReport.DataSources.Add(rd)

        Dim param As New Microsoft.Reporting.WinForms.ReportParameter("WindSpeedUnits", Converter.GetUnitString(Converter.GetUnitMeasure(32, -1)))
        Dim prms As New List(Of Microsoft.Reporting.WinForms.ReportParameter)
        prms.Add(param)
        rptGraph.LocalReport.SetParameters(prms)

        rptGraph.RefreshReport()
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' A new point at (0, 0) sorts to the front on the rebuild.
        ParentField.Add(New TurbinePoint(0, 0))
        InitTree()
    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each n As TreeNodeAdv In tvwEfficiency.SelectedNodes
            ' n.Tag is the TurbineNode, and its Tag is the point set in the node's constructor.
            Dim tp As TurbinePoint = n.Tag.Tag
            ParentField.Remove(tp)
        Next
        InitTree()
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ParentField.Clear()
        InitTree()
    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles btnAdd.MouseHover, btnClear.MouseHover, btnRemove.MouseHover
        Dim str As String = ""
        Select Case True
            Case sender Is btnAdd
                str = RM.GetString("LBL_AddAProfilePoint")
            Case sender Is btnClear
                str = RM.GetString("LBL_ClearProfilePoints")
            Case sender Is btnRemove
                str = RM.GetString("LBL_RemoveProfilePoint")
        End Select
        ttTurbine.Show(str, sender)
    End Sub

    Private Sub frmTurbineEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Validation stops at the first failing point, shows a message and cancels the close.
        If ParentField.Count = 0 Then
            MsgBox(RM.GetString("STR_NoPointsOnEfficiencyProfile"))
            e.Cancel = True
        Else
            For Each tp As TurbinePoint In ParentField
                If tp.Y < 0 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeNoLessThan0PC"))
                    e.Cancel = True
                    Exit Sub
                End If
                If tp.Y > 100 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeNoGreaterThan100PC"))
                    e.Cancel = True
                    Exit Sub
                End If
                If tp.X < 0 Then
                    MsgBox(RM.GetString("LBL_WindSpeedMustBeNoLessThan0"))
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            ' The duplicate check depends on InitTree having sorted the list, so equal speeds sit
            ' next to each other. The starting value of -1 cannot match, because every X has
            ' already passed the check for being at least 0.
            Dim last As Double = -1
            For Each tp As TurbinePoint In ParentField
                If tp.X = last Then
                    MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSameWindSpeed"))
                    e.Cancel = True
                    Return
                End If
                last = tp.X
            Next
        End If

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Close runs the FormClosing checks, so pressing OK can leave the form open.
        Me.Close()
    End Sub
End Class
