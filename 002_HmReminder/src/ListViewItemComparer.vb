' Sorts ListView rows by comparing the text of one column, read as a string, an integer or a date.
' It is meant to be set as a ListView's item sorter, which then calls Compare on pairs of rows.
' Column, Order, Mode and ColumnModes are fields shared by every Compare call, so changing any of
' them changes the order of the next sort. Assigning the same Column twice in a row flips the
' direction, which lets a column-header click handler set Column and then re-sort.
Imports System.Collections
Imports System.Windows.Forms

Public Class ListViewItemComparer
    Implements IComparer

    Public Enum ComparerMode
        [String]
        [Integer]
        DateTime
    End Enum

    ''' <summary>
    ''' Index of the compared subitem; 0 is the item's own text, and each later index is one more
    ''' subitem.
    ''' </summary>
    Private _column As Integer
    Private _order As SortOrder
    Private _mode As ComparerMode
    ''' <summary>
    ''' Optional per-column modes; when set and long enough, the entry at the sort column replaces
    ''' _mode.
    ''' </summary>
    Private _columnModes() As ComparerMode

    Public Property Column() As Integer
        Get
            Return Me._column
        End Get
        Set(ByVal Value As Integer)
            ' Re-selecting the current column flips the direction. For example, with Column 2
            ' ascending, setting Column = 2 gives descending, and then Column = 3 keeps
            ' descending. SortOrder.None is never changed here.
            If Me._column = Value Then
                If Me._order = SortOrder.Ascending Then
                    Me._order = SortOrder.Descending
                ElseIf Me._order = SortOrder.Descending Then
                    Me._order = SortOrder.Ascending
                End If
            End If
            Me._column = Value
        End Set
    End Property

    ''' <summary>並べ替え順序を指定するプロパティです。(None, Ascending, Descending)</summary>
    Public Property Order() As SortOrder
        Get
            Return Me._order
        End Get
        Set(ByVal Value As SortOrder)
            Me._order = Value
        End Set
    End Property

    ''' <summary>比較方法を決定するプロパティです。(String, Integer, DateTime)</summary>
    Public Property Mode() As ComparerMode
        Get
            Return Me._mode
        End Get
        Set(ByVal Value As ComparerMode)
            Me._mode = Value
        End Set
    End Property

    ''' <summary>複数列に対し、個別に比較方法を決定するプロパティです。</summary>
    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set(ByVal Value As ComparerMode())
            ' Passing Nothing turns the per-column override off, so every column falls back to
            ' Mode.
            Me._columnModes = Value
        End Set
    End Property

    ''' <summary>初期値が設定されたコンストラクタです。</summary>
    ''' <param name="col">比較操作を行う列のインデックスを指定します。</param>
    ''' <param name="ord">比較結果をどのように返すかを指定します。(None, Ascending, Descending)</param>
    ''' <param name="cmod">比較操作の方法を指定します。(String, Integer, DateTime)</param>
    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)
        _column = col
        _order = ord
        _mode = cmod
    End Sub

    ''' <summary>デフォルトのコンストラクタです。</summary>
    ''' <remarks>初期値=(0,"Ascending","[String]")</remarks>
    Public Sub New()
        _column = 0
        _order = SortOrder.Ascending
        _mode = ComparerMode.[String]
    End Sub

    ''' <summary>xがyより前に並ぶときは-1を返します。xがyより後に並ぶときは1を返します。変わらないときは0を返します。</summary>
    ''' <param name="x">比較する一つ目のListViewItem</param>
    ''' <param name="y">比較する二つ目のListViewItem</param>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' The result keeps its sign through the order step below: negative puts x first, positive
        ' puts y first, and zero keeps them equal.
        Dim result As Integer = 0
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)
        Dim cmod As ComparerMode = _mode

        ' 項目が足りない場合
        If itemX.SubItems.Count <= _column OrElse itemY.SubItems.Count <= _column Then Return 0
        ' 比較モードを変更
        If (_columnModes IsNot Nothing) AndAlso (_columnModes.Length > _column) Then cmod = _columnModes(_column)
        ' In Integer mode the sign of the difference decides, so "10" against "9" gives 1 and
        ' sorts after it, where String mode would put "10" first. In Integer and DateTime modes,
        ' text that does not parse raises an exception from the sort.
        Select Case cmod
            Case ComparerMode.[String]
                result = [String].Compare(itemX.SubItems(_column).Text, itemY.SubItems(_column).Text)
            Case ComparerMode.Integer
                result = Integer.Parse(itemX.SubItems(_column).Text) - Integer.Parse(itemY.SubItems(_column).Text)
            Case ComparerMode.DateTime
                result = Date.Compare(Date.Parse(itemX.SubItems(_column).Text), Date.Parse(itemY.SubItems(_column).Text))
        End Select
        ' Descending negates the result, so 1 becomes -1. None makes every pair compare equal.
        If _order = SortOrder.Descending Then
            result = (-result)
        ElseIf _order = SortOrder.None Then
            result = 0
        End If
        Return result
    End Function
End Class
