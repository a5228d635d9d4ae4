Public Class pnlBuildingElements

    Public Sub HideUnused()
        dgvBE.CurrentCell = Nothing
        For Each row As DataGridViewRow In dgvBE.Rows
            Dim ek As clsElementKey = row.DataBoundItem
            If ek.IsUsed = False Then
                row.Visible = False
            Else
                row.Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebinding the grid resets row visibility, so unused elements are hidden again after every
    ''' binding.
    ''' </summary>
    Private Sub dgvBE_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvBE.DataBindingComplete
        HideUnused()
    End Sub

    ''' <summary>
    ''' Check all user input and return a boolean indicating if it is valid.
    ''' </summary>
    ''' <returns></returns>
    Public Function ValidatePage() As Boolean
        ' Missing types are reported before the all-ignored check, and only for used elements.
        For Each row As DataGridViewRow In dgvBE.Rows
            Dim ek As clsElementKey = row.DataBoundItem
            If ek.IsUsed = True Then
                If ek.SAPType = sapBEType.NoneSelected Then
                    MsgBox("Element """ & ek.Name & """ has no type selected.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
                    Return False
                End If
            End If
        Next

        ' If all building elements are ignored then we have no further use for the program.
        For Each row As DataGridViewRow In dgvBE.Rows
            Dim ek As clsElementKey = row.DataBoundItem
            ' The first used element with a real type is enough to pass.
            If ek.IsUsed = True Then
                If ek.SAPType <> sapBEType.Ignore Then
                    Return True
                End If
            End If
        Next
        ' This is also reached when no element is used or the grid is empty.
        MsgBox("Cannot analyse geometry if all elements are ignored.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
        Return False
    End Function
End Class
