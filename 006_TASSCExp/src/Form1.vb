Public Class Form1
    ' Eine Zeile der Liste je Eintrag, die vier Felder laufen parallel:
    ' strCODE = Solar-Computer Funktion "00" bis "09", intCodeIndex = laufende Nummer je Funktion,
    ' strConstructionsFromTBD = Name der Konstruktion,
    ' objBuildElFromTBD = {Name, Index des TAS-Bauteils, Index des zusammengesetzten Bauteils das es verwendet
    ' (solange unbenutzt der eigene), True = TAS-Bauteil / False = zusammengesetztes Bauteil (Platzhalter)}
    Public strCODE() As String
    Public intCodeIndex() As Integer
    Public strConstructionsFromTBD() As String
    Public objBuildElFromTBD() As Object

    Public strPath As String
    Public tbdDoc As TBD.TBDDocument
    Public tbdBuild As TBD.Building
    Public tbdBElem As TBD.buildingElement
    Public tbdCons As TBD.Construction
    Public tbdMat As TBD.material

    '' TBD öffnen
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim missingConstructions As New System.Text.StringBuilder
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        If tbdDoc IsNot Nothing Then tbdDoc.close()
        strPath = OpenFileDialog1.FileName
        tbdDoc = New TBD.TBDDocumentClass
        If Not tbdDoc.openReadOnly(strPath) Then
            MsgBox("Die Datei konnte nicht geöffnet werden: " & strPath)
            Exit Sub
        End If
        tbdBuild = tbdDoc.Building
        Label1.Text = strPath
        If LoadBuildingElements(missingConstructions) <> -1 Then
            MsgBox("Für folgende Bauteile konnte keine Zuordnung gefunden werden. Deshalb wurde die Zuordnung auf 'AW' gesetzt. Bitte nehmen Sie die Zuordnung manuell vor." & vbNewLine & vbNewLine & "Nicht zugeordnete Bauteile:" & missingConstructions.ToString())
        End If
    End Sub

    '' Bauteil anpassen
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click, ListBox1.DoubleClick
        If ListBox1.SelectedIndices.Count = 0 Then Exit Sub
        Form2.ShowDialog()
        Form2.Dispose()
    End Sub

    '' Exportieren: je Eintrag Funktion, Code und Nummer, Bauteil und Konstruktion, darunter jede Schicht mit
    '' Dicke und Wärmeleitfähigkeit (wie in Form2); zusammengesetzte Bauteile nur als Platzhalter, ohne Schichten
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If tbdBuild Is Nothing Then
            MsgBox("Bitte zuerst eine TBD öffnen.")
            Exit Sub
        End If
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("Funktion" & vbTab & "Code" & vbTab & "Bauteil" & vbTab & "Konstruktion" & vbTab & "Schicht" & vbTab & "Material" & vbTab & "Beschreibung" & vbTab & "Dicke [mm]" & vbTab & "Lambda [W/mK]")
        For index = 0 To UBound(strCODE)
            sb.Append(strCODE(index) & vbTab & FnktToCode(strCODE(index)) & intCodeIndex(index) & vbTab & objBuildElFromTBD(index)(0) & vbTab & strConstructionsFromTBD(index))
            If objBuildElFromTBD(index)(3) = False Then
                sb.AppendLine(vbTab & "zusammengesetztes Bauteil (Platzhalter)")
                Continue For
            End If
            sb.AppendLine()
            Dim con = tbdBuild.GetBuildingElement(CInt(objBuildElFromTBD(index)(1))).GetConstruction()
            Dim n As Integer = 1
            Do While con IsNot Nothing AndAlso con.materials(n) IsNot Nothing
                Dim mat = con.materials(n)
                sb.AppendLine(vbTab & vbTab & vbTab & vbTab & If(n = 1, "innen", CStr(n)) & vbTab & mat.name & vbTab & mat.description & vbTab & If(mat.type = 3 Or mat.type = 4, mat.width, con.item(n)) * 1000 & vbTab & mat.conductivity)
                n += 1
            Loop
        Next
        System.IO.File.WriteAllText(SaveFileDialog1.FileName, sb.ToString())
        MsgBox("Export abgeschlossen: " & SaveFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Liest die Bauteile des Gebäudes und ordnet ihnen nach ihrem Typ eine Funktion zu. Bauteile ohne
    ''' Zuordnung bekommen "00" (AW) und werden in missingConstructions aufgeführt.
    ''' Gibt -1 zurück wenn alle zugeordnet wurden, sonst den Index des letzten nicht zugeordneten Bauteils.
    ''' </summary>
    Public Function LoadBuildingElements(missingConstructions As System.Text.StringBuilder) As Integer
        Dim index As Integer = -1
        Dim count As Integer = 0
        Do While tbdBuild.GetBuildingElement(count) IsNot Nothing
            count += 1
        Loop
        ReDim strCODE(count - 1)
        ReDim intCodeIndex(count - 1)
        ReDim strConstructionsFromTBD(count - 1)
        ReDim objBuildElFromTBD(count - 1)

        For i = 0 To count - 1
            tbdBElem = tbdBuild.GetBuildingElement(i)
            tbdCons = tbdBElem.GetConstruction()
            objBuildElFromTBD(i) = New Object() {tbdBElem.name, i, i, True}
            strConstructionsFromTBD(i) = If(tbdCons Is Nothing, "", tbdCons.name)
            Select Case tbdBElem.BEType
                Case TBD.BuildingElementType.ExternalWall, TBD.BuildingElementType.UndergroundWall
                    strCODE(i) = "00"
                Case TBD.BuildingElementType.InternalWall
                    strCODE(i) = "01"
                Case TBD.BuildingElementType.Glazing
                    strCODE(i) = "02"
                Case TBD.BuildingElementType.Door, TBD.BuildingElementType.VehicleDoor
                    strCODE(i) = "04"
                Case TBD.BuildingElementType.Roof
                    strCODE(i) = "06"
                Case TBD.BuildingElementType.InternalFloor, TBD.BuildingElementType.Ceiling
                    strCODE(i) = "07"
                Case TBD.BuildingElementType.SlabOnGrade, TBD.BuildingElementType.UndergroundSlab, TBD.BuildingElementType.ExposedFloor
                    strCODE(i) = "08"
                Case TBD.BuildingElementType.RoofLight
                    strCODE(i) = "09"
                Case Else
                    strCODE(i) = "00"
                    missingConstructions.Append(vbNewLine & tbdBElem.name)
                    index = i
            End Select
        Next
        NumberCodes()
        ListBox1.ClearSelected()
        UpdateBauteile()
        Return index
    End Function

    '' Laufende Nummer je Funktion in der Reihenfolge der Liste
    Private Sub NumberCodes()
        For i = 0 To UBound(strCODE)
            intCodeIndex(i) = 1
            For j = 0 To i - 1
                If strCODE(j) = strCODE(i) Then intCodeIndex(i) += 1
            Next
        Next
    End Sub

    '' Die in Form2 gewählte Funktion den ausgewählten Bauteilen zuweisen
    Public Sub UpdateCode()
        For Each index As Integer In ListBox1.SelectedIndices
            strCODE(index) = Form2.ComboBox1.SelectedIndex.ToString("00")
        Next
        NumberCodes()
        UpdateBauteile()
    End Sub

    '' Liste neu aufbauen, die Auswahl bleibt erhalten
    Public Sub UpdateBauteile()
        Dim selected = ListBox1.SelectedIndices.Cast(Of Integer).ToList()
        ListBox1.BeginUpdate()
        ListBox1.Items.Clear()
        For index = 0 To UBound(strCODE)
            ListBox1.Items.Add(FnktToCode(strCODE(index)) & intCodeIndex(index) & vbTab & objBuildElFromTBD(index)(0) & vbTab & strConstructionsFromTBD(index))
        Next
        For Each index In selected
            If index < ListBox1.Items.Count Then ListBox1.SetSelected(index, True)
        Next
        ListBox1.EndUpdate()
    End Sub

    '' Funktion ("00" bis "09") -> Kürzel des Bauteiltyps
    Public Function FnktToCode(code As String) As String
        Select Case code
            Case "00" : Return "AW" ' Außenwand
            Case "01" : Return "IW" ' Innenwand
            Case "02" : Return "AF" ' Außenfenster
            Case "03" : Return "IF" ' Innenfenster
            Case "04" : Return "AT" ' Außentür
            Case "05" : Return "IT" ' Innentür
            Case "06" : Return "DA" ' Dach / Decke (gegen außen)
            Case "07" : Return "DE" ' Decke / Fußboden (gegen Innenräume)
            Case "08" : Return "FB" ' Fußboden (gegen unten)
            Case "09" : Return "DF" ' Dachfenster
        End Select
        Return ""
    End Function
End Class
