' Checks that an EPC block written to memory includes the NOS level it was given.
Imports UKBRData2021

Public Class EpcInputTests
    <Fact>
    Public Sub EpcBlockWritesTheStoredNosLevel()
        Dim e As New EPC_EPC() With {.NOS_LEVEL = epcNOSLevel.Level3}
        Using ms As New MemoryStream()
            Using w As New StreamWriter(ms)
                e.WriteComponent(w)
            End Using
            ' Read only after disposing the writer has flushed it, since ToArray still works on
            ' the closed stream.
            Assert.Contains("NOS-LEVEL = Level 3", Text.Encoding.UTF8.GetString(ms.ToArray()))
        End Using
    End Sub
End Class
