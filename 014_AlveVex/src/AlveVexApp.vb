Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<ComClass("54A9BAE0-8DB7-48f5-B4C9-66B601BCCD04", "BB7FE2A5-AE8B-461d-B3DD-F06497FE3B15", "428544E1-EB9E-4ff4-AF57-A2656C9B4F7E")>
Public Class AlveVexApp

    ' The ClassId, InterfaceId, and EventsId GUIDs must match
    ' their corresponding values in the .IDL file.  Boilerplate 
    ' code in the class factory code uses these GUIDs to create the
    ' correct instance of the component.

    Public Const ClassId As String = "54A9BAE0-8DB7-48f5-B4C9-66B601BCCD04"
    Public Const InterfaceId As String = "BB7FE2A5-AE8B-461d-B3DD-F06497FE3B15"
    Public Const EventsId As String = "428544E1-EB9E-4ff4-AF57-A2656C9B4F7E"

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters or other Sub New defined.

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Must be called before each Run tool or UpdateAllLua, because the Run tools clear this
    ''' reference once their form closes.
    ''' </summary>
    Public Sub SetPointer(ByVal doc As TPD.TPDDoc)

        tpdActiveDoc = Nothing

        tpdActiveDoc = doc


    End Sub
    Public Sub RunAshraeFansTool()

        Dim airSideForm As New FormAirSide
        theAirSideForm = airSideForm

        Call modMain.ImportAirsideStuff(tpdActiveDoc)


        airSideForm.ShowDialog()
        ' The form's FormClosed handler has already cleared theAirSideForm.
        airSideForm.Dispose()


        theAirSideForm = Nothing

        ' Once cleared, SetPointer must be called again before the next run.
        tpdActiveDoc = Nothing
        GC.Collect()


    End Sub

    Public Sub RunNPOPlantEfficiencyTool()

        Dim plantForm As New formPlant
        thePlantForm = plantForm


        Call modMain.ImportPlantStuff(tpdActiveDoc)

        plantForm.ShowDialog()
        plantForm.Dispose()


        thePlantForm = Nothing

        tpdActiveDoc = Nothing

        GC.Collect()


    End Sub


    ''' <summary>
    ''' Recomputes fan power, heat recovery and plant efficiency, then writes the results to the
    ''' model without showing a form. Unlike the Run tools, it leaves the document reference set
    ''' afterwards.
    ''' </summary>
    Public Sub UpdateAllLua()

        Call modMain.ImportAirsideStuff(tpdActiveDoc)
        Call modMain.ImportPlantStuff(tpdActiveDoc)


        For Each thisSys As clsBaselineSystem In thisSystemList
            Call modMain.CalcAshraeSFP(thisSys)
        Next

        For Each thisExch As clsExchangerInfo In thisExchList
            Call modMain.CheckEnableBaselineHR(thisExch)
        Next

        'Plant
        For Each thisPlantEq As clsPlantEquipment In thisPlantEqList
            Call thisPlantEq.CalcPlantEff()
        Next

        Call modMain.ApplyAirsideDataStore()
        Call modMain.ApplyPlantDataStore()
        Call modMain.ApplyFanChangesToTPD()
        Call modMain.ApplyExchangerChangesToTPD()
        Call modMain.ApplyPlantChangesToTPD()


    End Sub


End Class
