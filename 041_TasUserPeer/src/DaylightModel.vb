Imports EDSL.Controls
''' <summary>
''' Dta model for current Daylight Factor processing session
''' </summary>
Public Class DaylightModel
    Public Property WzdData As WizardData
    ''' <summary>
    ''' TUP computer working directory which actually is the D:\CalcOut directory
    ''' </summary>
    Public Property WrkDir As String

    Public Property t3dMasterCopy As String
    ''' <summary>
    ''' collection of DaylightCalcObject which holds relevant Daylight Factor calulation properties
    ''' </summary>
    Public Property CalcObjCol As New Collection(Of CalcObj)

    ''' <summary>
    ''' List of the Included zones groups for each Scheme Category.
    ''' It is used for Calcfolder creation on the Peer computers
    ''' </summary>
    Public Property IncludedZonesGroup As New List(Of IncludeZones)

    Public Sub ClearAll()
        WzdData = Nothing
        WrkDir = ""
        t3dMasterCopy = ""
        CalcObjCol.Clear()

    End Sub

    ''' <summary>
    ''' Polls once a second and blocks the calling thread. One counter covers both waits, about ten
    ''' polls in all: if the file appears after 3 polls, only 7 remain for it to be released.
    ''' </summary>
    Private Function isFileUnlocked(ByVal filePath As String) As Boolean
        Dim count As Integer

        'Wait for File to be created
        While IO.File.Exists(filePath) = False
            System.Threading.Thread.Sleep(1000)
            count += 1
            If count = 10 Then
                'Failed to find file
                count = 0
                MsgBox("File " & filePath & ". Does not exist.")
                Return False
            End If
        End While

        'Test if File is in use
        If IO.File.Exists(filePath) Then
            While FileAccess.IsFileOpen(filePath)
                System.Threading.Thread.Sleep(1000)

                count += 1
                If count = 10 Then
                    count = 0
                    MsgBox("Cannot open file " & filePath)
                    Return False
                End If
            End While
        End If

        Return True

    End Function

    ''' <summary>
    ''' True when every item's worker has finished, and also when the collection is empty. Stops at
    ''' the first unfinished item. Each item needs a WorkerItem set, or this throws.
    ''' </summary>
    Public Function isDaylightCalcComplete() As Boolean
        Dim retVal As Boolean = True

        Dim I As CalcObj

        For Each I In CalcObjCol
            If Not I.WorkerItem.isFinished Then
                retVal = False
                Exit For

            End If
        Next

        Return retVal

    End Function

End Class
