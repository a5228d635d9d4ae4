''' <summary>
''' The self-tests dialog: runs each dependency test and lists it, ticked when it passed, with the problems found.
''' </summary>
Public Class PopupForm
    Inherits Form

    Public Shared Tests As DependencyTest() = {New IPV6Check(), New QueryClouds()}

    Friend lblResult As New Label With {.Dock = DockStyle.Top, .Height = 40}
    Friend lstTests As New CheckedListBox With {.Dock = DockStyle.Fill}
    Friend btnCancel As New Button With {.Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = My.Resources.str_Troubleshoot
        Icon = My.Resources.TrayIcon
        btnCancel.Text = My.Resources.btn_Cancel
        CancelButton = btnCancel
        ' lstTests is added first so it sits at the front of the z-order, is docked last and fills
        ' the space left between the top label and the bottom button.
        Controls.AddRange(New Control() {lstTests, lblResult, btnCancel})

        Dim problems As Boolean = False
        For Each t As DependencyTest In Tests
            Dim r As DependencyCheckResult
            ' A test that throws counts as failed, with the exception message as its problem, so
            ' the remaining tests still run.
            Try
                r = t.RunTest()
            Catch ex As Exception
                r = New DependencyCheckResult With {.pass = False, .ProblemDescription = ex.Message}
            End Try
            ' The item is ticked only when the test passed, and the problem text is shown only on
            ' failure.
            lstTests.Items.Add(t.GetType().Name & If(r.pass, "", ": " & r.ProblemDescription), r.pass)
            ' Once any test fails, problems stays True.
            problems = problems Or Not r.pass
        Next
        lblResult.Text = If(problems, My.Resources.str_Self_Tests_Problem & " " & My.Resources.str_Following_Probs_Identified, My.Resources.str_Tests_passed)
    End Sub
End Class
