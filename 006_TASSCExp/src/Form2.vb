''' <summary>
''' Lets the user assign a code to the building elements selected in Form1's list, reset all codes,
''' or merge several selected elements into one placeholder composite element. The form reads and
''' writes Form1's parallel arrays (strCODE, intCodeIndex, objBuildElFromTBD,
''' strConstructionsFromTBD), where position k in each array describes list entry k. On load, a
''' single selection shows that element's material layers, while a multiple selection shows only the
''' code box and the merge button. The apply, OK, reset and merge buttons all hand the resulting
''' changes back to Form1 through its own methods.
''' </summary>
Public Class Form2
    Dim t As New Label
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 0
        Dim selectedItems = Form1.ListBox1.SelectedIndices
        ' With more than one selection, the combo box is preselected only if every selected entry
        ' has the same code as the first one; otherwise it keeps index 0.
        If selectedItems.Count > 1 Then
            Size = New System.Drawing.Size(551, 248)
            Button3.Show()
            ListView1.Hide()
            ComboBox1.Location = New Point(15, 172)
            Label3.Location = New Point(12, 154)
            Button1.Location = New Point(440, 120)
            Label1.Text = ""
            Label5.Text = "Anzahl ausgewählter Bauteile: " & Form1.ListBox1.SelectedItems.Count

            Dim strCode As String = Form1.strCODE(selectedItems(0))
            Dim i As Integer = 0
            Dim j As Integer = 0
            ' Walks every index from the first to the last selected entry and advances i only when
            ' index equals the next selected index. This way unselected entries in between are
            ' skipped, and j counts the selected entries whose code matches.
            For index = selectedItems(0) To selectedItems(selectedItems.Count - 1)
                If index = Form1.ListBox1.SelectedIndices(i) Then
                    If strCode = Form1.strCODE(index) Then
                        j += 1
                    End If
                    i += 1
                End If
            Next

            If Form1.ListBox1.SelectedItems.Count = j Then
                ' For a multi-select ListBox, SelectedIndex gives the lowest selected index, which
                ' is the same entry as selectedItems(0).
                ComboBox1.SelectedIndex = ComboBox1.FindString(Form1.strCODE(Form1.ListBox1.SelectedIndex))
            End If
        Else
            ComboBox1.SelectedIndex = ComboBox1.FindString(Form1.strCODE(Form1.ListBox1.SelectedIndex))
            ListView1.Show()
            Button3.Hide()
            ComboBox1.Location = New Point(15, 62)
            Label3.Location = New Point(12, 44)
            Size = New System.Drawing.Size(551, 424)
            Button1.Location = New Point(440, 297)
            Label5.Text = "Ausgewähltes Bauteil: " & Form1.objBuildElFromTBD(Form1.ListBox1.SelectedIndex)(0) & vbNewLine & "Konstruktion: " & Form1.strConstructionsFromTBD(Form1.ListBox1.SelectedIndex)

            ' Element 1 of an objBuildElFromTBD entry holds the building element number in
            ' tbdBuild. The element and its construction are stored on Form1 so that DisplayLayers
            ' can read them.
            Form1.tbdCons = Form1.tbdBuild.GetBuildingElement(CInt(Form1.objBuildElFromTBD(Form1.ListBox1.SelectedIndex)(1))).GetConstruction()
            Form1.tbdBElem = Form1.tbdBuild.GetBuildingElement(CInt(Form1.objBuildElFromTBD(Form1.ListBox1.SelectedIndex)(1)))
            ' A False value in element 3 marks a composite placeholder that Button3 created, so
            ' its layers and U-value are shown with a warning.
            If Form1.objBuildElFromTBD(Form1.ListBox1.SelectedIndex)(3) = False Then ' Auf zusammengesetzes Bauteil Prüfen
                Label1.Text = "ACHTUNG:" & vbNewLine & "Das ausgewählte Bauteil ist ein zusammengesetztes Bauteil und dient hier nur als Platzhalter." & vbNewLine & "Der angezeigte U-Wert und der Schichtbaufbau sind nicht gültig." & vbNewLine & "Das Bauteil muss in Solar-Computer im B02 - Bauteile Hochbau Modul angepasst werden."
            Else
                Label1.Text = ""
            End If
            DisplayLayers()
        End If
    End Sub
    ''' <summary>
    ''' Fills ListView1 with one row per material of Form1.tbdCons, starting at material 1 and
    ''' stopping at the first Nothing. Because of that, a construction without materials gives an
    ''' empty list.
    ''' </summary>
    Private Sub DisplayLayers()
        ListView1.Items.Clear()
        Dim numLayers As Integer
        Dim n As String
        numLayers = 1
        Dim lvi As New ListViewItem
        Dim mat As TBD.material
        Dim con As TBD.Construction
        Dim bElem As TBD.buildingElement
        bElem = Form1.tbdBElem
        con = Form1.tbdCons
        Do While Form1.tbdCons.materials(numLayers) IsNot Nothing
            Form1.tbdMat = Form1.tbdCons.materials(numLayers)
            mat = Form1.tbdMat
            ' The first layer is labelled as the inner side, and later layers show their position
            ' number.
            If numLayers = 1 Then
                n = "innen"
            Else
                n = numLayers
            End If
            ' The second argument is the image index, so layer 1 uses image 0.
            lvi = New ListViewItem(n, numLayers - 1)
            With lvi.SubItems
                .Add(mat.name)
                .Add(mat.description)

                ' For material types 3 and 4 the thickness comes from the material's width. Other
                ' types take it from the construction's item for that layer. Both values are
                ' multiplied by 1000.
                If mat.type = 3 Or mat.type = 4 Then
                    .Add(mat.width * 1000)
                Else

                    .Add(con.item(numLayers) * 1000)
                End If
                .Add(mat.conductivity)
            End With
            ListView1.Items.Add(lvi)
            numLayers = numLayers + 1
        Loop
    End Sub

    ''' <summary>
    ''' Applies the code and closes the form, whereas Apply_Click applies it and keeps the form
    ''' open.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Form1.UpdateCode()

        Me.Close()
    End Sub

    Private Sub Apply_Click(sender As Object, e As EventArgs) Handles Apply.Click
        Form1.UpdateCode()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim MyBox As MsgBoxResult
        Dim msg As String
        Dim style As MsgBoxStyle
        Dim title As String
        Dim missingConstructions As New System.Text.StringBuilder
        msg = "Sollen die Solar-Computer Codes der TAS-Bauteile zurückgesetzt werden?"
        style = MsgBoxStyle.YesNo
        title = "Zurücksetzen der SC-Codes" ' Titel festlegen.

        MyBox = MsgBox(msg, style, title)
        If MyBox = MsgBoxResult.Yes Then
            ' LoadBuildingElements rebuilds the codes and appends any elements it could not match
            ' to missingConstructions. A return value of -1 means every element was matched.
            Dim index As Integer = Form1.LoadBuildingElements(missingConstructions)
            Form1.Label1.Text = (Form1.strPath)
            If index = -1 Then
                MsgBox("Zurücksetzen der Bauteile abgeschlossen")
            Else
                MsgBox("Zurücksetzen der Bauteile abgeschlossen" & vbNewLine & vbNewLine & "Für folgende Bauteile konnte keine Zuordnung gefunden werden. Deshalb wurde die Zuordnung auf 'AW' gesetzt. Bitte nehmen Sie die Zuordnung manuell vor." & vbNewLine & vbNewLine & "Nicht zugeordnete Bauteile:" & missingConstructions.ToString())
            End If
            Me.Close()
        End If
    End Sub
    '' Zusammengesetzes Bauteil erstellen
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim selectedItems = Form1.ListBox1.SelectedIndices
        Dim strCode As String
        Dim index As Integer
        Dim i As Integer = 0
        Dim nextCode As Integer
        Dim ub As Integer
        Dim dif As Integer
        Dim strCodeTemp As String
        Dim strComb As String

        ' ub is the first free slot past the end of the arrays, and it becomes the index of the
        ' new composite entry.
        ub = UBound(Form1.objBuildElFromTBD) + 1

        strCode = Form1.strCODE(selectedItems(0))
        i = 0
        ' This pass only validates the selection and changes nothing, so any early Exit Sub leaves
        ' Form1's arrays untouched.
        For index = selectedItems(0) To selectedItems(selectedItems.Count - 1)
            strCodeTemp = Form1.strCODE(index)
            If index = Form1.ListBox1.SelectedIndices(i) Then
                'Prüfung ob alle Gleichen Funkiton haben
                If strCode <> strCodeTemp Then
                    MsgBox("Bauteile müssen vom selben Typ sein")
                    Exit Sub
                ElseIf Form1.objBuildElFromTBD(index)(3) = False Then
                    MsgBox("Eines (oder mehrere) der ausgewählten Bauteile ist bereits ein zusammengesetztes Bauteil und kann daher nicht zum Erstellen eines neuen zusammengesetzen Bauteils verwendet werden.")
                    Exit Sub
                ElseIf Form1.objBuildElFromTBD(index)(2) <> index Then
                    MsgBox("Eines (oder mehrere) der ausgewählten Bauteile wird bereits für ein zusammengesetztes Bauteil verwendet und kann daher nicht zum Erstellen eines neuen zusammengesetzten Bauteils verwendet werden.")
                    Exit Sub
                End If
                i = i + 1
            End If


        Next
        ' nextCode ermitteln
        For index = 0 To UBound(Form1.strCODE)
            ' The loop does not stop at the first match, so nextCode is one more than the
            ' intCodeIndex of the last matching entry in array order.
            If strCode = Form1.strCODE(index) Then
                nextCode = Form1.intCodeIndex(index) + 1
            End If
        Next

        ' Builds the placeholder name from each member's code, for example "PLATZHALTER: AW1 +
        ' AW3".
        strComb = "PLATZHALTER: "
        i = 0
        For index = selectedItems(0) To selectedItems(selectedItems.Count - 1)
            If index = Form1.ListBox1.SelectedIndices(i) Then
                If i > 0 Then
                    strComb = strComb & " + " & Form1.FnktToCode(Form1.strCODE(index)) & Form1.intCodeIndex(index)
                Else
                    strComb = strComb & Form1.FnktToCode(Form1.strCODE(index)) & Form1.intCodeIndex(index)
                End If
                ' Marks each member as used by the new composite, which blocks it from a later
                ' merge.
                Form1.objBuildElFromTBD(index)(2) = ub
                i = i + 1

            End If
        Next

        ' After the For loop, index is one past the last selected index. With entries 2 and 5
        ' selected, the loop ends at 6, so dif is 5.
        dif = (index - 1)

        ReDim Preserve Form1.strCODE(ub)
        ReDim Preserve Form1.intCodeIndex(ub)
        ReDim Preserve Form1.objBuildElFromTBD(ub)
        ReDim Preserve Form1.strConstructionsFromTBD(ub)

        ' The composite takes its building element number, code and construction from the last
        ' selected entry. It points element 2 at itself and sets element 3 to False to mark it as
        ' composite.
        Form1.objBuildElFromTBD(ub) = New Object() {strComb, Form1.objBuildElFromTBD(dif)(1), ub, False}

        Form1.strCODE(ub) = Form1.strCODE(dif)
        Form1.intCodeIndex(ub) = nextCode
        Form1.strConstructionsFromTBD(ub) = Form1.strConstructionsFromTBD(dif)
        ' UpdateBauteile is called only after all four arrays have been enlarged to the same
        ' length and filled at ub.
        Form1.UpdateBauteile()

        MsgBox("ACHTUNG: Das neu erstellte zusammengesetzte Bauteil dient nur als Platzhalter. Der hier angegebene U-Wert ist nicht gültig. Es muss nach dem Import in Solar-Computer im ""B02 - Bauteile Hochbau""-Modul das hier neu erstellte zusammengesetzte Bauteil zuerst bearbeitet werden!")
        Me.Close()
    End Sub

End Class
