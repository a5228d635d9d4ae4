Imports System.ComponentModel
Public Class enums

    ''' <summary>
    ''' This Method retrieves description from enum item.
    ''' </summary>
    ''' <param name="value">
    ''' Must be enum item and not a object variable
    ''' <example>
    ''' Example: <pre>Dim test As enumLoadType = enumLoadType.lpd
    ''' DescripToString = enumLoadType.lpd.GetEnumDescription 'This is by Extention method, very cool, very useful</pre>
    '''<pre> 'or</pre>
    ''' <pre>DescripToString = enums.GetEnumDescription(enumLoadType.lpd)</pre>
    ''' two examples above return the same value </example>
    ''' </param>

    ''' <returns>enum description as a string</returns>
    Public Shared Function GetEnumDescription(ByVal value As [Enum]) As String
        ' The value must be a single defined member. For an undefined number or combined flags,
        ' ToString gives no field name, GetField returns Nothing and the next line throws.
        Dim field = value.GetType().GetField(value.ToString())
        Dim attributes = DirectCast(field.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        ' Members without a DescriptionAttribute fall back to their name.
        If attributes Is Nothing OrElse attributes.Length = 0 Then
            Return value.ToString()
        End If

        Return attributes(0).Description
    End Function


    ''' <summary>
    ''' This method is inversion of previous, it search all items of enum with type of T
    ''' and when i find item which description is equal to input string, it will return
    ''' that item of enum converted to appropriate data type
    ''' </summary>
    ''' <typeparam name="T">
    ''' must be enum type</typeparam>
    ''' <param name="description">
    ''' description of enum item. This is enum's item description by using <see cref="DescriptionAttribute"/></param>
    ''' <returns></returns>

    Public Shared Function GetValueFromDescription(Of T)(ByVal description As String) As T
        Dim type = GetType(T)

        ' T cannot be constrained to Enum here, so the check is made at run time.
        If Not type.IsEnum Then
            Throw New InvalidOperationException()
        End If

        For Each item In type.GetFields()
            Dim descAttr = TryCast(Attribute.GetCustomAttribute(item, GetType(DescriptionAttribute)), DescriptionAttribute)

            ' A member with a description is matched only by that description, never by its name.
            ' The first matching field returned wins.
            If descAttr IsNot Nothing Then
                If descAttr.Description = description Then
                    Return CType(item.GetValue(Nothing), T)
                End If
            Else
                If item.Name = description Then
                    Return CType(item.GetValue(Nothing), T)
                End If
            End If
        Next

        Throw New ArgumentException("Not found.", "description")
    End Function

End Class
Public Class EnumHelper
    ''' <summary>
    ''' This Method retrieves description from enum item.
    ''' </summary>
    ''' <param name="value">
    ''' Must be enum item and not a object variable
    ''' <example>
    ''' Example: <pre>Dim test As enumLoadType = enumLoadType.lpd
    ''' DescripToString = enumLoadType.lpd.GetEnumDescription 'This is by Extention method, very cool, very useful</pre>
    '''<pre> 'or</pre>
    ''' <pre>DescripToString = enums.GetEnumDescription(enumLoadType.lpd)</pre>
    ''' two examples above return the same value </example>
    ''' </param>

    ''' <returns>enum description as a string</returns>
    Public Shared Function GetEnumDescription(ByVal value As [Enum]) As String
        Dim field = value.GetType().GetField(value.ToString())
        Dim attributes = DirectCast(field.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        If attributes Is Nothing OrElse attributes.Length = 0 Then
            Return value.ToString()
        End If

        Return attributes(0).Description
    End Function
End Class
Public Class HourGlass
    Implements IDisposable

    Private Declare Function SendMessage Lib "user32.dll" _
     (ByVal hWnd As IntPtr, ByVal msg As Integer, _
      ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    Private Const WM_SETCURSOR As Integer = 32
    Public Sub New()
        Enabled = True
    End Sub
    ''' <summary>
    ''' Shared and application-wide, so disposing a nested HourGlass clears the wait cursor while an
    ''' outer one is still in use.
    ''' </summary>
    Public Shared Property Enabled() As Boolean
        Get
            Return Application.UseWaitCursor
        End Get
        Set(ByVal value As Boolean)
            If value <> Application.UseWaitCursor Then
                Application.UseWaitCursor = value
                Dim f As Form = Form.ActiveForm
                If f IsNot Nothing AndAlso f.Handle <> IntPtr.Zero Then
                    ' Setting UseWaitCursor alone shows the new cursor only after the mouse moves.
                    ' Sending WM_SETCURSOR to the active form updates it at once.
                    SendMessage(f.Handle, WM_SETCURSOR, f.Handle, CType(1, IntPtr))
                End If
            End If
        End Set
    End Property
    Public Sub Dispose() Implements IDisposable.Dispose
        Enabled = False
    End Sub
End Class
''' <summary>
''' Only Enqueue and Dequeue raise events, after the base call, so handlers see the new Count.
''' Dequeue on an empty queue throws before any event.
''' </summary>
Public Class QueueEvents(Of T)
    Inherits Queue

    Public Overrides Sub Enqueue(obj As Object)
        SyncLock Me ' the lock its users take: it is filled and emptied from several threads
            MyBase.Enqueue(obj)
            RaiseEvent ItemAdded()
        End SyncLock
        RaiseEvent SizeChanged(Me.Count)
    End Sub
    Public Overrides Function Dequeue() As Object
        Dim obj As Object
        SyncLock Me
            obj = MyBase.Dequeue()
        End SyncLock
        RaiseEvent SizeChanged(Me.Count)
        Return obj
    End Function
    Public Event ItemAdded()
    Public Event SizeChanged(count As Integer)

End Class
