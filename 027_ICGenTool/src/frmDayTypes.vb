''' <summary>
''' Shows a checklist of the given day types, each listed by name with " [Done]" appended when its
''' Done flag is set. Checking a done entry asks for confirmation and stays unchecked if the user
''' answers No. OK gathers the checked entries into result and closes the form.
''' </summary>
Public Class frmDayTypes
    Private dayslist As List(Of DayType)
    Public result As List(Of DayType)

    Private Class DayTypeListItem
        Private dayTypeField As DayType

        Public Sub New(tag As DayType)
            Me.dayTypeField = tag
        End Sub

        Public ReadOnly Property Tag As DayType
            Get
                Return dayTypeField
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim text As String = dayTypeField.Name
            ' The " [Done]" suffix added here is also what lstDays_ItemCheck tests to decide
            ' whether to ask for confirmation.
            If dayTypeField.Done Then
                text = text & " [Done]"
            End If
            Return text
        End Function
    End Class

    Public Sub New(days As List(Of DayType))
        InitializeComponent()
        Me.dayslist = days
    End Sub

    Private Sub frmDayTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnOK.Text = FmtStr("LBL_OK")
        lblInfo.Text = FmtStr("STR_SelectWhichDaytypes")
        Me.Text = FmtStr("LBL_SelectDayTypes")

        lstDays.Items.Clear()

        For Each dt As DayType In dayslist
            lstDays.Items.Add(New DayTypeListItem(dt))
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A fresh list is built on each OK, so result remains Nothing when the form is closed any
        ' other way.
        Me.result = New List(Of DayType)

        For Each ditem As DayTypeListItem In lstDays.CheckedItems
            Me.result.Add(ditem.Tag)
        Next

        Me.Close()
    End Sub

    Private Sub lstDays_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstDays.ItemCheck
        Dim dtli As DayTypeListItem = CType(lstDays.Items.Item(e.Index), DayTypeListItem)
        If e.NewValue = CheckState.Checked And dtli.ToString.EndsWith("[Done]") Then
            If MsgBox(FmtStr("STR_ThisDaytypeAlreadyICGen") & vbCrLf & FmtStr("STR_ContinueAnyway"), vbYesNo, FmtStr("LBL_InternalConditionGenerationTool")) = vbNo Then
                ' ItemCheck fires before the state changes, so overwriting NewValue cancels the
                ' check.
                e.NewValue = CheckState.Unchecked
            End If
        End If
    End Sub
End Class
