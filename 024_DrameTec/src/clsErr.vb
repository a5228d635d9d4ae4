''' <summary>
''' Holds the details of one error: a message, a reference string, a numeric type and a fatal flag.
''' Each detail is a read/write property backed by a private field, and the fields start as empty
''' strings, zero and False.
''' </summary>
Public Class clsErr

    Private strErrorMsg As String = ""

    Private strErrorRef As String = ""

    Private lgErrorType As Long = 0

    ''' <summary>
    ''' Starts as False, so an error reads as non-fatal unless IsFatalError is set.
    ''' </summary>
    Private IsFatal As Boolean = False

    Property ErrMsg() As String
        Get
            Return strErrorMsg
        End Get
        Set(value As String)
            strErrorMsg = value
        End Set
    End Property

    Property ErrRef() As String
        Get
            Return strErrorRef
        End Get
        Set(value As String)
            strErrorRef = value
        End Set
    End Property

    Property ErrType() As Long
        Get
            Return lgErrorType
        End Get
        Set(value As Long)
            lgErrorType = value
        End Set
    End Property

    Property IsFatalError() As Boolean
        Get
            Return IsFatal
        End Get
        Set(value As Boolean)
            IsFatal = value
        End Set
    End Property

End Class
