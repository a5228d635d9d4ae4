' Holds state shared across the add-in: the active T3D document and one app instance, which other
' code reads through this module. Helpers derive the project XML path from the active document,
' block until a file exists and is not open elsewhere, and turn daylight enum values into display
' labels.
Imports System.Runtime.InteropServices
Imports EDSL.Controls
Imports TAS3D

<ComVisible(False)>
Public Module TasUserPeerGlobals
    Private _t3dActiveDoc As T3DDocument
    Public Property T3dActiveDoc() As T3DDocument
        Get
            Return _t3dActiveDoc
        End Get
        Set
            _t3dActiveDoc = Value
        End Set
    End Property
    Public theApp As TasUserPeerApp = New TasUserPeerApp

    Public Function GetProjectPathFromT3DActiveDoc() As String
        ' Needs T3dActiveDoc to be set first. Replace swaps every ".t3d" in the path, not just the
        ' ending, so "C:\a.t3d" becomes "C:\a.xml".
        Return T3dActiveDoc.filePath.Replace(".t3d", ".xml")
    End Function
    ''' <summary>
    ''' Blocks the calling thread, polling once a second with no time limit, and shows a message box
    ''' every 10 failed polls.
    ''' </summary>
    Public Function checkFileAccessible(ByVal t3dpath As String)
        Dim iVar As Integer
        Do While Not IO.File.Exists(t3dpath)
            System.Threading.Thread.Sleep(1000)
            iVar += 1
            If iVar = 10 Then
                iVar = 0
                MsgBox("File " & t3dpath & ". Does not exist.")
            End If
        Loop
        ' iVar carries over from the wait above, so if that loop ended at 7, the first "Cannot
        ' open" prompt comes after 3 seconds, not 10.
        If IO.File.Exists(t3dpath) Then
            Do While FileAccess.IsFileOpen(t3dpath)
                System.Threading.Thread.Sleep(1000)
                iVar += 1
                If iVar = 10 Then
                    iVar = 0
                    MsgBox("Cannot open file " & t3dpath)
                End If
            Loop
        End If
        ' The return value is always 0, so callers learn nothing from it.
        Return 0
    End Function

    Public Function DaylightAccuracyTypeToString(ByVal type As DaylightAccuracyType) As String
        ' Any enum value not listed below returns an empty string.
        Dim result As String = ""
        Select Case type
            Case DaylightAccuracyType.DaylightAccuracyType_NoBounce
                result = "No Reflection Bounce"
            Case DaylightAccuracyType.DaylightAccuracyType_OneBounce
                result = "One Reflection Bounce"
            Case DaylightAccuracyType.DaylightAccuracyType_Free
                result = "Reflection Convergance for Preview"
            Case DaylightAccuracyType.DaylightAccuracyType_Standard
                result = "Reflection Convergance for Daylight Factors"
            Case DaylightAccuracyType.DaylightAccuracyType_Accurate
                result = "Reflection Convergance for Detailed Analysis"
        End Select
        Return result
    End Function

    Public Function DaylightSkyCloudinessToString(ByVal type As DaylightSkyCloudiness) As String
        Dim result As String = ""
        Select Case type
            Case TAS3D.DaylightSkyCloudiness.DaylightSkyCloudiness_Overcast
                result = "Overcast"
            Case TAS3D.DaylightSkyCloudiness.DaylightSkyCloudiness_Clear
                result = "Clear"
            Case TAS3D.DaylightSkyCloudiness.DaylightSkyCloudiness_Intermediate
                result = "Intermediate"
            Case TAS3D.DaylightSkyCloudiness.DaylightSkyCloudiness_Uniform
                result = "Uniform"
        End Select
        Return result

    End Function
End Module
