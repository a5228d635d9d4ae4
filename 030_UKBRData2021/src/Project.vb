' Part of the Project class: a fixed activity ID range, the current file version, process-wide
' mode and country settings, per-instance description and run fields, and shared slots for a
' saving project and a serialise lock.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Partial Public Class Project
    Implements TPDx2021.IXmlSerialise
    Public Const FirstActivityID As Integer = 1000
    Public Const FinalActivityID As Integer = 1320
    Public Shared ReadOnly Property NoOfActivites
        Get
            ' With the constants above, this returns 1320 - 1000 = 320.
            Return FinalActivityID - FirstActivityID
        End Get
    End Property

#Region "Version code"
    Public Const CurrentFileVersion As FileVersionEnum = FileVersionEnum.v9_5_7
#End Region

#Region "Import properties"

#End Region '#Import properties

#Region "Fields"
    Private DescriptionField As String
    Private myProjectField As Project
    Private CurrentRunField As Run
    'Import data
#End Region '#Fields

#Region "Version code"
    ''' <summary>
    ''' These are Shared, so one value applies to every Project in the process.
    ''' </summary>
    Public Shared bModular As Boolean = False
    Public Shared bOldModular As Boolean = False
    Public Shared Country As CountryType = CountryType.England
    Public Shared iVersion As Integer = 12
    Public Shared AutomatedTest As Boolean = False
#End Region

#Region "Project command code"
    Private Shared CurrentSavingProjectField As Project = Nothing


#End Region

    ''' <summary>
    ''' Created once when the class is initialised and shared by all instances.
    ''' </summary>
    Private Shared CurrentSerialiseLockField As Object = New Object

End Class
