' Exposes the tool to COM hosts. The host first calls SetPointer to hand over the TBD document,
' profiles path and paste flag, may call SpecialSettings, and then calls RunICGenTool, which opens
' the main form modally. Every handed-over value goes into shared modMisc fields where the form
' reads it, so SetPointer must run before RunICGenTool.
Imports System.Runtime.InteropServices
Imports TBD
<ComClass(ICGenApp.ClassId, ICGenApp.InterfaceId, ICGenApp.EventsId)>
Public Class ICGenApp

#Region "COM GUIDs"
    Public Const ClassId As String = "6AFCD50F-4BB8-45da-81AE-4309F1288676"
    Public Const InterfaceId As String = "B51FD036-F345-48ba-ACA2-616D96780F99"
    Public Const EventsId As String = "DBD84BB4-190A-4985-BE93-0FBA9D8C8568"
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub SetPointer(ByVal doc As TBDDocument, Optional ByVal profilesPath As String = "", Optional pasteFlag As Boolean = False)


        'set the pointer to the actove TBD document
        tbdActiveDoc = Nothing
        tbdActiveDoc = doc
        strProfilesPath = profilesPath
        bPasteFlag = pasteFlag

    End Sub

    Public Sub RunICGenTool()

        Dim tbdDoc As ITBD = tbdActiveDoc

        'check for zones
        If tbdDoc.Building.GetZone(0) Is Nothing Then
            MsgBox(modMisc.FmtStr("STR_TBDNoZonesCannotCreate"), MsgBoxStyle.OkOnly, modMisc.FmtStr("LBL_InternalConditionGenerationTool"))
            Exit Sub
        End If

        myUnitsSystem = Converter.GetGeneralSystem()
        theMainForm = New frmMain
        theMainForm.ShowDialog()
        theMainForm.Close()
        theMainForm = Nothing
        GC.Collect()

    End Sub


    Public Sub SpecialSettings(UseSpecialWorkflow As Boolean, DayTypeName As String)

        bSpecialWorkflow = UseSpecialWorkflow
        stringDayTypeName = DayTypeName
    End Sub

End Class
