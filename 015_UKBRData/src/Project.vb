' Part of a COM-exposed Project class implementing TPDx.IXmlSerialise: its COM identity, the
' newest file version, and private state for a description, Project and Run references, and a
' Karvonite object space with its model and assembly names.
Option Strict On
Imports System.Xml.Serialization
Imports System.Security.Permissions
Imports UKBRData.HelperClasses
Imports UKBRData.TransientProject
Imports UKBRData.Common
Imports Ionic.Zip
Imports MP.Karvonite

<ComClass(Project.ClassId, Project.InterfaceId, Project.EventsId)>
Partial Public Class Project
    Implements TPDx.IXmlSerialise

    Public Const CurrentFileVersion As FileVersionEnum = FileVersionEnum.v9_2_1_2

#Region "Common code with other projects (BRCM/SAP/WP/REG/since v9.2.1.2 UKBR )"
#Region "Own variables"
#End Region
#End Region

#Region "COM GUIDs"
    ''' <summary>
    ''' The ComClass attribute reads these three GUIDs, so COM clients identify the class by them.
    ''' </summary>
    Public Const ClassId As String = "c20bcdf2-4a8f-4555-9adb-90c0691992a2"
    Public Const InterfaceId As String = "8e342e5f-a6e6-47fb-b8e2-540b5ba22680"
    Public Const EventsId As String = "ccfd0111-4a70-4219-8cb8-5fb6dbdbc486"
#End Region

    Private DescriptionField As String
    Private myProjectField As Project
    Private CurrentRunField As Run

    Private Const modelName As String = "UKBRData4.kvtmodel"
    Private Const assemblyName As String = "UKBRData"
    Private osField As MP.Karvonite.ObjectSpace
    ''' <summary>
    ''' Shared, so one value serves every Project instance; it starts as Nothing.
    ''' </summary>
    Private Shared CurrentSavingProjectField As Project = Nothing

End Class
