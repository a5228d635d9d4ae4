' Stand-in for the host's TSD type library: the heating and cooling design days' results (for 039).
Partial Public Class SimulationData
    Private ReadOnly _heatingDesignData As New List(Of HeatingDesignData)
    Private ReadOnly _coolingDesignData As New List(Of CoolingDesignData)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetHeatingDesignData(index As Integer) As HeatingDesignData
        If index < 0 OrElse index >= _heatingDesignData.Count Then Return Nothing
        Return _heatingDesignData(index)
    End Function

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetCoolingDesignData(index As Integer) As CoolingDesignData
        If index < 0 OrElse index >= _coolingDesignData.Count Then Return Nothing
        Return _coolingDesignData(index)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddHeatingDesignData(name As String) As HeatingDesignData
        Dim d As New HeatingDesignData With {.name = name}
        _heatingDesignData.Add(d)
        Return d
    End Function

    Public Function AddCoolingDesignData(name As String) As CoolingDesignData
        Dim d As New CoolingDesignData With {.name = name}
        _coolingDesignData.Add(d)
        Return d
    End Function

    Private Function DesignXml() As IEnumerable(Of XElement)
        Return _heatingDesignData.Select(Function(d) d.ToXml()).Concat(_coolingDesignData.Select(Function(d) d.ToXml()))
    End Function

    Private Sub ReadDesignXml(el As XElement)
        For Each d In el.Elements("HeatingDesignData")
            Dim h As New HeatingDesignData : h.ReadXml(d) : _heatingDesignData.Add(h)
        Next
        For Each d In el.Elements("CoolingDesignData")
            Dim c As New CoolingDesignData : c.ReadXml(d) : _coolingDesignData.Add(c)
        Next
    End Sub
End Class
