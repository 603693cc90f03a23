''' <summary>
''' Orders ListView rows by the text of a single subitem column, comparing it as a string, an
''' integer or a date, and then applying the sort order. Mode gives the default comparison, and a
''' ColumnModes array can override it for each column index. Setting Column to the column already
''' chosen flips the order, so a column-click handler can simply assign the clicked column and sort
''' again. Text that fails to parse in the chosen mode is compared as a plain string.
''' </summary>
Public Class ListViewItemComparer
    Implements System.Collections.IComparer

    '比較する列番号
    Private _column As Integer
    '昇順か降順か
    Private _order As System.Windows.Forms.SortOrder
    '比較方法
    Private _mode As ComparerMode
    '列タイプによる比較方法のConfiguration
    Private _columnModes() As ComparerMode

    'リスト比較方法の指定
    Public Enum ComparerMode
        [String]
        [Integer]
        DateTime
    End Enum

    '比較する列番号を取得または設定する
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            ' Choosing a different column keeps the current order. For example, if column 1 is
            ' Descending and Column is set to 2, the order stays Descending; setting Column to 1
            ' again instead switches it to Ascending.
            If Me._column = value Then
                'クリックされた列が現在の列の時は、、
                '昇順・降順を入れ替える
                Select Case Me._order
                    Case System.Windows.Forms.SortOrder.Ascending
                        Me._order = System.Windows.Forms.SortOrder.Descending
                    Case System.Windows.Forms.SortOrder.Descending
                        Me._order = System.Windows.Forms.SortOrder.Ascending
                    ' A repeat click while the order is None starts an ascending sort.
                    Case System.Windows.Forms.SortOrder.None
                        Me._order = System.Windows.Forms.SortOrder.Ascending
                End Select
            End If
            Me._column = value
        End Set
    End Property

    '昇順か降順かを取得または設定する
    Public Property Order() As System.Windows.Forms.SortOrder
        Get
            Return _order
        End Get
        Set(ByVal value As System.Windows.Forms.SortOrder)
            Me._order = value
        End Set
    End Property

    '比較方法の指定を取得または設定する
    Public Property Mode() As ComparerMode
        Get
            Return _mode
        End Get
        Set(ByVal value As ComparerMode)
            Me._mode = value
        End Set
    End Property

    ''' <summary>
    ''' Entry i gives the mode for column i; columns past the end of the array fall back to Mode.
    ''' </summary>
    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set(ByVal value As ComparerMode())
            Me._columnModes = value
        End Set
    End Property

    ''' <summary>
    ''' ColumnModes is left unset, so cmod applies to every column until an array is assigned.
    ''' </summary>
    Public Sub New(ByVal col As Integer, ByVal ord As System.Windows.Forms.SortOrder, ByVal cmod As ComparerMode)
        Me._column = col
        Me._order = ord
        Me._mode = cmod
    End Sub

    ''' <summary>
    ''' Defaults are column 0, Ascending order and String comparison.
    ''' </summary>
    Public Sub New()
        Me._column = 0
        Me._order = System.Windows.Forms.SortOrder.Ascending
        Me._mode = ComparerMode.String
    End Sub

    '並び替えに使う関数
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim result As Integer = 0
        Dim itemx As System.Windows.Forms.ListViewItem = CType(x, System.Windows.Forms.ListViewItem)
        Dim itemy As System.Windows.Forms.ListViewItem = CType(y, System.Windows.Forms.ListViewItem)
        ' This is a local copy, so a per-column override never changes the stored Mode.
        Dim mode As ComparerMode = Me._mode

        '指定されたカラムで比較するようにする
        If Me._columnModes IsNot Nothing AndAlso Me._columnModes.Length > Me._column Then
            mode = Me._columnModes(Me._column)
        End If

        ' If parsing fails on either item, the whole pair is compared as strings in the Catch.
        Try
            Select Case mode
                Case ComparerMode.String
                    ' String.Compare with two arguments is case-sensitive and uses the current
                    ' culture.
                    result = String.Compare(itemx.SubItems(Me._column).Text, itemy.SubItems(Me._column).Text)
                ' A numeric comparison puts "9" before "10", whereas a string comparison puts "10"
                ' first.
                Case ComparerMode.Integer
                    '整数に変換できる場合は、整数で比較する
                    result = Integer.Parse(itemx.SubItems(Me._column).Text).CompareTo(Integer.Parse(itemy.SubItems(Me._column).Text))
                ' Date.Parse reads the text using the current culture's date format.
                Case ComparerMode.DateTime
                    '日付に変換できる場合は、日付で比較する
                    result = Date.Compare(Date.Parse(itemx.SubItems(Me._column).Text), Date.Parse(itemy.SubItems(Me._column).Text))
            End Select
        Catch
            '変換できない場合は、文字列で比較
            result = String.Compare(itemx.SubItems(Me._column).Text, itemy.SubItems(Me._column).Text)
        End Try

        '降順にする場合は比較結果を「-1」倍する
        If Me._order = System.Windows.Forms.SortOrder.Descending Then
            ' Negation mirrors the result; for example, -1 becomes 1.
            result = -result
        ElseIf Me._order = System.Windows.Forms.SortOrder.None Then
            ' With no order set, every pair reports equal.
            result = 0
        End If

        Return result
    End Function

End Class
