Imports System.Windows.Forms.Design
Imports TPDx

''' <summary>The boiler profile editor as the property grid opens it (BoilerEditor.EditValue on the boiler's profiles).</summary>
Public Class EditorTests

    ''' <summary>The grid's editor service: shows the editor modally.</summary>
    Private Class EditorService
        Implements IServiceProvider, IWindowsFormsEditorService
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog()
        End Function
    End Class

    ''' <summary>A boiler added (two at 100 %), closed: the capacities don't add up to 100, the user lets the editor
    ''' normalise them: 50 % each.</summary>
    <Fact>
    Public Sub BoilerEditor_AddedBoiler_IsNormalisedOnClosing()
        Dim boiler As New compBoiler()
        Dim profiles As New Collections.ObjectModel.Collection(Of compBoilerProfile) From {New compBoilerProfile(boiler)}
        Dim messages As New List(Of String)
        SyncLock Answers
            Answers.Enqueue("Yes")
        End SyncLock
        Drive(Sub() Call New BoilerEditor().EditValue(Nothing, New EditorService(), New compBoiler.BoilerProfilesObject(profiles)),
              Function(msgs)
                  Dim frm = OpenForm(Of frmBoilerEditor)()
                  If frm Is Nothing Then Return False
                  frm.btnAdd.PerformClick()
                  frm.Close()
                  Return True
              End Function, messages)

        Assert.Equal({50.0, 50.0}, profiles.Select(Function(p) Math.Round(p.Capacity, 6)))
    End Sub
End Class
