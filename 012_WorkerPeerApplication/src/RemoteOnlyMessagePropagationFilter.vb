Imports System.ServiceModel
Imports System.ServiceModel.Channels

''' <summary>
''' Sends the messages this peer originates to the other peers only, so a sender does not receive its own messages.
''' </summary>
Public Class RemoteOnlyMessagePropagationFilter
    Inherits PeerMessagePropagationFilter

    Public Overrides Function ShouldMessagePropagate(message As Message, origination As PeerMessageOrigination) As PeerMessagePropagation
        If origination = PeerMessageOrigination.Local Then
            Return PeerMessagePropagation.Remote
        End If
        Return PeerMessagePropagation.LocalAndRemote
    End Function
End Class
