' Shows the borehole configurations stored in an SQLite database (the file named by gfuncDB) in a
' tree view, and copies the chosen one's borehole count and g-function points into the
' GroundSource held in tpdBorehole. InitialiseForm must run before the dialog is shown: it sets
' the UI culture and labels, then InitDBList fills the shared model mdlBoreholeTypeField. Pressing
' OK runs DoImport, which looks the chosen record up again by its ID before copying the data.
' Column clicks reorder the same model in place.
Imports System.Globalization
Imports System.Resources
Imports EDSL.Controls.Tree
Imports TPD

Public Class frmBorehole

    Private rm As ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' InitDBList fills this model and SortDatabaseColumn reorders it; it is the model bound to
    ''' tvaBoreholeTypes.
    ''' </summary>
    Dim mdlBoreholeTypeField As New TreeModel
    ''' <summary>
    ''' DoImport writes into this object, and nothing here creates it, so it must be assigned before
    ''' OK is pressed.
    ''' </summary>
    Public tpdBorehole As GroundSource

    Public Sub InitialiseForm()
        ' The culture is set first so that the GetString calls below return text in that language.
        System.Threading.Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        tcNumBoreholes.Header = rm.GetString("LBL_NumberOfBoreholes")
        tcArrangement.Header = rm.GetString("LBL_Arrangement")
        tcDistDepthRatio.Header = rm.GetString("LBL_SeparationDepth")
        btnOK.Text = rm.GetString("LBL_OK")
        btnCancel.Text = rm.GetString("LBL_Cancel")
        Me.Text = rm.GetString("LBL_ImportBoreholeValues")
        Call InitDBList()
    End Sub

    Private Sub InitDBList()
        tvaBoreholeTypes.SuspendLayout()
        ' The model is detached while it is cleared and refilled, and then attached again after
        ' the read loop.
        tvaBoreholeTypes.Model = Nothing
        mdlBoreholeTypeField.Nodes.Clear()

        Dim connB As String = "Uri=file:" & gfuncDB
        Using conn As New SQLite.SQLiteConnection(connB)
            conn.Open()

            ' Rows are ordered by borehole count, which sets the list order until a column is
            ' sorted.
            Dim sqlB As String = "SELECT b.BoreholeID, b.NumberBoreholes, b.Arrangement, b.DistanceOverDepth FROM Borehole b ORDER BY b.NumberBoreholes"

            Dim cmdB As New SQLite.SQLiteCommand(sqlB, conn)
            Dim rtB As SQLite.SQLiteDataReader = cmdB.ExecuteReader()
            Do While rtB.Read()
                ' The ID and count are read as 16-bit integers and the ratio as a float; the node
                ' keeps them for sorting and import.
                Dim node As New BoreholeTypeNode(rtB.GetInt16(0), rtB.GetInt16(1), rtB.GetString(2), rtB.GetFloat(3))
                mdlBoreholeTypeField.Nodes.Add(node)
            Loop
            tvaBoreholeTypes.Model = mdlBoreholeTypeField
            conn.Close()
        End Using
        tvaBoreholeTypes.ResumeLayout()
    End Sub

    Private Function DoImport() As Integer
        Try
            ' The ratio is set before any lookup, so it changes even when the import then fails.
            tpdBorehole.GfunctionReferenceRatio = 0.0005

            Dim connB As String = "Uri=file:" & gfuncDB
            Using conn As New SQLite.SQLiteConnection(connB)
                conn.Open()
                ' btnOK_Click has already made sure that a node is selected, and its Tag holds the
                ' BoreholeTypeNode.
                Dim selectedBoreholeType As BoreholeTypeNode = CType(tvaBoreholeTypes.SelectedNode.Tag, BoreholeTypeNode)
                Dim confirmCmd As New SQLite.SQLiteCommand("SELECT b.BoreholeID, b.NumberBoreholes, b.Arrangement, b.DistanceOverDepth FROM Borehole b WHERE b.BoreholeID = @BID", conn)
                confirmCmd.Parameters.AddWithValue("@BID", selectedBoreholeType.BoreholeTypeID)
                Dim confirmRt = confirmCmd.ExecuteReader()
                ' If the ID is no longer in the table, -1 is returned and the count and points are
                ' left untouched.
                If confirmRt.Read = False Then
                    MsgBox(rm.GetString("LBL_UnableToFindRecordForBoreholeType"))
                    conn.Close()
                    Return -1
                End If

                tpdBorehole.NumBoreholes = selectedBoreholeType.NumBoreholes

                ' Old points are cleared so an earlier import is not mixed in, and ordering by
                ' LogTime adds points in rising time.
                tpdBorehole.Gfunction.Clear()
                Dim pointCMD As New SQLite.SQLiteCommand("SELECT g.LogTime, g.GValue FROM Borehole b JOIN GFunction g ON b.BoreholeID = g.Borehole_BoreholeID WHERE b.BoreholeID = @BID ORDER BY g.LogTime", conn)
                pointCMD.Parameters.AddWithValue("@BID", selectedBoreholeType.BoreholeTypeID)


                Dim pointRT = pointCMD.ExecuteReader()

                Do While pointRT.Read()
                    tpdBorehole.Gfunction.AddPoint(pointRT.GetFloat(0), pointRT.GetFloat(1))
                Loop

                conn.Close()
            End Using
            Return 0
        Catch ex As Exception
            MsgBox(rm.GetString("STR_ErrorOccurredDuringComponentImport") & vbCrLf & ex.Message)
            Return -1
        End Try
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If tvaBoreholeTypes.SelectedNodes.Count < 1 Then
            MsgBox(rm.GetString("LBL_YouMustSelectBoreholeDataToImport"))
            Return
        End If

        ' A non-zero result means the import failed, so the dialog stays open for another choice.
        If DoImport() <> 0 Then
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancelling skips DoImport, so tpdBorehole is not changed.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Column 0 sorts by count, 1 by arrangement text and 2 by ratio; any other column or
    ''' SortOrder.None returns False and leaves the model as it was.
    ''' </summary>
    Private Function SortDatabaseColumn(_c As Integer, _o As SortOrder) As Boolean

        Dim SortedList As IOrderedEnumerable(Of Node) = Nothing
        Select Case _o
            Case SortOrder.Ascending
                Select Case _c
                    Case 0
                        SortedList = mdlBoreholeTypeField.Nodes.OrderBy(Function(x) DirectCast(x, BoreholeTypeNode).NumBoreholes)
                    Case 1
                        SortedList = mdlBoreholeTypeField.Nodes.OrderBy(Function(x) DirectCast(x, BoreholeTypeNode).Arrangement)
                    Case 2
                        SortedList = mdlBoreholeTypeField.Nodes.OrderBy(Function(x) DirectCast(x, BoreholeTypeNode).DistDepthRatio)
                    Case Else
                        Return False
                End Select
            Case SortOrder.Descending
                Select Case _c
                    Case 0
                        SortedList = mdlBoreholeTypeField.Nodes.OrderByDescending(Function(x) DirectCast(x, BoreholeTypeNode).NumBoreholes)
                    Case 1
                        SortedList = mdlBoreholeTypeField.Nodes.OrderByDescending(Function(x) DirectCast(x, BoreholeTypeNode).Arrangement)
                    Case 2
                        SortedList = mdlBoreholeTypeField.Nodes.OrderByDescending(Function(x) DirectCast(x, BoreholeTypeNode).DistDepthRatio)
                    Case Else
                        Return False
                End Select
            Case Else
                Return False
        End Select

        ' OrderBy reads all nodes when the loop starts, so moving each to the end in turn leaves
        ' them sorted. For counts 4,1,2 sorted ascending: 4,2,1, then 4,1,2, then 1,2,4.
        For Each Node As BoreholeTypeNode In SortedList
            mdlBoreholeTypeField.Nodes.Remove(Node)
            mdlBoreholeTypeField.Nodes.Add(Node)
        Next

        tvaBoreholeTypes.Update()
        Return True

    End Function

    ''' <summary>
    ''' The header's SortOrder holds the direction for the next click: None or Ascending sorts
    ''' ascending and then flips to Descending, so repeated clicks alternate.
    ''' </summary>
    Private Sub tvaBoreholeTypes_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaBoreholeTypes.ColumnClicked
        Select Case e.Column.SortOrder
            Case SortOrder.None, SortOrder.Ascending
                If (SortDatabaseColumn(e.Column.Index, SortOrder.Ascending)) Then
                    e.Column.SortOrder = SortOrder.Descending
                End If
            Case SortOrder.Descending
                If (SortDatabaseColumn(e.Column.Index, SortOrder.Descending)) Then
                    e.Column.SortOrder = SortOrder.Ascending
                End If
        End Select
    End Sub
End Class
