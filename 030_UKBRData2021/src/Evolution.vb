Imports System.IO
Imports System.Reflection

Imports TBD
Imports TPDx2021

Imports CYDAFEN.ReportGenerator

Imports Ionic.Zip


''' <summary>
''' Result of EvolveRequired. Both flags start True, and WeatherName stays Nothing until a weather
''' year has been read.
''' </summary>
Public Class TBDEvolveInfo
    Public HasNewICs As Boolean = True
    Public HasNewWeather As Boolean = True
    Public WeatherName As String = Nothing
End Class
''' <summary>
''' Thrown by EvolveRequired when the building has no weather year, so callers can tell that case
''' apart from other failures.
''' </summary>
<Serializable()>
Public Class NoWeatherException : Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
Public Module Evolution
    'Evolves project file if necessary, returns the evolved path
    '(or original path if the passed path did not need evolving)
    Public Function EvolveIfNecessary(path As String, ExecutablePath As String) As String
        ' Any other extension comes back unchanged, so callers can always use the returned path.
        If (Not NeedsEvolving(path)) Then
            Return path
        End If
        Select Case GetExtensionLower(path)
            ' A .tplp file goes through both steps, e.g. "a.tplp" -> "a.tplp2013" -> "a.tplp2021".
            Case ".tplp"
                path = EvolveTPLP(path, ExecutablePath)
                Return EvolveTPLP2013(path)
            Case ".tplp2013"
                Return EvolveTPLP2013(path)
            Case Else
                Return path
        End Select
    End Function

    ''' <summary>Checks whether the project file is already at the newest UKBR version, based
    ''' on the contents of the accompanying TBD file.
    ''' Throws an exception if the TBD file cannot be found or if it doesn't contain
    ''' a weather file.</summary>
    Public Function EvolveRequired(path As String) As Threading.Tasks.Task(Of TBDEvolveInfo)
        ' The work runs on a thread-pool task, and the exceptions below fault the returned task.
        Return Threading.Tasks.Task.Run(Function()
                                  Dim TBD As New TBD.TBDDocumentClass
                                  If (TBD.openReadOnly(path) = 0) Then
                                      Throw New Exception("Couldn't open TBD file; is it locked?")
                                  End If
                                  Dim EI As New TBDEvolveInfo
                                  ' Only the first internal condition of the first zone decides
                                  ' HasNewICs.
                                  Dim firstICname = TBD.Building.GetZone(0).GetIC(0).name
                                  EI.HasNewICs = firstICname.EndsWith("_v6.1.b")
                                  Dim WY = TBD.Building.GetWeatherYear()
                                  'In theory, it's always legal to set weather=Nothing, but 
                                  '1. this happens when opening someone else's projects.
                                  '2. It sort of matters when using our evolution tool because without 
                                  '   weather we cannot calculate results. So the safe thing here is to 
                                  '   throw and let the user do the evolution in UKBR by hand
                                  If WY Is Nothing Then Throw New NoWeatherException()
                                  ' Weather counts as new only when its data checksum maps to a
                                  ' known WeatherFileEnum value.
                                  EI.HasNewWeather = Functions.GetWeatherFromChecksum(WY.CalculateDataChecksum()) <> WeatherFileEnum.Unknown
                                  EI.WeatherName = WY.name
                                  TBD.close()
                                  If Runtime.InteropServices.Marshal.IsComObject(TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(TBD)
                                  Return EI
                              End Function)

    End Function


    ''' <summary>Checks if the file at the passed path is of a form that needs 
    '''converting from an old version to a newer version (and
    ''' can sensibly be converted) This is currently only true
    ''' for TPLP files of any type</summary>
    Public Function NeedsEvolving(path As String) As Boolean
        Dim ext = GetExtensionLower(path)
        ' Comparison is on the lower-cased extension, so ".TPLP" also counts.
        Return (GetExtensionLower(path) = ".tplp") Or (ext = ".tplp2013")
    End Function

    ''' <summary> Converts a TPLP file to TPLP2013 format. For this to succeed, the program
    ''' will try to find the UKBRDatadll in the current working directory
    ''' or (failing that) in the same directory as the executable, passed
    ''' as the ExecutablePath parameter </summary>
    ''' <returns>The path of the converted file, ready to be read by the latest version(s) of tplp2013 files</returns>
    Private Function EvolveTPLP(fpath As String, ExecutablePath As String) As String
        ' Path.GetFullPath resolves against the working directory, so both DLLs are looked for
        ' there first and then beside the executable.
        Dim ukbrDataDllPath As String = Path.GetFullPath("UKBRData.dll")
        Dim tpdxDllPath As String = Path.GetFullPath("TPDx.dll")
        If (Not File.Exists(ukbrDataDllPath)) Then
            ' Keeps the folder of ExecutablePath including its trailing backslash, e.g.
            ' "C:\App\x.exe" -> "C:\App\UKBRData.dll".
            ukbrDataDllPath = ExecutablePath.Substring(0, ExecutablePath.LastIndexOf("\") + 1) & "UKBRData.dll"
            If (Not File.Exists(ukbrDataDllPath)) Then Throw New FileNotFoundException("UKBRData.dll file not found")
        End If

        If (Not File.Exists(tpdxDllPath)) Then
            tpdxDllPath = ExecutablePath.Substring(0, ExecutablePath.LastIndexOf("\") + 1) & "TPDx.dll"
            If (Not File.Exists(tpdxDllPath)) Then Throw New FileNotFoundException("TPDx.dll file not found")
        End If
        'Must load in a new application domain otherwise cannot unload
        'the UKBRDataDLL which will prevent the overwriting of the
        'file when it saves
        Dim dom As AppDomain = AppDomain.CreateDomain("UKBRData2010")
        Dim asn As New AssemblyName()
        asn.CodeBase = tpdxDllPath
        dom.Load(asn)
        Dim tplpFile As AssemblyName = New AssemblyName()
        tplpFile.CodeBase = ukbrDataDllPath
        Dim proj As Assembly = dom.Load(tplpFile)
        ' GetTypes throws if any type in the assembly cannot be loaded, so a broken DLL fails here
        ' before Export runs.
        proj.GetTypes()
        Dim Project As Object = proj.CreateInstance("UKBRData.Project") 'don't write class type here as it wont compile in any later versions.
        ' Late-bound call. The converted file is expected at the original path with "2013"
        ' appended.
        Project.Export(fpath)
        fpath &= "2013"
        AppDomain.Unload(dom)
        Return fpath
    End Function

    Private Function EvolveTPLP2013(ByVal fpath As String) As String
        ' e.g. "a.tplp2013" -> "a.tplp2021". Only this copy is rewritten, never the source file.
        Dim ConvertedPath As String = Path.ChangeExtension(fpath, ".tplp2021")
        ' An existing conversion is never overwritten.
        If (File.Exists(ConvertedPath)) Then
            Throw New Exception($"The following file:{vbCrLf}{fpath}{vbCrLf}{vbCrLf}Has already been converted for use in the UKBR2021 studio.")
        End If
        File.Copy(fpath, ConvertedPath)
        fpath = ConvertedPath

        ' GetTempFileName creates an empty file, which is why FileMode.Open below succeeds.
        Dim temppath As String = Path.GetTempFileName
        Try
            Using zip As ZipFile = ZipFile.Read(fpath)
                Using oldmemstream As New MemoryStream(),
                newfilestream As New FileStream(temppath, System.IO.FileMode.Open)
                    Dim writer As New StreamWriter(newfilestream)
                    zip("database").Extract(oldmemstream)
                    ' Rewind so RenameClasses reads the extracted entry from its start.
                    oldmemstream.Seek(0, SeekOrigin.Begin)
                    TPDx2021.Evolution.RenameClasses(oldmemstream, writer)
                    ' Rewind so the new entry takes the rewritten data from its start.
                    newfilestream.Seek(0, SeekOrigin.Begin)
                    zip.RemoveEntry("database")
                    zip.AddEntry("database", newfilestream)
                    ' Save must stay inside the Using block, because DotNetZip reads the added
                    ' stream when saving, not when adding.
                    zip.Save()
                End Using
            End Using
        Catch e As Exception
            ' Errors are shown to the user, the unconverted copy is removed and the error is
            ' thrown on, so ConvertedPath is returned only after a conversion.
            MsgBox($"Error Opening File: {e.Message}")
            File.Delete(ConvertedPath)
            Throw
        Finally
            ' The temp file is removed on success and on failure.
            File.Delete(temppath)
        End Try
        Return ConvertedPath
    End Function

    Private Function GetExtensionLower(fpath As String) As String
        Return Path.GetExtension(fpath).ToLower()
    End Function
End Module
