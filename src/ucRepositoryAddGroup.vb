' Provides a form-hosted control for adding or editing a repository group and choosing its parent
' group. On Load, if a repository collection has been assigned, it fills the parent combo from all
' groups and, when a guid or name identifies an existing group, loads that group into the fields.
' Saving sends the name, guid and chosen parent to the collection. On success, or on cancel or
' Escape, it disposes the parent form. Exceptions go to the project wrapper's logger when one is
' set.
Option Explicit On

Public Class ucRepositoryAddGroup

    Public Property RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection

    ''' <summary>
    ''' Holds Guid.Empty for a new group. LoadAndFillGroupDetails replaces it with the loaded
    ''' group's guid.
    ''' </summary>
    Public Property ExistingGroupGuid As Guid

    Public Property ExistingGroupname As String

    ''' <summary>
    ''' Applied after any loaded group, so it overrides the parent shown for an existing group.
    ''' </summary>
    Public Property ParentGroup As String = Nothing

    Private WithEvents PW As GalteZa.Common.DLProjectWrapper
    Public Property ProjectWrapper As GalteZa.Common.DLProjectWrapper
        Get
            Return PW
        End Get
        Set(value As GalteZa.Common.DLProjectWrapper)
            PW = value
        End Set
    End Property

    ''' <summary>
    ''' Reports only when both the wrapper and its logger are set; otherwise the exception is not
    ''' reported anywhere.
    ''' </summary>
    Private Sub ReportError(ByVal ex As Exception, Optional ByVal sName As String = "", Optional ByVal overrideDefaultSeverity As GalteZa.DLLogger.LogSeverity_Enum = GalteZa.DLLogger.LogSeverity_Enum.LogWarning_MildError, Optional ByVal includeMsgBox As Boolean = False, Optional ByVal extraInfo As String = Nothing)
        If Me.PW IsNot Nothing Then
            If Me.PW.myLogger IsNot Nothing Then
                Me.PW.ReportError(ex, sName, overrideDefaultSeverity, includeMsgBox, extraInfo, False)
            End If
        End If

    End Sub

    Private Sub btnSaveAndClose_ButtonClick(sender As Object, e As EventArgs) Handles btnSaveAndClose.ButtonClick

        groupSave()

    End Sub
    ''' <summary>
    ''' The blank first combo entry yields an empty string, not Nothing, as the parent name.
    ''' displayWarnings only suppresses the no-repository message; a failed save always shows its
    ''' message box.
    ''' </summary>
    Public Sub groupSave(Optional displayWarnings As Boolean = True)
        Try
            If Me.RepositoryCollection IsNot Nothing Then
                Dim parentGroupName As String = Nothing
                If cboGroups.SelectedItem IsNot Nothing Then
                    parentGroupName = cboGroups.SelectedItem.ToString
                End If
                ' A True result closes the hosting window by disposing it, so the form must not be
                ' used afterwards.
                If Me.RepositoryCollection.groupSave(txtGroupName.Text, Me.ExistingGroupGuid, parentGroupName, 0) Then
                    Me.ParentForm.Dispose()
                Else
                    MsgBox("Could not save group", MsgBoxStyle.Critical)
                End If
            Else
                If displayWarnings Then
                    MsgBox("Could not connect to Repository", MsgBoxStyle.Critical)
                End If
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Combo entries come from column 1 of each row. Option Strict is off in this file, so
    ''' rowRecord is Object and indexing it is late-bound.
    ''' </summary>
    Public Sub LoadAndFillGroupDetails()

        Try

            Dim GroupsDataTable As DataTable = Me.RepositoryCollection.groupsLoadAll
            If GroupsDataTable IsNot Nothing Then
                cboGroups.Items.Clear()
                cboGroups.Items.Add("")
                With cboGroups
                    For Each rowRecord In GroupsDataTable.Rows
                        .Items.Add(rowRecord(1))
                    Next
                End With
            End If

            ' For a Guid, comparing with Nothing means comparing with Guid.Empty. And does not
            ' short-circuit, so all three tests run.
            If Me.RepositoryCollection IsNot Nothing And (Me.ExistingGroupGuid <> Nothing Or Me.ExistingGroupname IsNot Nothing) Then
                Dim repositoryGroup As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryGroup = Me.RepositoryCollection.groupLoad(Me.ExistingGroupGuid, Me.ExistingGroupname)
                txtGroupName.Text = repositoryGroup.groupName
                ' Storing the loaded guid means a later groupSave passes the existing group's
                ' guid.
                Me.ExistingGroupGuid = repositoryGroup.groupGuid
                If repositoryGroup.parentGroupName IsNot Nothing Then
                    cboGroups.Text = repositoryGroup.parentGroupName
                End If

            End If

            If Me.ParentGroup IsNot Nothing Then
                cboGroups.Text = Me.ParentGroup
            End If

        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Selects the default text so typing replaces it at once.
            If txtGroupName.Text = "New Group" Then
                txtGroupName.SelectAll()
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    Private Sub btnCancel_ButtonClick(sender As Object, e As EventArgs) Handles btnCancel.ButtonClick

        Me.ParentForm.Dispose()

    End Sub

    Private Sub ucRepositoryAddGroup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Me.RepositoryCollection IsNot Nothing Then
            Me.LoadAndFillGroupDetails()
        End If

    End Sub

    ''' <summary>
    ''' Enter saves with warnings shown; Escape closes the form without saving.
    ''' </summary>
    Private Sub txtGroupName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGroupName.KeyDown

        If e.KeyCode = Keys.Enter Then

            groupSave()

        End If
        If e.KeyCode = Keys.Escape Then
            Me.ParentForm.Dispose()
        End If

    End Sub

End Class
