' Part of the Office stand-in: what its collections (workbooks, sheets, presentations, slides,
' documents) share: a 1-based Item, Count, and For Each over a copy, so items may be removed
' meanwhile.
Namespace Microsoft.Office.StandIn
    Public Class Items(Of T)
        Implements IEnumerable
        Friend ReadOnly list As New List(Of T)

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return list(index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.ToList.GetEnumerator
        End Function
    End Class
End Namespace
