' Provides generic list extension methods: removing items by membership, copying a list reversed
' or without its last item, indexing from the end, swapping, and bulk adding or inserting.
' ToReverse, RemoveLast and both Skip1 overloads build a new list and leave their input unchanged.
' Remove, Swap, Insert, Add and AddIf change the list passed in.
Imports System
Imports System.Linq.Expressions

Imports System.Collections.Generic

Namespace Tao_Thep
Module ListExtensions
    <System.Runtime.CompilerServices.Extension>
    Sub Remove(Of T)(lst As List(Of T), other As IEnumerable(Of T))
        ' Every occurrence of any value found in other is removed, and other is searched once for
        ' each element of lst.
        lst.RemoveAll(Function(x) other.Contains(x))
    End Sub
#Disable Warning IDE1006 ' Naming Styles
    <System.Runtime.CompilerServices.Extension>
    Function ToReverse(Of T)(lst As List(Of T)) As List(Of T)
        Dim result As New List(Of T)
        ' A List(Of T) is not a T, so this call resolves to the IEnumerable Add extension below
        ' and copies every element; the reversal then changes only the copy.
        result.Add(lst)
        result.Reverse()
        Return result
    End Function
#Enable Warning IDE1006 ' Naming Styles

    <System.Runtime.CompilerServices.Extension>
    Function RemoveLast(Of TSource)(source As IEnumerable(Of TSource)) As List(Of TSource)
        Dim result As New List(Of TSource)
        result.Add(source)
        ' source must hold at least one element, because an empty copy makes this index -1.
        result.RemoveAt(result.Count - 1)
        Return result
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function Last(Of TSource)(source As IEnumerable(Of TSource), n As Integer) As TSource
        ' n counts back from the end: n = 1 gives the last element, and with five items n = 2
        ' gives index 3.
        Return source.ElementAt(source.Count - n)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Sub Swap(Of T)(ByVal list As IList(Of T), ByVal indexA As Integer, ByVal indexB As Integer)
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Insert(Of T)(ByVal list As IList(Of T), ByVal indx As Integer, ByVal ParamArray ts() As T)
        ' Inserting in reverse at one fixed index keeps ts in its given order: list {a, d} with
        ' Insert(1, b, c) becomes {a, c, d}, then {a, b, c, d}.
        For Each item In ts.Reverse
            list.Insert(indx, item)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(Of T)(ByVal list As IList(Of T), ByVal ParamArray ts() As T)
        For Each item In ts
            list.Add(item)
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddIf(Of T)(ByVal list As IList(Of T), ByVal ParamArray ts() As T)
        For Each item In ts
            ' The list grows as items are added, so duplicates within ts itself are also added
            ' only once.
            If list.Contains(item) = False Then
                list.Add(item)
            End If
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(Of T)(ByVal list As IList(Of T), ByVal ts As IEnumerable(Of T))
        For Each item In ts
            list.Add(item)
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddIf(Of T)(ByVal list As IList(Of T), ByVal ts As IEnumerable(Of T))
        For Each item In ts
            If list.Contains(item) = False Then
                list.Add(item)
            End If
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Function Skip1(Of T)(ByVal list As IList(Of T), ByVal ts As IEnumerable(Of T)) As IEnumerable(Of T)
        Dim lst As New List(Of T)
        For Each item In list
            ' List order is kept, including repeats of kept items; only values found in ts are
            ' left out.
            If ts.Contains(item) = False Then
                lst.Add(item)
            End If
        Next
        Return lst
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Skip1(Of T)(ByVal list As IList(Of T), ByVal ts As T) As IEnumerable(Of T)
        Dim lst As New List(Of T)(list)
        ' Only the first matching occurrence is removed from the copy.
        lst.Remove(ts)
        Return lst
    End Function

End Module

End Namespace
