' Connects the active TPD document to the module-level lists of systems, exchangers and plant
' equipment. SetPointer stores the document, ImportAll fills the lists from it, CalculateAll
' reruns each item's calculation, and ClearAll drops the document and empties the lists.
Imports TPD

Public Class clsDataGrabber
    Public ReadOnly Property Systems() As List(Of clsBaselineSystem)
        Get
            Return thisSystemList
        End Get
    End Property
    Public ReadOnly Property Exchangers() As List(Of clsExchangerInfo)
        Get
            Return thisExchList
        End Get
    End Property
    Public ReadOnly Property PlantEquipment() As List(Of clsPlantEquipment)
        Get
            Return thisPlantEqList
        End Get
    End Property

    Public Sub SetPointer(doc As TPDDoc)
        tpdActiveDoc = Nothing
        tpdActiveDoc = doc
    End Sub
    ''' <summary>
    ''' Both imports read tpdActiveDoc, so SetPointer has to run first.
    ''' </summary>
    Public Sub ImportAll()
        ImportAirsideStuff(tpdActiveDoc)
        ImportPlantStuff(tpdActiveDoc)
    End Sub
    Public Sub CalculateAll()
        For Each thisSystem In thisSystemList
            CalcAshraeSFP(thisSystem)
        Next

        For Each thisExchanger In thisExchList
            CheckEnableBaselineHR(thisExchanger)
        Next

        For Each thisPlantEquip In thisPlantEqList
            thisPlantEquip.CalcPlantEff()
        Next
    End Sub
    ''' <summary>
    ''' The lists are cleared in place, so references already taken from Systems, Exchangers or
    ''' PlantEquipment become empty too.
    ''' </summary>
    Public Sub ClearAll()
        tpdActiveDoc = Nothing
        thisSystemList.Clear()
        thisExchList.Clear()
        thisPlantEqList.Clear()
    End Sub
End Class
