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

    ''' <summary>A chiller added, capacities shared equally, one chiller's curve cleared to the flat default, OK:
    ''' both kept at 50 % and spanning 0 to 100 % part load, without a message.</summary>
    <Fact>
    Public Sub ChillerProfileEditor_AddedChillerSharesTheCapacity()
        Dim chiller As New compChiller()
        Dim profiles = chiller.ChillerProfiles
        profiles(0).EfficiencyProfile.Clear()
        profiles(0).EfficiencyProfile.Add(New COPPoint(50, 3))
        Dim messages As New List(Of String)
        Drive(Sub() Call New ChillerProfileEditor().EditValue(Nothing, New EditorService(), chiller.Profiles),
              Function(msgs)
                  Dim frm = OpenForm(Of frmChillerProfileEditor)()
                  If frm Is Nothing Then Return False
                  frm.btnAdd.PerformClick()
                  frm.btnEqualCap.PerformClick()
                  frm.btnOK.PerformClick()
                  Return True
              End Function, messages)

        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Assert.Equal({50.0, 50.0}, profiles.Select(Function(p) Math.Round(p.Capacity, 6)))
        ' the first chiller's single point is padded out to 0 and 100 % part load
        Assert.Equal({"0:3", "50:3", "100:3"}, profiles(0).EfficiencyProfile.Select(Function(p) p.X & ":" & p.Y))
    End Sub

    ''' <summary>A boiler made in IP units (the Systems client, which takes typed duties) starts sized, as in SI.</summary>
    <Fact>
    Public Sub NewBoiler_InIPUnits_IsSized()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units").SetValue("System", 1)
        Try
            Model.ForceClient(LaunchClientType.Systems)
            Assert.Equal("Sized", New compBoiler().Duty)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\CYDAFEN\TasManager\Units")
        End Try
    End Sub
End Class
