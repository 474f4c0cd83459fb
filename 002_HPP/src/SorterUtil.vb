Public Class SorterUtil
    ''' <summary>
    ''' Sorts ListViewItems by the text of one sub-item column. SortColumn must be a valid sub-item
    ''' index for every item, or Compare throws.
    ''' </summary>
    Public Class ListViewColumnSorter
        Implements IComparer

        Private _sortColumn As Integer
        Private _sortOrder As System.Windows.Forms.SortOrder
        Private _comparer As CaseInsensitiveComparer

        Public Sub New()
            _sortColumn = 0
            _sortOrder = Windows.Forms.SortOrder.Ascending
            _comparer = New CaseInsensitiveComparer()
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim lix As System.Windows.Forms.ListViewItem = _
              CType(x, System.Windows.Forms.ListViewItem)
            Dim liy As System.Windows.Forms.ListViewItem = _
              CType(y, System.Windows.Forms.ListViewItem)
            Dim intResult As Integer
            ' The compare ignores case, so "apple" and "Apple" are equal, and "b" sorts after "A"
            ' in ascending order.
            intResult = _comparer.Compare(lix.SubItems(_sortColumn).Text, liy.SubItems(_sortColumn).Text)
            If _sortOrder = Windows.Forms.SortOrder.Ascending Then
                Return intResult
            ElseIf _sortOrder = Windows.Forms.SortOrder.Descending Then
                Return (-intResult)
            Else
                ' SortOrder.None makes every pair equal, leaving the order to the sort algorithm.
                Return 0
            End If
        End Function

        Public Property SortColumn() As Integer
            Get
                Return _sortColumn
            End Get
            Set(ByVal Value As Integer)
                _sortColumn = Value
            End Set
        End Property

        Public Property Order() As Windows.Forms.SortOrder
            Get
                Return _sortOrder
            End Get
            Set(ByVal Value As Windows.Forms.SortOrder)
                _sortOrder = Value
            End Set
        End Property
    End Class

    Public Class HabitatGroupNodeSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            'Habitat patch class names are all numbers.
            'Consequently, our sorting should be based on
            'a number-based comparison rather than string
            '(alphanumeric) comparison by default.
            Dim xnode As System.Windows.Forms.TreeNode = CType(x, System.Windows.Forms.TreeNode)
            Dim ynode As System.Windows.Forms.TreeNode = CType(y, System.Windows.Forms.TreeNode)
            ' TryCast gives Nothing for a non-string Tag, and such a node then falls through to
            ' the equal case.
            Dim tx As String = TryCast(xnode.Tag, String)
            Dim ty As String = TryCast(ynode.Tag, String)
            'Both objects are habitat group objects so alphanumeric
            'sort by group name
            If tx = "Group" AndAlso ty = "Group" Then
                Return String.Compare(xnode.Text, ynode.Text, True)
                'Both objects are patch groups. Do number-based sorting.
            ElseIf tx = "LandClass" AndAlso ty = "LandClass" Then
                'Do number-based comparison for subcategory name
                Dim xcode As Integer = CInt(Split(xnode.Text, ":")(0)) 'Subcategory nodes all begin with category code followed by : delimeter.
                Dim ycode As Integer = CInt(Split(ynode.Text, ":")(0))

                ' Numeric comparison puts "10:..." after "9:...", where a string compare would put
                ' 10 first.
                Return xcode - ycode
            Else
                ' Mixed or untagged pairs count as equal, so groups and land classes are ordered
                ' only among their own kind.
                Return 0
            End If
        End Function
    End Class
End Class
