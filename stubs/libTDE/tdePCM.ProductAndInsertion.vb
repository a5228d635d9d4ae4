' Stand-in for the host's libTDE type library: the product and the way it goes into the element (inserted, substituting a layer, substituting the construction).
Partial Public Class tdePCM
    <DataMember> Public Property pcmProductID As Integer
    <DataMember> Public Property pcmInserted As Boolean
    <DataMember> Public Property pcmSubMat As Boolean
    <DataMember> Public Property pcmSubCon As Boolean
End Class
