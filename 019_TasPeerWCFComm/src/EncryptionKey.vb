Imports Microsoft.Win32

''' <summary>
''' Per-user key kept as the string value "EncryptionKey" under HKEY_CURRENT_USER and cached in a
''' shared field. The first read creates it if it is missing.
''' </summary>
Public Class EncryptionKey
    'Handle key changed events
    Public Shared Event KeyChanged()

    'Refreshed on start, much like a CRL in an online environment.
    Private Shared cachedKey As String = Nothing

    'Cryptographic random number source
    Private Shared rng As New System.Security.Cryptography.RNGCryptoServiceProvider()

    ''' <summary>
    ''' Returns the stored key, or writes a new random 32-character key when none exists. Writing
    ''' goes through setKey, so KeyChanged can fire from inside the first getKey call.
    ''' </summary>
    Shared Private Function readKeyRegistry() As String
        'Try to read the key from regustry. If it doesn't exists, create it.
        Dim key As String = Nothing

        'Check for the key values.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\TasWorkerPeer", "EncryptionKey", Nothing) IsNot Nothing Then
            'Key exists, get it.
            key = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\TasWorkerPeer", "EncryptionKey", Nothing)
        End If

        'Check for the key in Registry.
        If key IsNot Nothing Then
            readKeyRegistry = key
            Exit Function
        End If

        'The key didn't exist.
        'Generate a new key and save it.
        key = RandomString(32)
        setKey(key)

        readKeyRegistry = key
    End Function

    ''' <summary>
    ''' Forces a key refresh on the next read operation.
    ''' </summary>
    Public Shared Sub ForceUpdate()
        ' The next getKey call reads the registry again, which picks up a value changed by another
        ' process.
        cachedKey = Nothing
    End Sub

    ''' <summary>
    ''' This function will get the key from the Registry and store it under the variable key for future use in this class and other classes.
    ''' </summary>
    ''' <returns>Stored key in Registry.</returns>
    Public Shared Function getKey() As String
        'If the key is not cached yet, read it from Registry.
        If cachedKey = Nothing Then
            ' In VB a String compared "= Nothing" is also true for "", so an empty cached value is
            ' read again on every call.
            cachedKey = readKeyRegistry()
        End If

        getKey = cachedKey
    End Function

    ''' <summary>
    ''' This function will set the current encryption key to the one entered by the user.
    ''' </summary>
    ''' <param name="key">The key you want to store</param>
    Public Shared Sub setKey(ByVal key As String)
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\TasWorkerPeer", "EncryptionKey", Nothing) Is Nothing Then
            My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\CYDAFEN\TasWorkerPeer")
        End If

        ' cachedKey is updated here, so getKey returns the new value right away.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\TasWorkerPeer", "EncryptionKey", key)
        cachedKey = key
        'Let the program know the key changed.
        RaiseEvent KeyChanged()
    End Sub

    ''' <summary>
    ''' Each character comes from 62 letters and digits via the cryptographic generator. For
    ''' example, length 8 gives 62^8 possible keys.
    ''' </summary>
    Public Shared Function RandomString(ByVal length As Integer) As String
        Dim chars = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
        Dim stringChars = Enumerable.Repeat(chars, length).[Select](Function(s) s(NextIndex(s.Length))).ToArray()
        Return New String(stringChars)
    End Function

    ''' <summary>
    ''' Returns a value from 0 to maxValue - 1 built from 4 random bytes. maxValue must be positive,
    ''' because Mod by zero throws.
    ''' </summary>
    Private Shared Function NextIndex(ByVal maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        rng.GetBytes(buffer)
        Return CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(maxValue))
    End Function
End Class
