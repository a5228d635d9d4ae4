' Writes the current project to an .xlsx workbook with SpreadsheetLight. After the user picks a
' file, the code waits until any existing file at that path can be opened exclusively. It then
' fills three sheets in order: project settings and storeys with their zones, one row per glazing
' element, and the two-level results tree. Ratio columns are written as Excel formulas, so Excel
' computes them from the rounded values in the sheet.
Imports SpreadsheetLight

Module modExport

    Public Sub DoExport()

        Dim fd As New System.Windows.Forms.SaveFileDialog
        Dim sFileName As String
        Dim i As Integer
        Dim mySLDoc As SLDocument
        Dim myStyle As SLStyle


        fd.Filter = "Excel Workbooks (*.xlsx)|*.xlsx"
        fd.InitialDirectory = CurDir()
        fd.FileName = ""

        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            sFileName = fd.FileName

            'Check if file already exists and is not in use
            If Dir(sFileName) <> "" Then
                ' Keeps retrying until an exclusive read open succeeds, meaning no other process
                ' holds the file, or the user presses Cancel, which abandons the export.
                Do

                    Try
                        System.IO.File.Open(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None).Close()
                        Exit Do
                    Catch ex As Exception
                        If MsgBox("Target Excel file is currently in use or cannot be opened. Please close file and press OK, or press Cancel to stop the export.", vbOKCancel + vbExclamation, "BCA Section J2 Glazing Tool") = vbCancel Then Exit Sub
                    End Try

                Loop
            End If

            mySLDoc = New SLDocument
            myStyle = New SLStyle

            'Bold text add
            myStyle.SetFontBold(True)


            'Step 1: Storey Setup
            mySLDoc.RenameWorksheet(SLDocument.DefaultFirstSheetName, "Storey Setup")
            'Project Details
            mySLDoc.SetCellValue(2, 2, "Climate Zone")
            ' The combo box texts are written as displayed, the same strings that the StringToEnum
            ' converters accept.
            mySLDoc.SetCellValue(2, 3, myMainForm.ComboBox1.Text)
            mySLDoc.SetCellValue(3, 2, "Energy Index Option")
            mySLDoc.SetCellValue(3, 3, myMainForm.ComboBox2.Text)
            mySLDoc.SetCellValue(4, 2, "Building Application")
            mySLDoc.SetCellValue(4, 3, myMainForm.ComboBox3.Text)

            'Storey Setup
            mySLDoc.SetCellValue(6, 2, "Storey")
            mySLDoc.SetCellValue(6, 3, "Zones")
            mySLDoc.SetCellStyle(6, 2, 6, 3, myStyle)
            ' Each storey increments the row before writing, so the first storey lands on row 8. A
            ' storey whose zones fill rows 8 and 9 leaves row 10 empty, and the next storey starts
            ' on row 11. A storey with no zones adds no blank row.
            i = 7

            For Each st As clsJ2Storey In myJ2Building.Storeys
                i += 1
                mySLDoc.SetCellValue(i, 2, st.Name)
                For Each z As clsJ2Zone In st.Zones
                    mySLDoc.SetCellValue(i, 3, z.Name)
                    i += 1
                Next
            Next

            'Step 2: Glazing Setup
            mySLDoc.AddWorksheet("Glazing Setup")
            mySLDoc.SelectWorksheet("Glazing Setup")

            'Append Column Headers
            mySLDoc.SetCellValue(2, 2, "Element Name")
            mySLDoc.SetCellValue(2, 3, "Storey")
            mySLDoc.SetCellValue(2, 4, "Sector")
            mySLDoc.SetCellValue(2, 5, "Area (m²)")
            mySLDoc.SetCellValue(2, 6, "Air Con. Energy Value")
            mySLDoc.SetCellValue(2, 7, "Height (m)")
            mySLDoc.SetCellValue(2, 8, "U-Value (W/m²K)")
            mySLDoc.SetCellValue(2, 9, "SHGC")
            mySLDoc.SetCellValue(2, 10, "Shade G (m)")
            mySLDoc.SetCellValue(2, 11, "Shade P (m)")
            mySLDoc.SetCellValue(2, 12, "Shade P/H")
            mySLDoc.SetCellStyle(2, 2, 2, 12, myStyle)
            ' The headers are on row 2, so the elements start on row 3.
            i = 2

            'Export Building Elements
            For Each be As clsJ2GlassBE In myJ2Building.Elements
                i += 1
                mySLDoc.SetCellValue(i, 2, be.Name)
                mySLDoc.SetCellValue(i, 3, be.ParentStorey.Name)
                mySLDoc.SetCellValue(i, 4, be.SectorName)
                ' Each number goes through Rnd3, so the cells hold decimals with three places.
                mySLDoc.SetCellValue(i, 5, Rnd3(be.Area))
                mySLDoc.SetCellValue(i, 6, Rnd3(be.AirConEnergy))
                mySLDoc.SetCellValue(i, 7, Rnd3(be.HeightCurrent))
                mySLDoc.SetCellValue(i, 8, Rnd3(be.UValueCurrent))
                mySLDoc.SetCellValue(i, 9, Rnd3(be.GValueCurrent))
                mySLDoc.SetCellValue(i, 10, Rnd3(be.ShadingG))
                mySLDoc.SetCellValue(i, 11, Rnd3(be.ShadingP))
                ' Shade P/H is a live formula on the same row, Shade P in K over Height in G, for
                ' example "=K3/G3". It is not taken from ShadingPoverH.
                mySLDoc.SetCellValue(i, 12, "=K" & i & "/G" & i)
            Next

            'Step 3: Results
            mySLDoc.AddWorksheet("Results")
            mySLDoc.SelectWorksheet("Results")
            mySLDoc.SetCellValue(2, 2, "Storey/Sector")
            mySLDoc.SetCellValue(2, 3, "Target Air Con. Energy")
            mySLDoc.SetCellValue(2, 4, "Total Air Con. Energy")
            mySLDoc.SetCellValue(2, 5, "% of Target")
            mySLDoc.SetCellStyle(2, 2, 2, 5, myStyle)
            i = 2

            'Copy the content of the TreeView
            For Each rn As ResultNode In resultsModelField.Nodes

                ' Only two levels are exported: each top node, then its direct children labelled
                ' "parent-child".
                i += 1
                mySLDoc.SetCellValue(i, 2, rn.Name)
                mySLDoc.SetCellValue(i, 3, Rnd3(rn.Target))
                mySLDoc.SetCellValue(i, 4, Rnd3(rn.Total))
                ' The percentage is 100 × Total / Target, so a Total of 120 against a Target of
                ' 100 gives 120.
                mySLDoc.SetCellValue(i, 5, "=100*D" & i & "/C" & i)

                For Each rn2 As ResultNode In rn.Nodes
                    i += 1
                    mySLDoc.SetCellValue(i, 2, rn.Name & "-" & rn2.Name)
                    mySLDoc.SetCellValue(i, 3, Rnd3(rn2.Target))
                    mySLDoc.SetCellValue(i, 4, Rnd3(rn2.Total))
                    mySLDoc.SetCellValue(i, 5, "=100*D" & i & "/C" & i)
                Next

            Next

            'Finally, save and close everything
            mySLDoc.SaveAs(sFileName)
            ' The file is written by SaveAs, and Dispose then releases the document.
            mySLDoc.Dispose()
            mySLDoc = Nothing

        End If

    End Sub

End Module
