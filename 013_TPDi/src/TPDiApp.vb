' Exposes the wizard entry points to COM clients. A caller first hands over the active document,
' then opens either the component import wizard or the borehole importer. Both launchers run their
' form modally and turn any exception into a localised message box instead of passing it back.
Imports System.Resources
Imports TPD

<ComClass("16e555b2-535d-4d64-9c8b-e3477a1b4c95", "f5bc20a0-ee8c-4fd9-ada5-9e89ad487177", "948678f3-fba1-46ff-a267-a58b6fc8bb65")>
Public Class TPDiApp
    ''' <summary>
    ''' These constants repeat the three GUIDs in the ComClass attribute and must stay equal to
    ''' them.
    ''' </summary>
    Public Const ClassId As String = "16e555b2-535d-4d64-9c8b-e3477a1b4c95"
    Public Const InterfaceId As String = "f5bc20a0-ee8c-4fd9-ada5-9e89ad487177"
    Public Const EventsId As String = "948678f3-fba1-46ff-a267-a58b6fc8bb65"

    Public Sub SetPointer(doc As TPDDoc)
        ' Stores the document in the shared tpdActiveDoc field of tpdiGlobals.
        tpdActiveDoc = Nothing
        tpdActiveDoc = doc
    End Sub

    Public Sub LaunchImportWizard()
        Dim rm As ResourceManager = My.Resources.ResourceManager

        Try
            ' The model is reset and dbPath is reloaded from the registry before the form is
            ' built, so the form starts from fresh state.
            tpdiModel.InitialiseModel()
            GetDBPath()
            Using MainForm As New frmMain()
                MainForm.InitialiseForm()
                MainForm.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(rm.GetString("STR_ErrorOccurredDuringComponentImport") + vbNewLine +
                   ex.Message)
        End Try
    End Sub

    Public Sub LaunchBoreholeImporter(_pBorehole As GroundSource)
        Dim rm As ResourceManager = My.Resources.ResourceManager

        Try
            'Need to ensure that GFunction DB path is set
            If GetGFuncDBPath() = "" Then
                Using openFileDialog As New OpenFileDialog()
                    openFileDialog.InitialDirectory = dbDirectory
                    openFileDialog.Filter = "*.tpdi|*.tpdi"
                    openFileDialog.Multiselect = False
                    openFileDialog.CheckFileExists = True
                    openFileDialog.DefaultExt = "*.tpdi"

                    ' Cancelling leaves the registry untouched and opens no form; a chosen file is
                    ' saved as the GFuncDB value before the form opens.
                    If openFileDialog.ShowDialog() = DialogResult.OK Then
                        SetGFuncDBPath(openFileDialog.FileName)
                    Else
                        Exit Sub
                    End If
                End Using
            End If

            Using BoreholeForm As New frmBorehole()
                BoreholeForm.tpdBorehole = _pBorehole

                BoreholeForm.InitialiseForm()
                BoreholeForm.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(rm.GetString("STR_ErrorOccurredDuringComponentImport") + vbNewLine +
                   ex.Message)
        End Try
    End Sub

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
#End Region


End Class
