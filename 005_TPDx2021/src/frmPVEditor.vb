' Lets the user edit, in place, the caller's list of PV points, each an irradiance (X) and an
' efficiency (Y). Each point is shown as a row in a tree view and plotted on a report chart. Every
' add, delete, clear or cell edit changes the shared list and then calls InitTree, which re-sorts
' the list and rebuilds both the rows and the chart. Closing the form checks the list and cancels
' the close until the points pass.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports Microsoft.Reporting.WinForms

Public Class frmPVEditor
    Private ParentField As List(Of PVPoint)
    Private ModelField As New TreeModel

    Public Sub New(ByVal col As List(Of PVPoint))
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage())
        InitializeComponent()

        tcIrradiance.Header = RM.GetString("LBL_IrradianceWm2")
        tcEfficiency.Header = RM.GetString("LBL_EfficiencyPC")
        btnOK.Text = RM.GetString("LBL_OK")
        Me.Text = RM.GetString("LBL_PVPanelEfficiencyEditor")
        ' The list is kept by reference, so every change made here, including the sort, is seen by
        ' the caller.
        ParentField = col

        InitTree()

    End Sub

    ''' <summary>
    ''' Throws away all rows and builds new ones. Any PVNode that called this is discarded as well.
    ''' </summary>
    Private Sub InitTree()
        ModelField.Nodes.Clear()

        ' Sorting here keeps the list in ascending X order. The duplicate check on closing depends
        ' on this, and it holds because every change path ends in a call to this method.
        SortPoints()

        tvwEfficiency.Columns(0).Header = FmtStr("FMT_IrradianceUnit", Converter.GetUnitString(Converter.GetUnitMeasure(71, -1)))

        For Each pnt As PVPoint In ParentField
            ' Stored X is converted with the arguments 0, -1 for display. The Irradiance setter
            ' converts back with -1, 0.
            Dim nd As New PVNode(Converter.GetValueByValue(pnt.X, 71, 0, -1), pnt.Y, pnt, Me)
            ModelField.Nodes.Add(nd)
        Next

        tvwEfficiency.Model = ModelField
        tvwEfficiency.Refresh()

        InitGraph()

    End Sub

    Private Sub SortPoints()
        Dim pvc As New PVComparer
        ' Points with equal X compare as 0. List.Sort is not stable, so their relative order may
        ' change.
        ParentField.Sort(pvc)

    End Sub

    Public Sub InitGraph()
        rptGraph.LocalReport.DataSources.Clear()

        Dim rdsPVProfile As New ReportDataSource("ProfilePoint")
        Dim lstPV As New Collection
        'Add zero irradiance point so graph looks nice

        If ParentField.Count > 0 Then lstPV.Add(New ProfilePoint(Converter.GetValueByValue(0, 71, 0, -1), ParentField(0).Y))
        If ParentField.Count = 1 Then
            ' A single point is drawn as a flat line at its efficiency, from 0 to the converted
            ' 1000, instead of being plotted at its own X. For example, (300, 15) becomes (0, 15)
            ' and (1000 converted, 15).
            lstPV.Add(New ProfilePoint(Converter.GetValueByValue(1000, 71, 0, -1), ParentField(0).Y))  'Add second point so graph looks like step change
        Else
            For Each p In ParentField
                lstPV.Add(New ProfilePoint(Converter.GetValueByValue(p.X, 71, 0, -1), p.Y))
            Next
        End If

        rdsPVProfile.Value = lstPV
        rptGraph.LocalReport.DataSources.Add(rdsPVProfile)

        'Add units to tooltip
        Dim p1 As New ReportParameter("IrradianceUnits", Converter.GetUnitString(Converter.GetUnitMeasure(71, -1)))
        Dim lstParams As New List(Of ReportParameter)
        lstParams.Add(p1)

        rptGraph.LocalReport.SetParameters(lstParams)

        rptGraph.RefreshReport()

    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The new point has Y = 0, so closing is refused until its efficiency is edited above 0.
        ParentField.Add(New PVPoint(0, 0))
        InitTree()

    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each nd In tvwEfficiency.SelectedNodes
            ' The selected view node's Tag is the PVNode, and that node's Tag is the PVPoint set
            ' in its constructor.
            Dim pnt As PVPoint = nd.Tag.Tag
            ParentField.Remove(pnt)
        Next

        InitTree()

    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ParentField.Clear()
        InitTree()

    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles btnAdd.MouseHover, btnClear.MouseHover, btnRemove.MouseHover
        Dim stText As String = ""
        ' Cases are tested in order, and the first one whose sender matches sets the tooltip text.
        Select Case True
            Case sender Is btnAdd : stText = RM.GetString("LBL_AddAProfilePoint")
            Case sender Is btnClear : stText = RM.GetString("LBL_ClearProfilePoints")
            Case sender Is btnRemove : stText = RM.GetString("LBL_RemoveProfilePoint")

        End Select

        ttPV.Show(stText, sender)

    End Sub

    Private Class PVNode
        Inherits Node

        Private irrField, effField As Double
        Private PVPointField As PVPoint
        Private FormField As frmPVEditor

        Public Sub New(ByVal irrVal As Double, ByVal effVal As Double, ByVal pnt As PVPoint, ByVal frm As frmPVEditor)
            FormField = frm
            irrField = irrVal
            effField = effVal
            PVPointField = pnt
            Tag = pnt

        End Sub

        Public Property Irradiance As String
            Get
                ' Rounding to 6 places only affects the text shown, not the stored value.
                Return Math.Round(irrField, 6).ToString
            End Get
            Set(ByVal value As String)
                Dim dbl As Double
                ' Parsing uses the current culture. Text that does not parse is ignored and the
                ' old value stays.
                If Double.TryParse(value, dbl) Then
                    PVPointField.X = Converter.GetValueByValue(dbl, 71, -1, 0)
                    irrField = dbl
                    ' The list is re-sorted and the rows are rebuilt, so an edited point may move
                    ' to a new position.
                    FormField.InitTree()

                End If
            End Set
        End Property

        Public Property Efficiency As String
            Get
                Return effField.ToString
            End Get
            Set(ByVal value As String)
                Dim dbl As Double
                If Double.TryParse(value, dbl) Then
                    PVPointField.Y = dbl
                    effField = dbl
                    FormField.InitTree()

                End If
            End Set
        End Property

    End Class

    Private Class PVComparer
        Inherits Comparer(Of PVPoint)

        Public Sub New()
            MyBase.New()

        End Sub

        Public Overrides Function Compare(ByVal x As PVPoint, ByVal y As PVPoint) As Integer
            Dim intCompare As Integer = 0

            If x.X > y.X Then
                intCompare = 1

            End If

            If x.X < y.X Then
                intCompare = -1

            End If

            Return intCompare

        End Function

    End Class

    Private Sub frmPVEditor_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' At least one point is required, and the close stays cancelled until one exists.
        If ParentField.Count = 0 Then
            'At least one point needed
            MsgBox(RM.GetString("STR_NoPointsOnEfficiencyProfile"))
            e.Cancel = True

        Else
            ' The checks stop at the first failing point and show one message. Efficiency must be
            ' greater than 0 and at most 100. Irradiance must not be negative.
            For Each pt In ParentField
                If pt.Y <= 0 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeGreaterThan0PC"))
                    e.Cancel = True
                    Exit Sub
                End If

                If pt.Y > 100 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeNoGreaterThan100PC"))
                    e.Cancel = True
                    Exit Sub

                End If

                If pt.X < 0 Then
                    MsgBox(RM.GetString("LBL_IrradianceMustBeNoLessThan0"))
                    e.Cancel = True
                    Exit Sub

                End If
            Next

            ' -1 is a safe start because negative X has already been rejected. Since the list is
            ' sorted, any duplicates sit next to each other. For example, X values 0, 200, 200 are
            ' caught at the third point. Values are compared exactly.
            Dim dblLastPoint As Double = -1
            For Each pt In ParentField
                If pt.X = dblLastPoint Then
                    MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSameIrradiance"))
                    e.Cancel = True
                    Exit Sub

                End If

                dblLastPoint = pt.X
            Next

        End If

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Close raises FormClosing, so OK only takes effect when validation passes.
        Me.Close()

    End Sub

End Class
