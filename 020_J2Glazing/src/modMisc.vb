' Holds shared helpers: a fatal-error exit, three-place rounding for export, and a BindingList
' that a bound grid can sort by any public property.
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.ComponentModel

Module modMisc

    ''' <summary>
    ''' End stops the process immediately, so no code after a call to this sub runs.
    ''' </summary>
    Public Sub ErrorAndExit(ByVal errorstring As String)

        MsgBox("An unrecoverable error has been encountered. The utility will now exit." & vbCrLf & vbCrLf & errorstring, vbCritical, "BCA Section J2 Glazing Tool")
        End

    End Sub

    ''' <summary>
    ''' Midpoints round away from zero rather than to even, and the result is a Decimal for the
    ''' spreadsheet cells.
    ''' </summary>
    Public Function Rnd3(ByVal value As Single) As Decimal
        Return Math.Round(value, 3, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Sorting rebuilds the items from originalList in key order. Removing the sort reloads
    ''' originalList as it stands.
    ''' </summary>
    Public Class MySortableBindingList(Of T)
        Inherits BindingList(Of T)

        Private originalList As List(Of T)
        Private sortDirection As ListSortDirection
        Private sortProperty As PropertyDescriptor
        ''' <summary>
        ''' The cache is Shared, so instances with the same T reuse compiled sorters. The key joins
        ''' the type GUID, the property name and the method name, so each property and direction is
        ''' compiled once.
        ''' </summary>
        Private Shared cachedOrderByExpressions As Dictionary(Of String, Func(Of List(Of T), IEnumerable(Of T))) = New Dictionary(Of String, Func(Of List(Of T), IEnumerable(Of T)))
        Public Sub New()
            originalList = New List(Of T)()
        End Sub
        Public Sub New(ByVal enumerable As IEnumerable(Of T))
            originalList = enumerable.ToList()
            ResetItems(originalList)
        End Sub
        Public Sub New(ByVal list As List(Of T))
            originalList = list
            ResetItems(originalList)
        End Sub

        Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
            sortProperty = prop
            Dim orderByMethodName As String = If(direction = ListSortDirection.Ascending, "OrderBy", "OrderByDescending")
            Dim cacheKey As String = GetType(T).GUID.ToString() + prop.Name + orderByMethodName
            If (Not cachedOrderByExpressions.ContainsKey(cacheKey)) Then
                CreateOrderByMethod(prop, orderByMethodName, cacheKey)
            End If
            ' The cached delegate runs on originalList. The items are then replaced with the
            ' sorted copy, and ResetBindings tells the grid to redraw.
            ResetItems(cachedOrderByExpressions(cacheKey)(originalList).ToList())
            ResetBindings()
            ' The stored direction is the one requested, so the reported direction matches the
            ' order of the data.
            sortDirection = direction
        End Sub

        Private Sub CreateOrderByMethod(ByVal prop As PropertyDescriptor, ByVal orderByMethodName As String, ByVal cacheKey As String)
            Dim sourceParameter = Expression.Parameter(GetType(List(Of T)), "source")
            Dim lambdaParameter = Expression.Parameter(GetType(T), "lambdaParameter")
            ' The lambda is built as source => source.OrderBy(x => x.Prop), using the CLR property
            ' named like the descriptor.
            Dim accessedMember = GetType(T).GetProperty(prop.Name)
            Dim keySelectorLambda = Expression.Lambda(Expression.MakeMemberAccess(lambdaParameter, accessedMember), lambdaParameter)
            ' The two-parameter overload is the one taking source and key selector, not the
            ' comparer overload. Single throws unless exactly one such overload exists.
            Dim orderByMethod = GetType(Enumerable).GetMethods().Where(Function(a) a.Name = orderByMethodName AndAlso a.GetParameters().Length = 2).[Single]().MakeGenericMethod(GetType(T), prop.PropertyType)
            Dim ourBubbleSortExpression = Expression.Lambda(Of Func(Of List(Of T), IEnumerable(Of T)))(Expression.Call(orderByMethod, New Expression() {sourceParameter, keySelectorLambda}), sourceParameter)
            cachedOrderByExpressions.Add(cacheKey, ourBubbleSortExpression.Compile())
        End Sub
        Protected Overrides Sub RemoveSortCore()
            ResetItems(originalList)
        End Sub
        Private Sub ResetItems(ByVal items As List(Of T))
            MyBase.ClearItems()
            For i As Integer = 0 To items.Count - 1
                MyBase.InsertItem(i, items(i))
            Next
        End Sub
        Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
            Get
                Return sortDirection
            End Get
        End Property
        Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
            Get
                Return sortProperty
            End Get
        End Property

        Protected Overrides Sub OnListChanged(ByVal e As ListChangedEventArgs)
            ' Every list change, including adds and removes from other code, copies the current
            ' Items into originalList.
            originalList = Me.Items.ToList()
            MyBase.OnListChanged(e)
        End Sub
    End Class

End Module
