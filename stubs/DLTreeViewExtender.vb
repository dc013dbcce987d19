' Stand-in for GalteZaUC's DLTreeViewExtender, an outside library that no registry serves: a
' TreeView with searches over its nodes by text or tag, highlighting, and a copy of its nodes.
Namespace GalteZaUC.UserControls
    Public Class DLTreeViewExtender
        Inherits TreeView

        Public Event NodeSelectedInSearch(TheNode As TreeNode)

        ''' <summary>The nodes the last highlighting search found, in tree order; Nothing when it found none.</summary>
        Public Property HighlightedNodes As List(Of TreeNode)

        Private Iterator Function AllNodes(nodes As TreeNodeCollection, recursive As Boolean) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                If recursive Then
                    For Each c In AllNodes(n.Nodes, True)
                        Yield c
                    Next
                End If
            Next
        End Function

        Private Shared Function Matches(value As String, searchText As String, partialMatch As Boolean, matchCase As Boolean) As Boolean
            If value Is Nothing Then Return False
            Dim comparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Return If(partialMatch, value.IndexOf(searchText, comparison) >= 0, String.Equals(value, searchText, comparison))
        End Function

        Private Shared Function HasCollapsedParent(node As TreeNode) As Boolean
            Dim p = node.Parent
            While p IsNot Nothing
                If Not p.IsExpanded Then Return True
                p = p.Parent
            End While
            Return False
        End Function

        ''' <summary>
        ''' Finds the nodes whose text (searchNodeText) or tag (searchNodeTag) holds searchText,
        ''' below startNode or in the whole tree. A found node is selected (raising
        ''' NodeSelectedInSearch) only when it can be seen: its parents are expanded, or
        ''' expandFoundNodes opens them.
        ''' </summary>
        Public Function FindAll(searchText As String, partialMatch As Boolean, matchCase As Boolean,
                                searchNodeText As Boolean, searchNodeTag As Boolean, startNode As TreeNode,
                                highlightFound As Boolean, expandFoundNodes As Boolean, selectFirstFound As Boolean,
                                clearPreviousHighlights As Boolean, keepHighlightedNodes As Boolean, ensureFirstVisible As Boolean,
                                stopAtFirstMatch As Boolean, includeChildNodes As Boolean, maxResults As Integer) As List(Of TreeNode)
            Dim found As New List(Of TreeNode)
            If clearPreviousHighlights AndAlso HighlightedNodes IsNot Nothing Then
                For Each n In HighlightedNodes
                    n.BackColor = Color.Empty
                Next
            End If
            For Each n In AllNodes(If(startNode Is Nothing, Nodes, startNode.Nodes), includeChildNodes)
                If (searchNodeText AndAlso Matches(n.Text, searchText, partialMatch, matchCase)) OrElse
                   (searchNodeTag AndAlso n.Tag IsNot Nothing AndAlso Matches(n.Tag.ToString(), searchText, partialMatch, matchCase)) Then
                    found.Add(n)
                    If stopAtFirstMatch OrElse (maxResults > 0 AndAlso found.Count >= maxResults) Then Exit For
                End If
            Next
            For Each n In found
                If highlightFound Then n.BackColor = Color.Yellow
                If expandFoundNodes Then n.EnsureVisible()
            Next
            If keepHighlightedNodes Then HighlightedNodes = If(found.Count > 0, found, Nothing)
            If found.Count > 0 Then
                If ensureFirstVisible AndAlso expandFoundNodes Then found(0).EnsureVisible()
                If selectFirstFound AndAlso Not HasCollapsedParent(found(0)) Then
                    SelectedNode = found(0)
                    RaiseEvent NodeSelectedInSearch(found(0))
                End If
            End If
            Return found
        End Function

        Public Sub RemoveAllByName(name As String)
            For Each n In Nodes.Find(name, True)
                n.Remove()
            Next
        End Sub

        Public Function getNodesByTag(tag As String) As List(Of TreeNode)
            Return AllNodes(Nodes, True).Where(Function(n) n.Tag IsNot Nothing AndAlso n.Tag.ToString() = tag).ToList()
        End Function

        Public Function getNodeByTag(tag As String) As TreeNode
            Return getNodesByTag(tag).FirstOrDefault()
        End Function

        ''' <summary>Copies the nodes, with their expansion and checks, and the selection into buffer.</summary>
        Public Overloads Function Clone(buffer As DLTreeViewExtender) As DLTreeViewExtender
            buffer.CheckBoxes = CheckBoxes
            buffer.Nodes.Clear()
            For Each n As TreeNode In Nodes
                buffer.Nodes.Add(CopyNode(n))
            Next
            If SelectedNode IsNot Nothing Then
                buffer.SelectedNode = buffer.Nodes.Find(SelectedNode.Name, True).FirstOrDefault()
            End If
            Return buffer
        End Function

        Private Shared Function CopyNode(n As TreeNode) As TreeNode
            Dim copy As New TreeNode(n.Text) With {.Name = n.Name, .Tag = n.Tag, .ImageKey = n.ImageKey, .SelectedImageKey = n.SelectedImageKey, .Checked = n.Checked}
            For Each c As TreeNode In n.Nodes
                copy.Nodes.Add(CopyNode(c))
            Next
            If n.IsExpanded Then copy.Expand()
            Return copy
        End Function

    End Class
End Namespace
