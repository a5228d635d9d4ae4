' Lets the user edit a list of efficiency points in place, with part load as X and efficiency as
' Y, shown as editable tree rows and as a chart in a local report. Every change (a cell edit, add,
' remove or clear) changes the caller's list directly and then calls InitTree. InitTree re-sorts
' the list by part load, rebuilds all tree nodes and redraws the chart. On closing, the list is
' validated and the close is cancelled at the first failure. If it passes, flat end points are
' added at 0 and 100 part load so the profile spans the full range.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Threading

Public Class frmCHPEditor
    ''' <summary>
    ''' Tree row bound to one EfficiencyPoint. The tree's node controls read and write the two
    ''' string properties, and Tag holds the point so that removal can find it.
    ''' </summary>
    Private Class EfficiencyNode
        Inherits Node

        Dim effField As Double
        Dim loadField As Double
        Dim EfficiencyPointField As EfficiencyPoint
        Private FormField As frmCHPEditor

        Public Sub New(ByVal effVal As Double, ByVal loadVal As Double, pnt As EfficiencyPoint, frm As frmCHPEditor)
            FormField = frm
            effField = effVal
            loadField = loadVal
            EfficiencyPointField = pnt
            Tag = pnt
        End Sub

        Public Property Efficiency As String
            Get
                Return effField.ToString
            End Get
            Set(value As String)
                Dim newVal As Double
                ' Text that fails to parse is ignored, which leaves both the point and the shown
                ' value unchanged.
                If Double.TryParse(value, newVal) Then
                    EfficiencyPointField.Y = newVal
                    effField = newVal
                    ' Rebuilding re-sorts the list, so an edited row can move, and this node is
                    ' thrown away and replaced by a new one.
                    FormField.InitTree()
                End If
            End Set
        End Property

        Public Property PartLoad As String
            Get
                Return loadField.ToString
            End Get
            Set(value As String)
                Dim newVal As Double
                If Double.TryParse(value, newVal) Then
                    EfficiencyPointField.X = newVal
                    loadField = newVal
                    FormField.InitTree()
                End If
            End Set
        End Property

    End Class

    Private Class EfficiencyComparer
        Inherits Comparer(Of EfficiencyPoint)

        Sub New()
            'nothing to do here
        End Sub

        ''' <summary>
        ''' Orders by part load only. Points with equal X compare as 0, so their relative order
        ''' after List.Sort is not fixed.
        ''' </summary>
        Public Overrides Function Compare(x As EfficiencyPoint, y As EfficiencyPoint) As Integer
            Dim compVal As Integer = 0
            If x.X > y.X Then
                compVal = 1
            End If
            If x.X < y.X Then
                compVal = -1
            End If
            Return compVal
        End Function

    End Class


    ''' <summary>
    ''' Holds the caller's list itself, so every edit in this form is visible to the caller without
    ''' any copying back.
    ''' </summary>
    Private ParentField As List(Of EfficiencyPoint)
    Private ModelField As New TreeModel()

    Sub New(ByVal col As List(Of EfficiencyPoint))

        Thread.CurrentThread.CurrentUICulture =
    System.Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tcPartLoad.Header = RM.GetString("LBL_PartLoad")
        tcEfficiency.Header = RM.GetString("LBL_Efficiency")
        btnOK.Text = RM.GetString("LBL_OK")
        Text = RM.GetString("LBL_CHPEfficiencyEditor")

        ParentField = col

        InitTree()
    End Sub

    Private Sub InitTree()
        ModelField.Nodes.Clear()

        SortPoints()

        For Each pnt In ParentField
            ' The node constructor takes efficiency before load, so Y is passed ahead of X here.
            Dim newNode As New EfficiencyNode(pnt.Y, pnt.X, pnt, Me)
            ModelField.Nodes.Add(newNode)
        Next

        tvwEfficiency.Model = ModelField
        tvwEfficiency.Refresh()
        InitGraph()
    End Sub

    Private Sub SortPoints()
        Dim comparer As New EfficiencyComparer
        ParentField.Sort(comparer)
    End Sub

    Sub InitGraph()
        rptGraph.LocalReport.DataSources.Clear()
        Dim ds1 As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")
        Dim colProfile As New Microsoft.VisualBasic.Collection
        ' The chart always starts at load 0 with the first point's efficiency. With a single point
        ' a flat line is drawn instead, e.g. 50→35 becomes 0→35, 100→35. An empty list gives an
        ' empty chart.
        If ParentField.Count > 0 Then colProfile.Add(New ProfilePoint(0, ParentField(0).Y))

        If ParentField.Count = 1 Then
            colProfile.Add(New ProfilePoint(100, ParentField(0).Y))
        Else
            For Each pnt In ParentField
                colProfile.Add(New ProfilePoint(pnt.X, pnt.Y))
            Next
        End If

        ds1.Value = colProfile
        rptGraph.LocalReport.DataSources.Add(ds1)
        rptGraph.RefreshReport()
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The new point has part load 0 and efficiency 100. If a point already sits at 0, closing
        ' is blocked until one of them is changed.
        ParentField.Add(New EfficiencyPoint(0, 100))
        InitTree()
    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each p As TreeNodeAdv In tvwEfficiency.SelectedNodes
            ' p.Tag is the EfficiencyNode, and that node's Tag is the EfficiencyPoint it edits.
            Dim CHPEffPoint As EfficiencyPoint = p.Tag.Tag
            ParentField.Remove(CHPEffPoint)

        Next
        InitTree()
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ParentField.Clear()
        InitTree()
    End Sub

    ''' <summary>
    ''' One handler serves all three buttons and picks the tooltip text from whichever button raised
    ''' the event.
    ''' </summary>
    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles btnClear.MouseHover, btnRemove.MouseHover, btnAdd.MouseHover
        Dim ttText As String = ""
        Select Case True
            Case sender Is btnAdd
                ttText = RM.GetString("LBL_AddAProfilePoint")
            Case sender Is btnClear
                ttText = RM.GetString("LBL_ClearProfilePoints")
            Case sender Is btnRemove
                ttText = RM.GetString("LBL_RemoveProfilePoint")
        End Select
        ttCHP.Show(ttText, DirectCast(sender, IWin32Window))

    End Sub

    Private Sub frmCHPEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing



        ' An empty profile is refused, which also keeps First() and Last() below from running on
        ' an empty list.
        If ParentField.Count = 0 Then
            MsgBox(RM.GetString("STR_NoPointsOnEfficiencyProfile"))
            e.Cancel = True

        Else
            ' Checks run point by point and stop at the first failing point, so at most one range
            ' message is shown.
            For Each pnt In ParentField
                If pnt.Y <= 0 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeGreaterThan0"))
                    e.Cancel = True
                    Exit For
                End If
                If pnt.Y > 100 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMayBeNoGreaterThan100"))
                    e.Cancel = True
                    Exit For
                End If
                If pnt.X < 0 Then
                    MsgBox(RM.GetString("LBL_PartLoadMustBeNoLessThan0"))
                    e.Cancel = True
                    Exit For
                End If
                If pnt.X > 100 Then
                    MsgBox(RM.GetString("LBL_PartLoadMustBeNoGreaterThan100"))
                    e.Cancel = True
                    Exit For
                End If
            Next

            ' Relies on InitTree having sorted the list, so equal part loads sit next to each
            ' other. Equality is an exact Double comparison.
            Dim priorVal As Double = -1
            For Each pnt In ParentField
                If pnt.X = priorVal Then
                    MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"))
                    e.Cancel = True
                    Exit For
                Else
                    priorVal = pnt.X
                End If
            Next


            ' Runs only when no check above cancels the close. For example, 20→30 and 80→40 become
            ' 0→30, 20→30, 80→40, 100→40.
            If Not e.Cancel AndAlso ParentField.First().X > 0 Then
                Dim myEff = ParentField.First().Y
                ParentField.Insert(0, New EfficiencyPoint(0, myEff))
            End If

            ' Mirrors the step above at the right edge, e.g. a last point of 80→40 gains 100→40.
            If Not e.Cancel AndAlso ParentField.Last.X < 100.0 Then
                Dim myEff = ParentField.Last.Y
                ParentField.Add(New EfficiencyPoint(100.0, myEff))
            End If
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Validation and padding happen in FormClosing, so the form may stay open after OK is
        ' clicked.
        Close()
    End Sub
End Class
