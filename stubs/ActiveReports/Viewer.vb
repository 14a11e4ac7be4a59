' Stand-in for the ActiveReports viewer: the printed lines of a Document, each in its BackColor,
' beside its bookmarks as a tree; choosing a bookmark brings its line into view.

Public Class Viewer
    Inherits SplitContainer
    Public ReadOnly tvwBookmarks As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
    Public ReadOnly lvwLines As New ListView With {.Dock = DockStyle.Fill, .View = View.Details,
        .FullRowSelect = True, .HideSelection = False, .HeaderStyle = ColumnHeaderStyle.None}
    Private mDocument As Document

    Public Sub New()
        Panel1.Controls.Add(tvwBookmarks)
        Panel2.Controls.Add(lvwLines)
        lvwLines.Columns.Add("", 3000)
        AddHandler tvwBookmarks.AfterSelect, AddressOf tvwBookmarks_AfterSelect
    End Sub

    Public Property Document As Document
        Get
            Return mDocument
        End Get
        Set(ByVal value As Document)
            mDocument = value
            lvwLines.Items.Clear()
            tvwBookmarks.Nodes.Clear()
            For Each printed In value.Lines
                lvwLines.Items.Add(New ListViewItem(String.Join(" ", printed.Texts)) With {.BackColor = printed.BackColor})
            Next
            For Each mark In value.Bookmarks
                Dim node As TreeNode = Nothing
                Dim nodes = tvwBookmarks.Nodes
                For Each level In mark.Key.Split("\"c)
                    node = If(nodes(level), nodes.Add(level, level))
                    nodes = node.Nodes
                Next
                node.Tag = mark.Value
            Next
            tvwBookmarks.ExpandAll()
        End Set
    End Property

    Private Sub tvwBookmarks_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        If e.Node.Tag Is Nothing Then Return
        lvwLines.SelectedIndices.Clear()
        lvwLines.Items(e.Node.Tag).Selected = True
        lvwLines.EnsureVisible(e.Node.Tag)
    End Sub
End Class
