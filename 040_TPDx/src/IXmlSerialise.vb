'''<summary>Provides low-level interface to serialise/desirialise class data to/from XML. 
'''All class types with XML serialisation must inherit from IXmlSerialise.</summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Interface IXmlSerialise
    ''' <summary>
    ''' One method serves both reading and writing; node.Type says which.
    ''' </summary>
    Sub Serialise(ByVal node As XmlWrapper)
End Interface
