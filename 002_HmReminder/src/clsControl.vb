' Holds helpers shared by the forms: layout sizes scaled by one factor, the first selected
' ListView row, a flat list of every TreeView node, and moving or resizing any control. SIZEPARAM
' is read on every property get, so changing it rescales later layouts. The node walk keeps its
' write position in the field mintNodeIndex. GetTreeViewAllNodes resets that field and
' AddNodeRecursive advances it, so one walk must finish before another starts on the same
' instance.
Option Strict Off
Option Explicit On

Public Class clsControl
    ''' <summary>
    ''' Next slot to fill in the node array. It is shared across the recursive calls of one tree
    ''' walk.
    ''' </summary>
    Private mintNodeIndex As Integer

    ''' <summary>
    ''' Scale factor applied to every margin and button size below.
    ''' </summary>
    Public SIZEPARAM As Double = 1

    Private mintFORMMARGIN As Integer = 12
    Private mintFORMMARGIN_H As Integer = 6
    Private mintFORMMARGIN_W As Integer = 24
    Private mintBUTTONHEIGHT As Integer = 21
    Private mintBUTTONWIDTH As Integer = 88

    Public ReadOnly Property BUTTONWIDTH() As Integer
        Get
            ' CInt rounds to the nearest integer. With SIZEPARAM = 1.25, the width is 110 and the
            ' height is 21 × 1.25 = 26.25, so 26.
            BUTTONWIDTH = CInt(mintBUTTONWIDTH * SIZEPARAM)
        End Get
    End Property

    Public ReadOnly Property BUTTONHEIGHT() As Integer
        Get
            BUTTONHEIGHT = CInt(mintBUTTONHEIGHT * SIZEPARAM)
        End Get
    End Property

    Public ReadOnly Property FORMMARGIN_W() As Integer
        Get
            FORMMARGIN_W = CInt(mintFORMMARGIN_W * SIZEPARAM)
        End Get
    End Property

    Public ReadOnly Property FORMMARGIN_H() As Integer
        Get
            FORMMARGIN_H = CInt(mintFORMMARGIN_H * SIZEPARAM)
        End Get
    End Property

    Public ReadOnly Property FORMMARGIN() As Integer
        Get
            FORMMARGIN = CInt(mintFORMMARGIN * SIZEPARAM)
        End Get
    End Property
    '###############################################################################
    '# 関数名    : GetListViewSelectIndex
    '# 処理説明  : リストビューの選択項目位置取得
    '# 戻り値    : 選択行数（管理）
    '###############################################################################
    Public Function GetListViewSelectIndex(AListView As System.Windows.Forms.ListView) As Integer
        Dim iGetSelectIndex As Integer
        Dim SelList As System.Windows.Forms.ListView.SelectedIndexCollection

        SelList = AListView.SelectedIndices
        ' Takes only the first index in the selected-indices collection. With nothing selected the
        ' variable stays 0, so the result is the same as when row 0 is selected.
        For Each iGetSelectIndex In SelList
            Exit For
        Next

        GetListViewSelectIndex = iGetSelectIndex

    End Function

    '###############################################################################
    '# 関数名    : GetTreeViewAllNodes
    '# 処理説明  : ツリービューの全ノードを取得
    '# 戻り値    : ノード数
    '###############################################################################
    Public Function GetTreeViewAllNodes(ATreeView As System.Windows.Forms.TreeView, ByRef NodeArray As System.Windows.Forms.TreeNode()) As Integer
        Dim node As System.Windows.Forms.TreeNode

        ' The fill restarts at slot 0 on every call. The count returned is NodeArray.Length, so an
        ' array passed in that is longer than the tree keeps its extra slots in the count.
        mintNodeIndex = 0

        '各ノードについて表示
        For Each node In ATreeView.Nodes
            ' Walks the tree depth first, each node before its children. A root A with children B
            ' and C fills the array as A, B, C.
            AddNodeRecursive(node, NodeArray)
        Next node

        If NodeArray Is Nothing Then
            GetTreeViewAllNodes = 0
        Else
            GetTreeViewAllNodes = NodeArray.Length()
        End If
    End Function

    '###############################################################################
    '# 関数名    : AddNodeRecursive
    '# 処理説明  : ノードとその子ノードを再帰的に配列へ格納
    '# 戻り値    : なし
    '###############################################################################
    Private Sub AddNodeRecursive(
        ByVal n As System.Windows.Forms.TreeNode,
        ByRef NodeArray As System.Windows.Forms.TreeNode())
        Dim aNode As System.Windows.Forms.TreeNode
        If NodeArray Is Nothing Then

            ' The array grows one slot at a time with its contents kept. Because NodeArray is
            ' ByRef, the caller sees the grown array.
            ReDim Preserve NodeArray(mintNodeIndex)
        Else
            If NodeArray.Length <= mintNodeIndex Then
                ReDim Preserve NodeArray(mintNodeIndex)
            End If
        End If
        NodeArray(mintNodeIndex) = n

        mintNodeIndex = mintNodeIndex + 1

        For Each aNode In n.Nodes
            AddNodeRecursive(aNode, NodeArray)
        Next aNode
    End Sub

    '###############################################################################
    '# 関数名    : GetFormTitleHeight
    '# 処理説明  : フォームの上部の高さを返す
    '# 戻り値    : 上部の高さ
    '###############################################################################
    Public Function GetFormTitleHeight() As Integer

        ' Height of a standard window caption bar, from system settings.
        GetFormTitleHeight = System.Windows.Forms.SystemInformation.CaptionHeight

    End Function


    '###############################################################################
    '# 関数名    : Move
    '# 処理説明  : コントロールの移動とサイズの変更
    '# 戻り値    : なし
    '###############################################################################
    Public Sub Move(AControl As Object, X As Integer, Y As Integer, Width As Integer, Height As Integer)
        Dim p As New System.Drawing.Point
        Dim s As New System.Drawing.Size
        p.X = CInt(AControl.Location.X)
        If X <> -1 Then
            p.X = X
        End If
        p.Y = CInt(AControl.Location.Y)
        If Y <> -1 Then
            p.Y = Y
        End If
        s.Width = CInt(AControl.Size.Width)
        If Width <> -1 Then
            s.Width = Width
        End If
        s.Height = CInt(AControl.Size.Height)
        If Height <> -1 Then
            s.Height = Height
        End If
        AControl.location = p
        AControl.size = s

    End Sub
End Class
