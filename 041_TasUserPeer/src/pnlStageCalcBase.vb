''' <summary>
''' Base panel for calculation stages: subclasses override RunCalc and getDescription, whose
''' defaults do nothing and return "". bFinished is True when the local flag is set and otherwise
''' asks theApp.cbdmData.
''' </summary>
Public Class pnlStageCalcBase

    Inherits TasUserPeer.pnlBase

    Friend bFinishedField As Boolean = False

    Public ReadOnly Property bFinished
        Get
            If bFinishedField Then Return bFinishedField
            Return theApp.cbdmData.isFinished()
        End Get
    End Property

    Public Overridable Sub RunCalc()

    End Sub
    Public Overridable Function getDescription() As String
        Return ""
    End Function
End Class
