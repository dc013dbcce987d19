' Exposes the repository control's public settings and derives what is selected in its tree. Many
' properties keep no value of their own and forward to child controls such as the title bar,
' resizer, tree view, OK button and menu items, so reading one returns that control's current
' state. Others store a backing field and then trigger a side effect, such as re-applying theme
' colours or recomputing the OK button. The logger and repository collection are created lazily on
' first use. The selection helpers walk from a tree node up through its parents, matching image
' keys, to find the enclosing server, table or code object.
Imports GalteZa
Imports GalteZa.CoreEngine.Common
Imports GalteZa.SqlServer
Imports GalteZa.Common
Imports System.ComponentModel
Imports UCRepository.GalteZaRepository.Repository
Imports System.Windows.Forms.VisualStyles

Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    Public Property AutoExpandAfterGroupCheck As Boolean
    Public Property EmbedNumberForeColor As Color
    Public Property EmbedNumberBackColor As Color
    Public Property DatabaseObjectsTreeFillStyle As DLSqlServerObjectList.TreeFillStyleEnum
    Public Property ShowAllEntry As Boolean
    Public Property ShowUnassignedEntry As Boolean
    Public Property SelectedObject As SelectedObjectStruct
    ''' <summary>
    ''' Forwards to the resizer's visibility, so the value reflects that control directly.
    ''' </summary>
    Public Property ResizeVisible As Boolean
        Get
            Return DlWindowResizer1.Visible
        End Get
        Set(value As Boolean)
            DlWindowResizer1.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the flag and the expand menu item's visibility in step on every assignment.
    ''' </summary>
    Public Property AllowExpandDatabases As Boolean
        Get
            Return _AllowExpandDatabases
        End Get
        Set(value As Boolean)
            _AllowExpandDatabases = value
            ExpandToolStripMenuItem.Visible = value
        End Set
    End Property

    Public Property SqlMultiListener As SQLLibMultiplier
        Get
            Return _SqlMultiListener
        End Get
        Set(value As SQLLibMultiplier)
            _SqlMultiListener = value
        End Set
    End Property

    Public Property OKButtonVisible As Boolean
        Get
            Return btnSelectOK.Visible
        End Get
        Set(value As Boolean)
            btnSelectOK.Visible = value
        End Set
    End Property

    Public Property InstantServerSelection As Boolean

    ''' <summary>
    ''' Returns Nothing until the project wrapper exists. Assigning creates the wrapper if needed
    ''' and also pushes the logger into an existing repository collection. A collection created
    ''' later receives it through its constructor, so this can be set before or after
    ''' ConnectionSettings.
    ''' </summary>
    Public Property LoggerObject As DLLogger
        Get
            If PW IsNot Nothing Then
                Return PW.myLogger
            Else
                Return Nothing
            End If
        End Get
        Set(value As DLLogger)
            If PW Is Nothing Then PW = New DLProjectWrapper
            PW.myLogger = value
            If _RepositoryItems IsNot Nothing Then _RepositoryItems.MyLogger = value
        End Set
    End Property

    ''' <summary>
    ''' Checkboxes on the tree are the multi-select mode. After switching, the OK button's enabled
    ''' state is recomputed for the new mode.
    ''' </summary>
    Public Property MultipleSelection As Boolean
        Get
            Return TreeView1.CheckBoxes
        End Get
        Set(value As Boolean)
            TreeView1.CheckBoxes = value
            _okEnableDisable()
        End Set
    End Property


    Public Property GroupNumberDisplay As GroupNumberDisplayEnum
    Public Property AutoExpandAll As Boolean
    Public Property AutoExpandAllIgnoreAboveThisNumber As Integer
    Public Property EnterActsAsDoubleClick As Boolean
    Public Property EnableInstantGroups As Boolean
    Public Property ShowDatabases As Boolean
    Public Property AllowSelectGroup As Boolean
        Get
            Return cMenu_Group.Visible
        End Get
        Set(value As Boolean)
            cMenu_Group.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Each colour setter re-applies the whole theme, so setting both colours applies it twice.
    ''' </summary>
    Public Property ThemeColor1 As Color
        Get
            Return _ThemeColor1
        End Get
        Set(value As Color)
            _ThemeColor1 = value
            Me.ApplyThemeColors()
        End Set
    End Property
    Public Property ThemeColor2 As Color
        Get
            Return _ThemeColor2
        End Get
        Set(value As Color)
            _ThemeColor2 = value
            Me.ApplyThemeColors()
        End Set
    End Property
    Public Property treeBackColor As Color
        Get
            Return TreeView1.BackColor
        End Get
        Set(value As Color)
            TreeView1.BackColor = value
        End Set
    End Property

    Public Property debugShowMouseXY As Boolean
        Get
            Return txtMouseXY.Visible
        End Get
        Set(value As Boolean)
            txtMouseXY.Visible = value
        End Set
    End Property

    Public Property AnchorInParentWindow As Boolean
        Get
            Return DlWindowTitle1.AnchorInParentWindow
        End Get
        Set(value As Boolean)
            DlWindowTitle1.AnchorInParentWindow = value
        End Set
    End Property

    Public Property Moveable As Boolean
        Get
            Return DlWindowTitle1.Moveable
        End Get
        Set(value As Boolean)
            DlWindowTitle1.Moveable = value
        End Set
    End Property

    Public Property IsDockingWindow As Boolean
        Get
            Return DlWindowTitle1.IsDockingWindow
        End Get
        Set(value As Boolean)
            DlWindowTitle1.IsDockingWindow = value
        End Set
    End Property

    Public Property TreeShowGroups As Boolean
    Public Property TreeShowConnectedGroup As Boolean
    Public Property AutoLoad As Boolean
    Public Property AsyncLoad As Boolean

    Public Property closeButtonVisible As Boolean
        Get
            Return DlWindowTitle1.CloseButtonVisible
        End Get
        Set(value As Boolean)
            DlWindowTitle1.CloseButtonVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the flag and shows or hides the lower statistics panel to match.
    ''' </summary>
    Public Property showLowerStats As Boolean
        Get
            Return _showLowerStats
        End Get
        Set(value As Boolean)
            _showLowerStats = value
            pLowerStats.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Reading does not create the collection and yields Nothing if none exists yet. Writing
    ''' creates one with the current logger before storing the settings.
    ''' </summary>
    Public Property ConnectionSettings As SQLLibConnectionSettings
        Get
            If _RepositoryItems IsNot Nothing Then
                Return _RepositoryItems.ConnectionSettings
            Else
                Return Nothing
            End If
        End Get
        Set(value As SQLLibConnectionSettings)
            If _RepositoryItems Is Nothing Then _RepositoryItems = New DLRepositoryCollection(LoggerObject)
            _RepositoryItems.ConnectionSettings = value
        End Set
    End Property

    ''' <summary>
    ''' The getter never returns Nothing: if no collection exists, including after Nothing is
    ''' assigned, a new one is built with the current logger.
    ''' </summary>
    Public Property RepositoryItems As DLRepositoryCollection
        Get
            If _RepositoryItems Is Nothing Then _RepositoryItems = New DLRepositoryCollection(LoggerObject)
            Return _RepositoryItems
        End Get
        Set(value As DLRepositoryCollection)
            _RepositoryItems = value
        End Set
    End Property


    Public Property UseDynamicFonts As Boolean


    ''' <summary>
    ''' Matches image keys containing "Server" with a case-sensitive Contains, unlike
    ''' findFirstKnownImageType, which lowercases the key.
    ''' </summary>
    Public ReadOnly Property selectedServer As String
        Get
            Return GetSelectedItemByImageKeyRecursive(TreeView1.SelectedNode, "Server")
        End Get
    End Property
    ''' <summary>
    ''' Both branches return, so the loop body runs at most once; the climb to the root happens
    ''' through recursion on Parent. A Nothing node, or reaching the root without a match, yields
    ''' "". The match is case-sensitive, and the name returned is the node's Name, not its Text.
    ''' </summary>
    Private Function GetSelectedItemByImageKeyRecursive(eNode As TreeNode, DesiredImageKey As String) As String
        Dim ReturnString As String = ""
        While eNode IsNot Nothing And ReturnString = ""
            If eNode.ImageKey.Contains(DesiredImageKey) Then
                ReturnString = eNode.Name
                Return ReturnString
            Else
                ReturnString = GetSelectedItemByImageKeyRecursive(eNode.Parent, DesiredImageKey)
                Return ReturnString
            End If
        End While
        Return ReturnString
    End Function
    ''' <summary>
    ''' Writes into the backing field of SelectedObject, so the update happens in place. When no
    ''' node or ancestor has a known image type, SelectedObject is left unchanged. The names are
    ''' read from TreeView1.SelectedNode rather than from SelectedItem, so they agree with imageType
    ''' only when the argument is the selected node.
    ''' </summary>
    Private Sub SetSelectedItemPath(SelectedItem As TreeNode)
        Try
            Dim imageType As String = findFirstKnownImageType(SelectedItem)
            If imageType IsNot Nothing Then
                With _SelectedObject
                    If imageType = "table" Then
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeTable
                        .SelectedObjectName = selectedTable
                    ElseIf imageType = "database" Then
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeDatabase
                        .SelectedObjectName = Me.selectedDatabase
                    ElseIf imageType = "group" Then
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeGroup
                        .SelectedObjectName = selectedGroup
                    ElseIf imageType = "server" Then
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeServer
                        .SelectedObjectName = selectedServer
                    ElseIf imageType = "code" Then
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeCode
                        .SelectedObjectName = selectedStoredProcedureOrFunction
                    Else
                        .SelectedObjectType = UCRepository.RepositoryObjectType.RepositoryObjectTypeUnknown
                        .SelectedObjectName = SelectedItem.Text
                    End If
                End With
            End If
        Catch ex As Exception
            ' Exceptions are reported instead of rethrown, so a failed lookup leaves
            ' SelectedObject partly updated or unchanged.
            ReportError(ex, "", DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first name in ImageTypeNames contained in the lowercased image key, trying the
    ''' node and then each ancestor; it returns Nothing if none match. Array order decides ties. For
    ''' example, a key "TableGroup" lowercases to "tablegroup", which contains both "table" (index
    ''' 0) and "group" (index 4), so "table" is returned.
    ''' </summary>
    Private Function findFirstKnownImageType(SelectedItem As TreeNode) As String

        Dim ReturnStr As String = Nothing
        Dim ImageTypeNames() As String = {"table", "code", "database", "server", "group"}

        ' Using lambda expression to find the first matching index
        Dim ItemID As Integer
        ItemID = Array.FindIndex(ImageTypeNames,
                                          Function(x) SelectedItem.ImageKey.ToLowerInvariant().Contains(x))

        ' FindIndex returns -1 when nothing matches, which sends the search to the parent node.
        If ItemID >= 0 Then
            ReturnStr = ImageTypeNames(ItemID)
        ElseIf SelectedItem.Parent IsNot Nothing Then
            ReturnStr = findFirstKnownImageType(SelectedItem.Parent)
        End If

        Return ReturnStr
    End Function

    Public Property selectedServers As List(Of String)

    ''' <summary>
    ''' Gives the Name of the nearest node, starting at the selection, whose image key contains
    ''' "table"; if none is found it returns "".
    ''' </summary>
    Public ReadOnly Property selectedTable As String
        Get
            Return GetSelectedItemByImageKeyRecursive(TreeView1.SelectedNode, "table")
        End Get
    End Property
    ''' <summary>
    ''' Same upward search as selectedTable, but for image keys containing "code".
    ''' </summary>
    Public ReadOnly Property selectedStoredProcedureOrFunction As String
        Get
            Return GetSelectedItemByImageKeyRecursive(TreeView1.SelectedNode, "code")
        End Get
    End Property

End Class
