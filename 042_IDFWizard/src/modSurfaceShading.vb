''' <summary>
''' Loads hourly shading proportions for each named surface from a CSV file, links each name to a
''' building surface or a fenestration surface, and writes the proportions into the TBD building as
''' daily surface shades. The three public subs must run in order: ReadSurfaceShadingData fills
''' PM.IDF.SurfaceShading, ProcessSurfaceShadingData sets SurfaceIndex and IsFenestration on each
''' entry, and ApplySurfaceShading uses those indexes. A value of -999 marks a name found in neither
''' list.
''' </summary>
Module modSurfaceShading
    Public Sub ReadSurfaceShadingData(ByVal PM As clsProjectManager)
        On Error GoTo ErrorHandler
        Dim ErrCount As Integer = 0
        Dim ErrString As String = ""
        Dim Data As New List(Of String())
        ' Any exception in this sub goes to ErrorHandler and is reported as badly formatted
        ' shading data. This includes an empty file, a short row or a non-numeric cell.
        Using SR As New System.IO.StreamReader(PM.Options.FilePathSurfaceShadingCSV, System.Text.Encoding.Default)
            While Not SR.EndOfStream
                ErrString = SR.ReadLine
                If ErrString <> "" Then
                    ' Tabs become spaces before trimming. Only rows with at least one comma are
                    ' kept, so every stored row has two or more fields.
                    ErrString = Trim(ErrString.Replace(vbTab, " "))
                    Dim SA = ErrString.Split(CChar(","))
                    If SA.Length > 1 Then
                        Data.Add(SA)
                    End If
                End If
                ErrCount += 1
                ' Every 500 lines read, blank ones included, this yields to the UI so a long file
                ' does not freeze the form.
                If ErrCount Mod 500 = 0 Then Application.DoEvents()
            End While
        End Using
        Dim SMax = Data(0).Length
        Dim S0 = 0
        Dim S1 = 2
        ' When the second header cell is blank, surface names come from the second row and columns
        ' 1 to SMax-1 are used. Otherwise names come from the first row and the last column is
        ' dropped. For example, a five-field header row with names gives three surfaces from
        ' columns 1 to 3.
        If Data(0)(1) = "" Then
            S0 = 1 : S1 = 1
        End If
        For j = 1 To SMax - S1
            Dim idfSS = New clsIDFSurfaceShading(Trim(Data(S0)(j)))
            PM.IDF.SurfaceShading.Add(idfSS)
        Next
        For i = 1 To Data.Count - 1
            Dim oc = {" "c, "/"c, ":"c}
            ' The timestamp is split on space, slash and colon, and only rows whose last part is
            ' 30 are used. For example, 01/15 10:30 gives four parts: month 1, day 15, hour 10. A
            ' doubled space adds an empty part, which gives five parts with the hour at index 3.
            Dim DData = Data(i)(0).Split(oc)
            If DData.Count >= 4 Then
                Dim ex = ""
                If DData.Count = 5 Then
                    ex = DData(4)
                Else
                    If DData.Count = 4 Then
                        ex = DData(3)
                    End If
                End If
                If IsNumeric(ex) Then
                    If CInt(ex) = 30 Then
                        Dim m = CInt(DData(0))
                        Dim d = CInt(DData(1))
                        ' GetDay receives the day of month plus the offset that
                        ' DaysBeforeMonthStart returns for that month.
                        d += DaysBeforeMonthStart(PM, m)
                        Dim h As Integer
                        If DData.Count = 5 Then
                            h = CInt(DData(3))
                        Else
                            h = CInt(DData(2))
                        End If
                        ' Adding one and then indexing with h-1 stores the value at the hour field
                        ' itself, so 10:30 fills Proportions(10).
                        h += 1
                        For j = 1 To SMax - S1
                            ' Column j feeds surface j-1 because the surfaces were added in column
                            ' order.
                            Dim f = CSng(Trim(Data(i)(j)))
                            PM.IDF.SurfaceShading(j - 1).GetDay(d).Proportions(h - 1) = f
                        Next
                    End If
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        ErrorAndExit(PM, FmtStr("STR_BadlyFormattedShadingData"), "0162")
    End Sub
    Public Sub ProcessSurfaceShadingData(ByVal PM As clsProjectManager)
        For Each shd In PM.IDF.SurfaceShading
            ' A result of -999 means the name is not a surface, so it is retried as a fenestration
            ' surface. If that lookup also fails, -999 stays and ApplySurfaceShading skips the
            ' entry.
            shd.SurfaceIndex = SurfaceNameToIndex(PM, shd.SurfaceName, False)
            If shd.SurfaceIndex = -999 Then
                shd.IsFenestration = True
                shd.SurfaceIndex = FenestrationSurfaceNameToIndex(PM, shd.SurfaceName, False)
            End If
        Next
    End Sub
    Public Sub ApplySurfaceShading(ByVal PM As clsProjectManager)
        Dim building = PM.TBD.Building
        Dim daysshd As New List(Of TBD.DaysShade)
        ' One DaysShade is created per shading day of the first entry. Later loops pair each
        ' entry's days with these by position k, so every entry must share the first entry's day
        ' list.
        For Each dayshd In PM.IDF.SurfaceShading(0).ShadingDays
            Dim ds = building.AddDaysShade()
            ds.day = dayshd.Day
            daysshd.Add(ds)
        Next
        For Each shd In PM.IDF.SurfaceShading
            If shd.SurfaceIndex <> -999 Then
                If shd.IsFenestration = True Then
                    Dim fs = PM.IDF.FenestrationSurfaces(shd.SurfaceIndex)
                    Dim pbc = fs.ParentSurface(PM).OBoundaryCondition
                    ' Windows are shaded only when their parent surface has boundary condition 3,
                    ' the same test used for plain surfaces below.
                    If pbc = 3 Then
                        For k = 0 To shd.ShadingDays.Count - 1
                            Dim d = daysshd(k)
                            Dim sd = shd.ShadingDays(k)
                            For j = 0 To 23
                                ' A window with a frame gets two shades per hour, frame then pane,
                                ' both with the same proportion.
                                If fs.FrameAndDividerName <> "" Then
                                    Dim sf = d.AddSurfaceShade(j)
                                    sf.proportion = sd.Proportions(j)
                                    sf.surface = fs.TBDFrameSurface
                                End If
                                Dim sp = d.AddSurfaceShade(j)
                                sp.proportion = sd.Proportions(j)
                                sp.surface = fs.TBDPaneSurface
                            Next
                        Next
                    End If
                Else
                    Dim s = PM.IDF.Surfaces(shd.SurfaceIndex)
                    Dim bc = s.OBoundaryCondition
                    If bc = 3 Then
                        Dim zs = s.TBDSurface
                        For k = 0 To shd.ShadingDays.Count - 1
                            Dim d = daysshd(k)
                            Dim sd = shd.ShadingDays(k)
                            For j = 0 To 23
                                Dim ss = d.AddSurfaceShade(j)
                                ss.proportion = sd.Proportions(j)
                                ss.surface = zs
                            Next
                        Next
                    End If
                End If
            End If
        Next
    End Sub
End Module
