' Upgrades a TBD building file on a BackgroundWorker. It backs the file up and swaps each internal
' condition whose name ends in _v5.2.7 or _v5.2.4 for the same-named _v6.1.b condition from a
' read-only TIC database, moving its day types and zones across. If the weather year's checksum is
' not recognised, it looks for a matching weather year in a GALDAVIA database and adds it, then
' saves. Steps 1–8 are shown on a progress bar and label. Callers construct the object and call
' Run, then read ThreadResult, ThreadMessage and the weather fields once EvolveComplete fires.
Imports UKBRData2021.Functions
Imports System.IO
Imports System.Text.RegularExpressions
Imports UKBRData2021
Imports CYDAFEN.ReportGenerator

Class EvolveTBDThread
    Inherits Object

    Private WithEvents TheThread As System.ComponentModel.BackgroundWorker
    Private sourceField As String
    ''' <summary>
    ''' Held as Object and set through late binding, so any object with a writable Text property can
    ''' show the step text.
    ''' </summary>
    Private labelField As Object
    Private progField As ProgressBar
    Private treeField As TreeView
    Public projField As Project
    ''' <summary>
    ''' ThreadResult and ThreadMessage are the only failure report, because DoWork catches every
    ''' exception and turns it into Abort plus the exception message.
    ''' </summary>
    Public ThreadResult As DialogResult = DialogResult.OK
    Public ThreadMessage As String = ""
    Public Event EvolveComplete()
    ''' <summary>
    ''' Set only when the weather step finds and copies a matching year; OriginalWeatherName is set
    ''' whenever the building had a weather year during that step.
    ''' </summary>
    Public WeatherWasSuccessfullyUpdated As Boolean = False
    Public OriginalWeatherName As String = Nothing

    ''' <summary>
    ''' Thrown when the GALDAVIA database will not open, so the general catch reports it through
    ''' ThreadMessage.
    ''' </summary>
    <Serializable()>
    Private Class WeatherDatabaseException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    Public Sub New(ByVal source As String, ByVal proj As Project, ByVal lbl As Object, ByVal prog As ProgressBar, ByVal tree As TreeView)
        MyBase.New()
        sourceField = source
        projField = proj
        labelField = lbl
        progField = prog
        treeField = tree
        TheThread = New Global.System.ComponentModel.BackgroundWorker()
        Me.TheThread.WorkerReportsProgress = True
    End Sub

    ''' <summary>
    ''' Resets ThreadResult so that a second run does not keep an earlier Abort.
    ''' </summary>
    Public Sub Run()
        ThreadResult = DialogResult.OK
        TheThread.RunWorkerAsync()
    End Sub

    Private Sub evolveTBDthread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles TheThread.DoWork
        Dim newTBD As TBD.TBDDocument = Nothing
        Dim newTIC As TIC.Document = Nothing
        Try
            TheThread.ReportProgress(1, "Backing up old TBD file")

            If (Not EDSL.Controls.FileAccess.TryOpenFile(sourceField)) Then Throw New Exception("Cannot open TBD file")

            ' File.Copy without overwrite throws IOException once a .orig exists, so the first
            ' backup is kept across repeated runs.
            Try
                File.Copy(sourceField, sourceField + ".orig")
            Catch ex As IOException
                'No action needed.
            End Try

            TheThread.ReportProgress(2, "Opening TBD file")
            EDSL.Controls.Retry.RetryAction(Sub() newTBD = New TBD.TBDDocument, 5, 100)
            newTBD.open(sourceField)

            TheThread.ReportProgress(3, "Obtaining Internal Conditions")
            Dim TBDICs As New List(Of TBD.InternalCondition)

            ' Internal conditions are read by index from 0 until GetIC returns Nothing.
            Dim j As Int32 = 0
            Dim ic As TBD.InternalCondition = newTBD.Building.GetIC(j)
            Do Until ic Is Nothing
                If ic.name.EndsWith("_v5.2.7") Or ic.name.EndsWith("_v5.2.4") Then
                    TBDICs.Add(ic)
                End If
                j += 1
                ic = newTBD.Building.GetIC(j)
            Loop

            TheThread.ReportProgress(4, "Opening New TIC database")
            Dim TICPath As String = Application.UserAppDataRegistry.GetValue("NCMTICDatabase2021", "")
            If (Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(TICPath, frmMain.AutomatedTest)) Then Throw New Exception("Cannot open IC database")
            EDSL.Controls.Retry.RetryAction(Sub() newTIC = New TIC.Document, 5, 100)
            newTIC.openReadOnly(TICPath)

            TheThread.ReportProgress(5, "Replacing Internal Conditions")
            Dim missingNewIC As New List(Of String)
            ' The group captures the suffix, e.g. "Office_v5.2.7" gives "_v5.2.7", so the lookup
            ' below asks for "Office_v6.1.b".
            Dim versionRegex As New Regex(".*(_v5\.2\.[0-9])$")
            For Each k In TBDICs
                If Not versionRegex.IsMatch(k.name) Then Throw New IO.InvalidDataException(k.name + " replacement not found")
                Dim ver As String = versionRegex.Match(k.name).Groups(1).Value
                ' Replace swaps every occurrence of the suffix text in the name, not only the
                ' trailing one.
                Dim newIC As TIC.InternalCondition = newTIC.GetInternalCondition(k.name.Replace(ver, "_v6.1.b"))
                ' Names with no 6.1.b match are only recorded here; their old conditions are still
                ' removed below.
                If newIC Is Nothing Then
                    missingNewIC.Add(k.name)
                Else
                    ' The new condition enters the building through global memory, and then takes
                    ' over the old one's day types and zones.
                    Dim icGlobalMem = newTIC.ToGlobalMem(newIC)
                    Dim addedIC As TBD.InternalCondition = newTBD.Building.AddInternalConditionFromGlobal(icGlobalMem)
                    Dim i As Integer = 0
                    Dim dt As TBD.dayType = k.GetDayType(i)
                    Do Until dt Is Nothing
                        addedIC.SetDayType(dt, True)
                        i += 1
                        dt = k.GetDayType(i)
                    Loop
                    i = 0
                    Dim Zne As TBD.zone = k.GetZone(i)
                    Do Until Zne Is Nothing
                        Zne.AssignIC(addedIC, True)
                        i += 1
                        Zne = k.GetZone(i)
                    Loop
                End If
            Next

            TheThread.ReportProgress(6, "Removing old internal conditions")
            ' j advances only when a condition is kept, so after a removal the same index is read
            ' again.
            j = 0
            ic = newTBD.Building.GetIC(j)
            Do Until ic Is Nothing
                If ic.name.EndsWith("_v5.2.7") OrElse ic.name.EndsWith("_v5.2.4") Then
                    newTBD.Building.RemoveIC(j)
                Else
                    j += 1
                End If
                ic = newTBD.Building.GetIC(j)
            Loop
            TBDICs.Clear()
            ic = Nothing

            TheThread.ReportProgress(7, "Updating Weather")

            ' Unknown means the current weather data is not a recognised file, so a replacement is
            ' attempted.
            If GetWeatherFromChecksum(newTBD.Building.GetWeatherYear.CalculateDataChecksum) = WeatherFileEnum.Unknown Then
                Dim galdaviaPath As String = Application.UserAppDataRegistry.GetValue("CIBSE2016TRYDatabase", "")

                Dim weatherDoc = New GALDAVIA.Document
                If Not weatherDoc.openReadOnly(galdaviaPath) Then Throw New WeatherDatabaseException

                Try
                If newTBD.Building.GetWeatherYear IsNot Nothing Then
                    OriginalWeatherName = newTBD.Building.GetWeatherYear.name
                    ' Yields Nothing when the name does not fit the TRY pattern or names no known
                    ' file, and then FindWeatherYear is given Nothing.
                    Dim checksum As String = GetWeatherChecksumFrom2006Name(OriginalWeatherName)
                    Dim galdaviaFolder As GALDAVIA.WeatherFolder = weatherDoc.weatherRoot
                    Dim year As GALDAVIA.WeatherYear = FindWeatherYear(galdaviaFolder, checksum)

                    If year IsNot Nothing Then
                        GALDAVIAWeather.CopyWeather(year, newTBD.Building.AddWeatherYear)
                        WeatherWasSuccessfullyUpdated = True
                    End If
                End If
                Finally
                    weatherDoc.close()
                End Try
            End If

            ' Saving comes before the missing-condition check, so the file is written even when
            ' that check then aborts.
            TheThread.ReportProgress(8, "Saving")
            newTBD.save()
            newTBD.close()
            newTBD = Nothing
            newTIC.close()
            newTIC = Nothing

            ' Thrown on purpose so that the catch sets Abort and hands the caller a message
            ' listing every unreplaced name.
            If missingNewIC.Count > 0 Then
                Dim msg As String = "The following internal conditions do not have direct replacements:"
                For Each icx In missingNewIC
                    msg += vbCrLf + icx
                Next
                msg += vbCrLf + vbCrLf + "Open the source TBD now and assign appropriate internal condition(s) from the 6.1.b database. Press OK when you have finished assigning internal conditions to continue."
                Throw New IO.InvalidDataException(msg)
            End If

        Catch ex As Exception
            ThreadResult = DialogResult.Abort
            ThreadMessage = ex.Message
            Try
                If newTIC IsNot Nothing Then newTIC.close()
            Catch
            End Try
            Try
                If newTBD IsNot Nothing Then newTBD.close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' "(.*) TRY" is case-insensitive and greedy, so "London TRY" gives "london", which is then
    ''' mapped to a weather file and its checksum.
    ''' </summary>
    Private Function GetWeatherChecksumFrom2006Name(name As String) As String
        Dim tryRegex As New Regex("(.*) TRY", RegexOptions.IgnoreCase)
        If Not tryRegex.IsMatch(name) Then Return Nothing
        Dim wFileEnum As WeatherFileEnum = StringToWeatherFile(tryRegex.Match(name).Groups(1).Value.ToLower)
        If wFileEnum = WeatherFileEnum.Unknown Then Return Nothing
        Return GetChecksumForWeather(wFileEnum)
    End Function

    ''' <summary>
    ''' Depth-first search: first the years in this folder, then each child folder recursively; the
    ''' first year with an equal checksum wins. Both collections are read from index 1 until Nothing
    ''' is returned.
    ''' </summary>
    Private Function FindWeatherYear(folder As GALDAVIA.WeatherFolder, checksum As String) As GALDAVIA.WeatherYear
        Dim n As Integer = 1
        Dim year As GALDAVIA.WeatherYear = Nothing
        year = folder.weatherYears(n)
        Do Until year Is Nothing
            n += 1
            If String.Compare(checksum, year.CalculateDataChecksum) = 0 Then
                Return year
            End If
            year = folder.weatherYears(n)
        Loop
        Dim m As Integer = 1
        Dim cfolder As GALDAVIA.WeatherFolder = folder.childFolders(m)
        Dim outYear As GALDAVIA.WeatherYear
        Do Until cfolder Is Nothing
            m += 1
            outYear = FindWeatherYear(cfolder, checksum)
            If outYear IsNot Nothing Then Return outYear
            cfolder = folder.childFolders(m)
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Raised through the BackgroundWorker's synchronization context, which lets the worker update
    ''' controls; a value outside the bar's Minimum–Maximum range throws.
    ''' </summary>
    Private Sub evolveTBDObject_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles TheThread.ProgressChanged
        progField.Value = e.ProgressPercentage
        labelField.Text = e.UserState
    End Sub

    ''' <summary>
    ''' Raised whether or not the work succeeded; listeners check ThreadResult.
    ''' </summary>
    Private Sub evolveTBDObject_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TheThread.RunWorkerCompleted
        RaiseEvent EvolveComplete()
    End Sub
End Class
