Partial Public Class clsSGBridge

    ''' <summary>
    ''' Makes this bridge a copy of source: same junction, surfaces, type and flags.
    ''' </summary>
    Public Sub DuplicateBridge(source As clsSGBridge)
        Description = source.Description
        BridgeType = source.BridgeType
        Length = source.Length
        ParentDwellingIndex = source.ParentDwellingIndex
        SurfaceIndexField = CType(source.SurfaceIndexField.Clone(), Integer())
        IsHorizontal = source.IsHorizontal
        IsConcave = source.IsConcave
        StartPoint = CType(source.StartPoint.Clone(), Single())
        EndPoint = CType(source.EndPoint.Clone(), Single())
        ExtraDetails = source.ExtraDetails
        Ignore = source.Ignore
    End Sub

End Class
