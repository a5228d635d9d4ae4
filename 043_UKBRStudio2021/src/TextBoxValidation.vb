''' <summary>
''' Provides two shared validators for a TextBox Validating handler: one accepts any number of zero
''' or more, the other a whole number of one or more. Both throw on a null text box or error
''' provider, then check format before range. So "abc", and "2.5" for the integer check, fail as
''' non-numbers, while "-1" or "0" fail on range. A failure paints the box tomato, sets e.Cancel to
''' True (which keeps focus in the box) and posts the message on the error provider. Success
''' restores white and clears the message. Only a pass returns True.
''' </summary>
Public Class TextBoxValidation

    Public Shared Function ValidateTextEntryIsANumBiggerThanOrEqualToZero(txt As TextBox, e As System.ComponentModel.CancelEventArgs, errorProv As ErrorProvider) As Boolean

        If txt Is Nothing Then Throw New ArgumentNullException("txt")
        If errorProv Is Nothing Then Throw New ArgumentNullException("errorProv")

        If IsNumeric(txt.Text) Then
            If CDbl(txt.Text) < 0 Then
                ValidationFailed(txt, e, errorProv, "Entered number must be greater than or equal to zero.")
                Return False
            Else
                ValidationPassed(txt, errorProv)
            End If
        Else
            ValidationFailed(txt, e, errorProv, "Entered value is not a number.")
            Return False
        End If
        Return True
    End Function

    Public Shared Function ValidateTextEntryIsAnIntegerNumBiggerThanOrEqualToOne(txt As TextBox, e As System.ComponentModel.CancelEventArgs, errorProv As ErrorProvider) As Boolean

        If txt Is Nothing Then Throw New ArgumentNullException("txt")
        If errorProv Is Nothing Then Throw New ArgumentNullException("errorProv")

        If IsInteger(txt.Text) Then
            If CDbl(txt.Text) < 1 Then
                ValidationFailed(txt, e, errorProv, "Entered number must be a whole number greater than or equal to one.")
                Return False
            Else
                ValidationPassed(txt, errorProv)
            End If
        Else
            ValidationFailed(txt, e, errorProv, "Entered value is not a whole number.")
            Return False
        End If
        Return True
    End Function

    Private Shared Function IsInteger(value As String) As Boolean
        Dim intVal As Integer
        If Integer.TryParse(value, intVal) Then
            Return True
        End If
        Return False
    End Function

    Private Shared Sub ValidationFailed(ByRef txt As TextBox, ByRef e As System.ComponentModel.CancelEventArgs, ByRef errorProv As ErrorProvider, errorStr As String)
        txt.BackColor = Color.Tomato
        e.Cancel = True
        errorProv.SetError(txt, errorStr)
    End Sub
    Private Shared Sub ValidationPassed(ByRef txt As TextBox, ByRef errorProv As ErrorProvider)
        txt.BackColor = Color.White
        errorProv.SetError(txt, "")
    End Sub


End Class
