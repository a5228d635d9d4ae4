''' <summary>
''' Holds one error's message, reference, type and fatal flag as independent read-write values with
''' no validation between them.
''' </summary>
Public Class clsErr
    Private strErrorMsg As String = ""
    Private strErrorRef As String = ""
    ''' <summary>
    ''' No initializer, so ErrType reads zero until assigned.
    ''' </summary>
    Private lgErrorType As Long
    ''' <summary>
    ''' Errors count as non-fatal unless IsFatalError is set True.
    ''' </summary>
    Private IsFatal As Boolean = False
    Public Property ErrMsg() As String
        Get
            Return (strErrorMsg)
        End Get
        Set(ByVal Value As String)
            ' Stored unchecked, so assigning Nothing is kept as is.
            strErrorMsg = Value
        End Set
    End Property

    Public Property ErrRef() As String
        Get
            Return (strErrorRef)
        End Get
        Set(ByVal Value As String)
            strErrorRef = Value
        End Set
    End Property
    Public Property ErrType() As Long
        Get
            Return (lgErrorType)
        End Get
        Set(ByVal Value As Long)
            lgErrorType = Value
        End Set
    End Property
    Public Property IsFatalError() As Boolean
        Get
            Return (IsFatal)
        End Get
        Set(ByVal Value As Boolean)
            IsFatal = Value
        End Set
    End Property
End Class
