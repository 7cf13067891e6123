Namespace Global.CASTCommon

    ''' <summary>
    ''' ListView sorter of PLS00801: compares two rows by the text of the chosen column (column 0 is
    ''' the item's own text), ascending for "ASC" and reversed for "DESC". A new Comp stands on
    ''' column 0 ascending, the order the query already gives.
    ''' </summary>
    Public Class Comp
        Implements System.Collections.IComparer

        Private m_IndexItem As Integer = 0
        Private m_SortPattern As String = "ASC"

        Public Function getIndexItem() As Integer
            Return m_IndexItem
        End Function

        Public Sub ColumnIndexItem(ByVal Column As Integer)
            m_IndexItem = Column
        End Sub

        Public Function GetSortPattern() As String
            Return m_SortPattern
        End Function

        Public Sub SetSortPattern(ByVal Pattern As String)
            m_SortPattern = Pattern
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Result As Integer = String.Compare(CType(x, ListViewItem).SubItems(m_IndexItem).Text, CType(y, ListViewItem).SubItems(m_IndexItem).Text, StringComparison.CurrentCulture)
            If m_SortPattern = "DESC" Then Result = -Result
            Return Result
        End Function

    End Class

End Namespace
