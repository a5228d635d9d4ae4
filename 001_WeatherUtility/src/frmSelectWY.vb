' Lets the user pick one weather year from a weather document file and copies it into the owner
' form. The constructor opens the document at the given path and walks its folder tree to list
' every year's name in the combo box. On Select, the same depth-first walk finds the year by the
' chosen name. Its header fields and hourly values are then written into the owner's text boxes
' and DataTable. The document stays open while the dialog is up and is closed by Cancel or by a
' successful Select.
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Forms
Imports GALDAVIA
Imports TBD
Imports System.Data.SqlClient
Imports System.Data.OleDb


Public Class frmSelectWY
    Private twddoc As GALDAVIA.Document = New GALDAVIA.Document
    ''' <summary>
    ''' Running counter for Collection keys. It is never reset, so keys stay unique across every
    ''' recursive call.
    ''' </summary>
    Private wkey As Long = 0
    Dim theForm As Form1

    Public Sub New(frm As Form1, path As String)

        ' This call is required by the designer.
        InitializeComponent()
        Me.Text = FmtStr("LBL_SelectWeatherYear")
        btnCancel.Text = FmtStr("LBL_Cancel")
        btnSelect.Text = FmtStr("LBL_Select")

        ' Add any initialization after the InitializeComponent() call.
        theForm = frm
        twddoc.open(path)

        ComboBox1.Items.Clear()
        Dim myWeatherCol As New Collection
        ' Fills myWeatherCol depth-first: a folder's own years come first, then its child folders'
        ' years, so the list order matches the order FindWeatherYearFromName searches.
        GetAllWeatherYears(twddoc.weatherRoot, myWeatherCol)

        Dim w As GALDAVIA.WeatherYear

        For Each w In myWeatherCol
            ComboBox1.Items.Add(w.name)
        Next

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        twddoc.close()
        Me.Close()

    End Sub

    Private Sub GetAllWeatherYears(myFolder As GALDAVIA.WeatherFolder, ByRef WeatherCol As Collection)


        Dim i As Long = 1
        ' Folder indexes start at 1, and the loop stops at the first index that returns Nothing.
        While (myFolder.weatherYears(i) IsNot Nothing)

            wkey = wkey + 1
            ' Str puts a leading space before positive numbers, so Trim gives keys such as k1 and
            ' k2; Collection.Add throws on a duplicate key.
            WeatherCol.Add(myFolder.weatherYears(i), "k" & Trim(Str(wkey)))

            i += 1

        End While

        i = 1
        While (myFolder.childFolders(i) IsNot Nothing)
            GetAllWeatherYears(myFolder.childFolders(i), WeatherCol)
            i += 1
        End While

    End Sub
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click


        Dim w As GALDAVIA.WeatherYear = Nothing
        If ComboBox1.Text = "" Then
            MsgBox(FmtStr("STR_NothingSelected"), MsgBoxStyle.OkOnly, FmtStr("LBL_TasWeatherUtility"))
        Else
            ' The lookup goes by name, so if two years share a name the first one met in the
            ' depth-first walk is used.
            w = FindWeatherYearFromName(twddoc.weatherRoot, ComboBox1.Text)
        End If

        If w Is Nothing Then
            MsgBox(FmtStr("STR_FailedLocateSelectedWeatherFile"), MsgBoxStyle.OkOnly, FmtStr("LBL_TasWeatherUtility"))
            ' Leaves the document and dialog open so another choice can be tried.
            Exit Sub
        End If

        theForm.tbName.Text = w.name
        theForm.tbDescription.Text = w.description
        theForm.tbLatitude.Text = w.latitude
        theForm.tbLongitude.Text = w.longitude
        theForm.tbAltitude.Text = w.altitude
        theForm.tbGroundTemp.Text = w.groundTemperature
        theForm.tbTimeZone.Text = w.timeZone
        theForm.tbYear.Text = w.year

        Dim j As Integer
        Dim wd As GALDAVIA.WeatherDay

        theForm.SuspendLayout()

        ' Needs the owner's DataTable to hold at least 8760 rows and to have columns named by the
        ' same resource keys; for example, day 2, hour 1 gives k = 24.
        For j = 1 To 365
            wd = w.weatherDays(j)

            Dim i As Integer
            For i = 1 To 24

                Dim k As Integer = (j - 1) * 24 + i - 1

                theForm.DataTable.Rows(k).Item(FmtStr("LBL_ColumnGlobalRad")) = CType(wd.globalRadiation(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_ColumnDiffuseRad")) = CType(wd.diffuseRadiation(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_CloudCover")) = CType(wd.cloudCover(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_DryBulb")) = CType(wd.dryBulb(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_RH")) = CType(wd.humidity(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_WindSpeed")) = CType(wd.windSpeed(i), Single)
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_WindDirection")) = CType(wd.windDirection(i), Single)

                ' wetbulb is calculated by Tas when we recalc, I'm not going to do the calculation here
                ' in case it needs tweeking in the future
                theForm.DataTable.Rows(k).Item(FmtStr("LBL_Wetbulb")) = ""

            Next
        Next

        theForm.ResumeLayout()

        twddoc.close()
        MsgBox(FmtStr("LBL_ImportComplete"), MsgBoxStyle.OkOnly, FmtStr("LBL_TasWeatherUtility"))
        Me.Close()

    End Sub
    Private Function FindWeatherYearFromName(myFolder As GALDAVIA.WeatherFolder, theName As String) As GALDAVIA.WeatherYear

        Dim i As Long = 1
        While (myFolder.weatherYears(i) IsNot Nothing)
            If myFolder.weatherYears(i).name = theName Then
                Return myFolder.weatherYears(i)
            End If
            i += 1

        End While

        i = 1
        While (myFolder.childFolders(i) IsNot Nothing)
            Dim ws As GALDAVIA.WeatherYear = FindWeatherYearFromName(myFolder.childFolders(i), theName)
            If ws IsNot Nothing Then
                Return ws
            End If
            i += 1
        End While

        Return Nothing
    End Function

End Class
