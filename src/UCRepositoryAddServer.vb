' Adds or edits a server entry in a repository collection, pairing a logical name and comments
' with connection settings held by an embedded SQL authentication dialog. The host sets
' RepositoryCollection, and for editing sets EditExistingServerName or EditExistingServerAddress
' before the control loads. Load then copies the stored server into the dialog and keeps its guid.
' Saving checks both names, passes everything to ServerSave with serverGuid and enforceInsert, and
' disposes the parent form on success.
Imports System.Data.SqlClient
Imports GalteZa
Imports GalteZa.SqlLib
Imports UCRepository.GalteZaRepository


Public Class UCRepositoryAddServer
    Public Property RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection

    Public Property EditExistingServerName As String = Nothing
    Public Property EditExistingServerAddress As String = Nothing
    Public Property serverGuid As Guid
    Public Property enforceInsert As Boolean = False
    ''' <summary>
    ''' Reads return Nothing and writes are dropped while RepositoryCollection is Nothing.
    ''' </summary>
    Public Property Wrapper As GalteZa.Common.DLProjectWrapper
        Get
            If RepositoryCollection IsNot Nothing Then
                Return RepositoryCollection.WR
            End If
            Return Nothing
        End Get
        Set(value As GalteZa.Common.DLProjectWrapper)
            If RepositoryCollection IsNot Nothing Then
                RepositoryCollection.WR = value
            End If
        End Set
    End Property


    Private Sub btnCancel_ButtonClick(sender As Object, e As EventArgs) Handles btnCancel.ButtonClick
        Me.ParentForm.Dispose()
    End Sub

    Private Sub btnTestConnection_ButtonClick(sender As Object, e As EventArgs) Handles btnTestConnection.ButtonClick

        initControlLog()
        DlsqlAuthDialog1.ConnectionValidate()

    End Sub

    ''' <summary>
    ''' True only when both the logical name and the dialog's server name box are non-empty.
    ''' </summary>
    Private Function ValidateData() As Boolean

        If txtServerName.Text = "" Or DlsqlAuthDialog1.cboServerName.Text = "" Then
            Return False
        End If
        Return True

    End Function
    Private Sub SaveAndClose()

        ' A missing collection and a failed check both lead to the same repository message below.
        If (RepositoryCollection IsNot Nothing) And ValidateData() Then
            initControlLog()


            ' When editing, serverGuid comes from LoadAndFillServerDetails; otherwise it is
            ' whatever the host assigned.
            If RepositoryCollection.ServerSave(txtServerName.Text, DlsqlAuthDialog1.ConnectionSettings, txtServerComments.Text, serverGuid, enforceInsert, DateTime.MinValue, Nothing) Then
                Me.ParentForm.Dispose()
            Else
                MsgBox("Could not save", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Could not connect to Repository", MsgBoxStyle.Critical)
        End If

    End Sub
    Private Sub btnSaveAndClose_ButtonClick(sender As Object, e As EventArgs) Handles btnSaveAndClose.ButtonClick
        SaveAndClose()

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' If there is no wrapper or logger, the dialog keeps whatever logger it already had.
    ''' </summary>
    Private Sub initControlLog()
        If Wrapper IsNot Nothing AndAlso Wrapper.myLogger IsNot Nothing Then
            DlsqlAuthDialog1.LoggerObject = Wrapper.myLogger
        End If
    End Sub


    Public Sub LoadAndFillServerDetails()

        If (RepositoryCollection IsNot Nothing) And ((EditExistingServerName IsNot Nothing) Or (EditExistingServerAddress IsNot Nothing)) Then

            Dim itm As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryServer = RepositoryCollection.serverLoad(Nothing, EditExistingServerAddress, EditExistingServerName)
            DlWindowTitle1.Title = "Edit Server Properties"
            txtServerName.Text = itm.serverLogicalname
            txtServerComments.Text = itm.serverComments

            initControlLog()

            ' All stored fields go into ConnectionSettings first, and only then does
            ' ApplySettingsToUI push them to the dialog's controls; calling it earlier would show
            ' the old values.
            DlsqlAuthDialog1.ConnectionSettings.Server_Address = itm.serverAddress
            DlsqlAuthDialog1.ConnectionSettings.Authentication_Type = itm.AuthenticationType
            DlsqlAuthDialog1.ConnectionSettings.Username = itm.username
            DlsqlAuthDialog1.ConnectionSettings.Password = itm.password
            DlsqlAuthDialog1.ConnectionSettings.Encrypt = itm.Encrypt
            DlsqlAuthDialog1.ConnectionSettings.Server_Type = itm.serverType
            DlsqlAuthDialog1.ConnectionSettings.Database = itm.defaultDatabase
            DlsqlAuthDialog1.ConnectionSettings.Server_Port = itm.ServerPort
            serverGuid = itm.serverGuid
            DlsqlAuthDialog1.ApplySettingsToUI()

        End If

    End Sub

    Private Sub DlsqlAuthDialog1_ConnectionTestStatusChanged(ConnectionStatus As SqlLib.Connection_Status_Enum) Handles DlsqlAuthDialog1.ConnectionTestStatusChanged

    End Sub

    ''' <summary>
    ''' The control and its children share this handler, so the shortcuts work whichever of them has
    ''' focus. Escape closes the hosting form and Alt+S runs SaveAndClose.
    ''' </summary>
    Private Sub GlobalKeyDownHandler(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, DlWindowTitle1.KeyDown, btnTestConnection.KeyDown, txtServerName.KeyDown, txtServerComments.KeyDown, DlsqlAuthDialog1.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.ParentForm.Dispose()
        End If
        If e.KeyCode = Keys.S And e.Alt Then
            SaveAndClose()
        End If

    End Sub

    Private Sub UCRepositoryAddServer_Load(sender As Object, e As EventArgs) Handles Me.Load
        If (RepositoryCollection IsNot Nothing) And ((EditExistingServerName IsNot Nothing) Or (EditExistingServerAddress IsNot Nothing)) Then
            LoadAndFillServerDetails()
        End If
    End Sub

    Private Sub DlsqlAuthDialog1_Load(sender As Object, e As EventArgs) Handles DlsqlAuthDialog1.Load

    End Sub
    ''' <summary>
    ''' Nothing ever clears this flag, so once set the logical name keeps following the server name.
    ''' </summary>
    Private AlignDescriptionToServerName As Boolean = False

    ''' <summary>
    ''' Example: with txtServerName still "NewServer0001", choosing server "sql01" sets the flag and
    ''' the logical name becomes "sql01". Choosing "sql02" later replaces it again, even though the
    ''' text is no longer the placeholder. An empty server name leaves the text as it is.
    ''' </summary>
    Private Sub DlsqlAuthDialog1_serverNameChanged(serverName As String) Handles DlsqlAuthDialog1.serverNameChanged

        If txtServerName.Text = "NewServer0001" Then
            AlignDescriptionToServerName = True
        End If

        If serverName <> "" And AlignDescriptionToServerName = True Then
            txtServerName.Text = serverName
        End If
    End Sub
End Class
