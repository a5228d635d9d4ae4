' Lets the user edit a caller-supplied list of COP points in place, where X is part load and Y is
' COP. Every change (a cell edit, add, remove or clear) first changes the list and then calls
' InitTree. InitTree sorts the list by part load, rebuilds the tree rows and redraws the report
' chart through InitGraph. The form will not close until the list has at least one point, every
' COP is positive, part loads lie from 0 to 100 and no two points share a part load.
Imports EDSL.Controls
Imports System.Resources
Imports System.Globalization
Imports System.Threading


Public Class frmChillerEditor
    Dim ModelField As New EDSL.Controls.Tree.TreeModel
    ''' <summary>
    ''' This holds the caller's own list, so every edit made here is visible to the caller straight
    ''' away.
    ''' </summary>
    Dim ParentField As List(Of COPPoint)

    ''' <summary>
    ''' Each row wraps one point and stores it in Tag, which lets deletion find the point that
    ''' belongs to a selected row.
    ''' </summary>
    Private Class COPNode
        Inherits EDSL.Controls.Tree.Node
        Dim copField As Double
        Dim loadField As Double
        Dim COPPointField As COPPoint
        Dim FormField As frmChillerEditor
        Public Sub New(copVal As Double, loadVal As Double, pnt As COPPoint, frm As frmChillerEditor)
            FormField = frm
            copField = copVal
            loadField = loadVal
            COPPointField = pnt
            Tag = pnt
        End Sub

        Public Property COP As String
            Get
                Return copField.ToString
            End Get
            Set(value As String)
                Dim result As Double
                ' Text that does not parse is ignored and the point stays as it was. A valid value
                ' is written through to the point, and the whole tree is rebuilt so the row moves
                ' to its sorted place.
                If Double.TryParse(value, result) Then
                    COPPointField.Y = result
                    copField = result
                    FormField.InitTree()
                End If
            End Set
        End Property

        Public Property PartLoad As String
            Get
                Return loadField.ToString
            End Get
            Set(value As String)
                Dim result As Double
                If Double.TryParse(value, result) Then
                    COPPointField.X = result
                    loadField = result
                    FormField.InitTree()
                End If
            End Set
        End Property
    End Class

    ' sorts profile points by part load
    Private Class COPComparer
        Inherits Generic.Comparer(Of COPPoint)

        ''' <summary>
        ''' The comparison orders points by X alone, so 50 against 75 gives -1. Points with equal X
        ''' compare as 0, and List.Sort leaves their relative order unspecified.
        ''' </summary>
        Public Overrides Function Compare(ByVal x As COPPoint,
                                          ByVal y As COPPoint) As Integer
            Dim retval As Integer = 0
            If x.X > y.X Then
                retval = 1
            End If
            If x.X < y.X Then
                retval = -1
            End If
            Return retval
        End Function
    End Class

    Public Sub New(ByVal col As List(Of COPPoint))

        ' This call is required by the designer.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Me.tcPartLoad.Header = RM.GetString("LBL_PartLoad")
        Me.tcCOP.Header = RM.GetString("LBL_COP")
        Me.btnOK.Text = RM.GetString("LBL_OK")
        Me.Text = RM.GetString("LBL_ChillerEfficiencyEditor")


        ParentField = col
        InitTree()
    End Sub

    ''' <summary>
    ''' The tree is cleared and rebuilt from scratch after every change, which keeps the row order,
    ''' the list order and the chart in step.
    ''' </summary>
    Private Sub InitTree()

        ModelField.Nodes.Clear()
        SortPoints()

        For Each pnt In ParentField
            Dim node As New COPNode(pnt.Y, pnt.X, pnt, Me)
            ModelField.Nodes.Add(node)
        Next

        tvwEfficiency.Model = ModelField
        tvwEfficiency.Refresh()
        InitGraph()

    End Sub

    Private Sub SortPoints()

        Dim comparer As New COPComparer
        ParentField.Sort(comparer)

    End Sub

    Public Sub InitGraph()

        rptGraph.LocalReport.DataSources.Clear()


        Dim rds As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")

        Dim pointCollection As New Collection
        ' The chart always starts at part load 0 using the COP of the lowest-load point. A single
        ' point such as (60, 4.5) is drawn as a flat line from (0, 4.5) to (100, 4.5).
        If ParentField.Count > 0 Then
            pointCollection.Add(New ProfilePoint(0, ParentField(0).Y))
        End If
        If ParentField.Count = 1 Then
            pointCollection.Add(New ProfilePoint(100, ParentField(0).Y))
        Else
            For Each pnt In ParentField
                pointCollection.Add(New ProfilePoint(pnt.X, pnt.Y))
            Next
        End If

        rds.Value = pointCollection


        rptGraph.LocalReport.DataSources.Add(rds)
        rptGraph.RefreshReport()

    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' A new point is added at full load with COP 4.5. If a point already sits at 100, closing
        ' will report the duplicate.
        Dim newPoint As New COPPoint(100, 4.5)
        ParentField.Add(newPoint)
        InitTree()

    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each node In tvwEfficiency.SelectedNodes
            ' The selected item's Tag is treated as the row, and the row's own Tag is the point to
            ' remove.
            Dim pnt As COPPoint = node.Tag.Tag
            ParentField.Remove(pnt)
        Next
        InitTree()
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click

        ParentField.Clear()
        InitTree()

    End Sub

    Private Sub Button5_MouseHover(sender As Object, e As EventArgs) Handles btnClear.MouseHover, btnRemove.MouseHover, btnAdd.MouseHover
        Dim msg As String = ""
        ' Select Case True takes the first branch whose test is true, which identifies the button
        ' under the mouse.
        Select Case True
            Case sender Is btnAdd
                msg = RM.GetString("LBL_AddAProfilePoint")
            Case sender Is btnClear
                msg = RM.GetString("LBL_ClearProfilePoints")
            Case sender Is btnRemove
                msg = RM.GetString("LBL_RemoveProfilePoint")
        End Select
        ttChiller.Show(msg, sender)
    End Sub

    Private Sub frmChillerEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Setting Cancel keeps the form open until the user corrects the data.
        If ParentField.Count = 0 Then
            MsgBox(RM.GetString("STR_NoPointsOnEfficiencyProfile"), , RM.GetString("LBL_Error"))
            e.Cancel = True
            Exit Sub
        End If

        For Each pnt In ParentField
            If pnt.Y <= 0 Then
                MsgBox(RM.GetString("LBL_COPMustBeGreaterThan0"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit For
            End If
            If pnt.X < 0 Then
                MsgBox(RM.GetString("LBL_PartLoadMustBeNoLessThan0"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit For
            End If
            If pnt.X > 100 Then
                MsgBox(RM.GetString("LBL_PartLoadMustBeNoGreaterThan100"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit For
            End If
        Next

        ' This check depends on InitTree having sorted the list by X, so that equal loads sit next
        ' to each other. Starting at -1 ensures the first point cannot match a load in the allowed
        ' range.
        Dim lastLoad As Double = -1
        For Each pnt In ParentField
            If pnt.X = lastLoad Then
                MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit For
            End If
            lastLoad = pnt.X
        Next


    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Closing raises FormClosing, so the validation there can keep the form open after OK is
        ' pressed.
        Close()
    End Sub
End Class
