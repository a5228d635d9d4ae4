Imports EDSL.Controls
''' <summary>
''' Dta model for current Shading processing session
''' </summary>
Public Class ShadingModel

    Public Property WzdData As WizardData

    ''' <summary>
    ''' TUP computer working directory which actually is the D:\CalcOut directory
    ''' </summary>
    Public Property WrkDir As String

    Public Property t3dMasterCopy As String
    Public Property tbdMasterCopy As String

    ''' <summary>
    ''' collection of ShadingCalcObject which holds relevant Shading calulation properties
    ''' </summary>
    Public Property CalcObjCol As New Collection(Of CalcObj)

    Public Sub ClearAll()
        WzdData = Nothing

        WrkDir = ""

        CalcObjCol.Clear()

    End Sub

    ''' <summary>
    ''' Polls once a second, blocking the caller. The counter is shared by both waits: a file found
    ''' after 4 polls leaves 6 polls for it to be closed.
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
    ''' Returns True for an empty collection and stops at the first unfinished item. A CalcObj
    ''' without a WorkerItem makes this throw.
    ''' </summary>
    Public Function isShadingCalcComplete() As Boolean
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
