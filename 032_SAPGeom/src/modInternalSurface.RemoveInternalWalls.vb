Partial Module modInternalSurface

   ''' <summary>
   ''' Takes the internal walls (their areas are already collected) out of the geometry, so the
   ''' surfaces either side of them can merge.
   ''' </summary>
   Public Sub RemoveDwellingInternalWalls(ByVal myDwel As clsSGDwelling)
      For iNum As Integer = 0 To myDwel.NumSurfaces() - 1
         Dim ThisSurf As clsSGSurface = myDwel(iNum)
         If Not ThisSurf.Ignore AndAlso ThisSurf.DetailedType = sapDetailedType.sdtDGInternalWall Then
            ThisSurf.Ignore = True
         End If
      Next
   End Sub

End Module
