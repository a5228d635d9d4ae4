''' <summary>
''' Holds the names of the fifteen reference constructions in one shared list. The property hands
''' out that same list instance, so a caller that adds or removes entries changes the list for every
''' other caller in the process.
''' </summary>
Public Class ReferenceConstructions

  Private Shared _ConstructionsList As New List(Of String) From
              {
               "Reference External Wall",
               "Reference Ground Floor",
               "Reference Floor",
               "Reference Frame",
               "Reference Glazing 1",
               "Reference Glazing 2",
               "Reference Glazing 3 Flat",
               "Reference Glazing 3 Pitched",
               "Reference Internal Floor",
               "Reference Internal Wall",
               "Reference Internal Window",
               "Reference Pedestrian Door",
               "Reference Roof",
               "Reference Vehicle Access Door",
               "Reference Display Window"
              }


  Public Shared ReadOnly Property ConstructionsList() As List(Of String)
    Get
      Return _ConstructionsList
    End Get
  End Property

End Class
