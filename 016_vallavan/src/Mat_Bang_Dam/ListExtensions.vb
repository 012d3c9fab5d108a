' Supplies generic list helpers for adding without duplicates, removing, reordering, running sums,
' tolerance-based de-duplication and joining to text. Several helpers build on each other through
' overload resolution: ToReverse and RemoveLast copy items with the IEnumerable Add overload, and
' the ParamArray Skip1 removes items through the IEnumerable Remove overload.
Imports System.Runtime.CompilerServices

Namespace Mat_Bang_Dam
Module ListExtensions
    ''' <summary>
    ''' Add database no duplicate "items" to DBObjectCollection "dbs" defined by getter function "selector"
    ''' </summary>
    <Extension>
    Public Sub AddIf(Of T, TResult)(dbs As List(Of T), selector As Func(Of T, TResult), ParamArray items As T())
        For Each item In items
            ' Duplicates are judged by the text of the selector's result, not by equality of the
            ' items. An item already in dbs whose key text matches is kept, and the new item is
            ' dropped.
            If Not dbs.Any(Function(x) selector(x).ToString = selector(item).ToString) Then
                dbs.Add(item)
            End If
        Next
    End Sub
    <Extension>
    Public Function SumContinuous(lst As List(Of Double), Optional add0 As Boolean = False) As List(Of Double)
        Dim newlst As New List(Of Double)
        If add0 Then newlst.Add(0)
        For Each item In lst
            ' Each entry is the previous running total plus the current item; {2, 3, 5} gives {2,
            ' 5, 10}, and with add0 it gives {0, 2, 5, 10}.
            newlst.Add(If(newlst.Any, newlst.Last + item, item))
        Next
        Return newlst
    End Function


    <Extension>
    Public Function RemoveDuplicate(lst As List(Of Double), Optional tol As Double = 0.1) As List(Of Double)
        Dim newlst As New List(Of Double)
        For Each item In lst
            ' Keeps the first value of each group that Maths.Eq matches within tol, so input order
            ' decides which value survives.
            If Not newlst.Any(Function(x) Maths.Eq(x, item, tol)) Then
                newlst.Add(item)
            End If
        Next
        Return newlst
    End Function
    <Extension>
    Public Function RemoveDuplicate(lst As IEnumerable(Of Double), Optional tol As Double = 0.1) As List(Of Double)
        Dim newlst As New List(Of Double)
        For Each item In lst
            If Not newlst.Any(Function(x) Maths.Eq(x, item, tol)) Then
                newlst.Add(item)
            End If
        Next
        Return newlst
    End Function

    <Extension>
    Public Function ToString(Of TSource, TResult)(source As IEnumerable(Of TSource), splitter As String, Optional selector As Func(Of TSource, TResult) = Nothing) As String
        If selector Is Nothing Then
            ' With no selector, each element's own ToString is joined.
            Return String.Join(splitter, source)
        End If
        Return String.Join(splitter, source.[Select](selector))
    End Function

    <Extension>
    Public Function ToString(Of TSource, TResult)(source As IEnumerable(Of TSource), splitter As String, Optional selector As Func(Of TSource, Integer, TResult) = Nothing) As String
        If selector Is Nothing Then
            Return String.Join(splitter, source)
        End If
        Return String.Join(splitter, source.[Select](selector))
    End Function


    ''' <summary>
    ''' Convert to a List(Of T)
    ''' </summary>
    <Extension>
    Public Function ConvertToList(Of T)(ByVal first As T) As List(Of T)
        Return New List(Of T) From {first}
    End Function

    <Extension>
    Public Function ConvertToArray(Of T)(ByVal first As T) As T()
        Return {first}.ToList.ToArray
    End Function
    <Extension>
    Public Sub Remove(Of T)(ByVal lst As List(Of T), ByVal other As IEnumerable(Of T))
        ' Removes every occurrence of each value found in other, not only the first.
        lst.RemoveAll(Function(x) other.Contains(x))
    End Sub


    <Extension>
    Public Function ToReverse(Of T)(lst As List(Of T)) As List(Of T)
        Dim retLst As New List(Of T)
        ' The list is not of type T, so this binds to the IEnumerable Add overload and copies
        ' every element before reversing the copy.
        retLst.Add(lst)

        retLst.Reverse()
        Return retLst
    End Function
    <Extension()>
    Public Function RemoveLast(Of TSource)(ByVal source As IEnumerable(Of TSource)) As List(Of TSource)
        Dim retLst As New List(Of TSource)
        retLst.Add(source)
        ' An empty source makes RemoveAt(-1) throw ArgumentOutOfRangeException.
        retLst.RemoveAt(retLst.Count - 1)
        Return retLst
    End Function
    <System.Runtime.CompilerServices.Extension> Public Function [Last](Of TSource)(ByVal source As IEnumerable(Of TSource), ByVal n As Integer) As TSource
        ' n counts back from the end, so n = 1 gives the last element and n = 2 the one before it.
        Return source.ElementAt(source.Count - n)
    End Function

    <Extension>
    Public Sub Swap(Of T)(list As IList(Of T), indexA As Integer, indexB As Integer)
        Dim tmp As T = list(indexA)
        list(indexA) = list(indexB)
        list(indexB) = tmp
    End Sub


    <Extension>
    Public Sub Insert(Of T)(list As IList(Of T), indx As Integer, ParamArray ts As T())
        ' Inserting in reverse at one index keeps the given order; inserting a, b at index 0 puts
        ' b there first and then a ahead of it, giving a, b.
        For Each item In ts.Reverse()
            list.Insert(indx, item)
        Next
    End Sub


    <Extension>
    Public Sub Add(Of T)(list As IList(Of T), ParamArray ts As T())
        For Each item In ts
            list.Add(item)
        Next
    End Sub
    <Extension>
    Public Sub Remove1(Of T)(list As IList(Of T), ParamArray ts As T())
        For Each item In ts
            list.Remove(item)
        Next
    End Sub

    <Extension()>
    Public Sub AddIf(Of T)(list As IList(Of T), ParamArray ts As T())
        For Each item In ts
            If Not list.Contains(item) Then list.Add(item)
        Next
    End Sub

    <Extension>
    Public Sub Add(Of T)(list As IList(Of T), ts As IEnumerable(Of T))
        For Each item In ts
            list.Add(item)
        Next
    End Sub

    <Extension()>
    Public Sub AddIf(Of T)(list As IList(Of T), ts As IEnumerable(Of T))
        For Each item In ts
            If Not list.Contains(item) Then list.Add(item)
        Next
    End Sub

    <Extension>
    Public Function Skip1(Of T)(list As IList(Of T), ts As IEnumerable(Of T)) As IEnumerable(Of T)
        Dim resslist As New List(Of T)
        For Each item In list
            If Not ts.Contains(item) Then
                resslist.Add(item)
            End If
        Next
        Return resslist
    End Function


    <Extension>
    Public Function Skip1(Of T)(list As IList(Of T), ParamArray ts As T()) As IEnumerable(Of T)
        Dim reslist As New List(Of T)(list)
        ' An array is not a single T, so this binds to the Remove extension and drops every
        ' occurrence of each value in ts.
        reslist.Remove(ts)
        Return reslist
    End Function

End Module
End Namespace
