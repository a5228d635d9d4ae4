<System.Runtime.InteropServices.ComVisible(False)>
Public Class BRUKLDemandControlTypeCombo
    Inherits GridComboBox

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function

    ''' <summary>
    ''' Offers demand-control choices that depend on the owning system's type. None is always
    ''' offered, except when a multi-selection mixes system types, which gives an empty list.
    ''' </summary>
    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim lst As New List(Of BRUKLDemandControlType)
        Dim lvalue As tpdxEnums.SystemType = -1

        Dim bOK As Boolean = True

        ' With several grid rows selected, context.Instance is an array. A single object fails the
        ' cast and falls back to its own parent's type.
        Try
            Dim laCurrValue As Array = CType(context.Instance, Array)
            lvalue = laCurrValue.GetValue(0).Parent.Type
            For Each l As Object In laCurrValue
                If l.Parent.Type <> lvalue Then
                    bOK = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            lvalue = context.Instance.Parent.Type
        End Try

        ' The message box appears every time the list is requested for a mixed selection.
        If Not bOK Then
            MsgBox("Cannot set this value while different system types are selected.", vbOKOnly, "Error")
            DataList = lst
            Exit Sub
        End If

        Dim nBRUKLType As Integer = 0

        ' A system type not named below, including the starting -1, keeps group 0 and so offers
        ' only None.
        Select Case lvalue
            Case tpdxEnums.SystemType.sysCAVTerminal, tpdxEnums.SystemType.sysCAVReheat,
                tpdxEnums.SystemType.sysCAVRooftop, tpdxEnums.SystemType.sysChilledCeilingChilledBeam,
                tpdxEnums.SystemType.sysDisplacementVent, tpdxEnums.SystemType.sysFancoil,
                tpdxEnums.SystemType.sysFATVAV, tpdxEnums.SystemType.sysMechVent,
                tpdxEnums.SystemType.sysMechVentRecirc, tpdxEnums.SystemType.sysMixedMode,
                tpdxEnums.SystemType.sysVAV, tpdxEnums.SystemType.sysVRFMechVent,
                tpdxEnums.SystemType.sysFancoilHeatingOnly, tpdxEnums.SystemType.sysPFPVAV

                nBRUKLType = 1
            Case tpdxEnums.SystemType.sysExtractOnly, tpdxEnums.SystemType.sysNatVent,
                tpdxEnums.SystemType.sysVRF

                nBRUKLType = 2

            Case tpdxEnums.SystemType.sysUnassigned, tpdxEnums.SystemType.sysOccupiedAndUnheated

                nBRUKLType = 0

        End Select

        lst.Add(New BRUKLDemandControlType(DemandControlType.None))

        Select Case nBRUKLType
            Case 1
                lst.Add(New BRUKLDemandControlType(DemandControlType.ControlOccupancySensor))
                lst.Add(New BRUKLDemandControlType(DemandControlType.ControlGasSensor))
            Case 2
                lst.Add(New BRUKLDemandControlType(DemandControlType.EnhancedNaturalVentilation))
        End Select

        DataList = lst
    End Sub
End Class
