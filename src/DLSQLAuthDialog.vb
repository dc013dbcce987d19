Imports GalteZa

''' <summary>
''' The connection fields of one SQL server: name, port, type, authentication, user, password,
''' default database and encryption. ConnectionSettings follows what is typed; ApplySettingsToUI
''' shows the settings; ConnectionValidate tests them through SqlLib.
''' </summary>
Public Class DLSQLAuthDialog
    Inherits UserControl

    Public Enum DialogTypeEnum
        Full = 0
    End Enum

    ''' <summary>
    ''' Raised once near the end of every ConnectionValidate call, after the result label is
    ''' updated, with the same status the function returns.
    ''' </summary>
    Public Event ConnectionTestStatusChanged(ConnectionStatus As SqlLib.Connection_Status_Enum)
    ''' <summary>
    ''' Raised only when the server name box changes, after _settings already holds the new address,
    ''' and never while ApplySettingsToUI is filling the fields.
    ''' </summary>
    Public Event serverNameChanged(serverName As String)

    Friend WithEvents cboServerName As New ComboBox
    Friend WithEvents txtPort As New TextBox
    Friend WithEvents cboServerType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents cboAuthentication As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents txtUsername As New TextBox
    Friend WithEvents txtPassword As New TextBox With {.UseSystemPasswordChar = True}
    Friend WithEvents txtDatabase As New TextBox
    Friend WithEvents chkEncrypt As New CheckBox With {.Text = "Encrypt connection"}
    Friend WithEvents btnTest As New Button With {.Text = "Test"}
    Friend lblDatabase As New Label
    Friend lblResult As New Label With {.AutoSize = False}
    Private ReadOnly _working As New MRG.Controls.UI.LoadingCircle With {.Size = New Size(40, 40), .Visible = False}
    ''' <summary>
    ''' The single settings object that the fields edit in place. The ConnectionSettings getter
    ''' returns this instance, so a caller that keeps it sees later typing.
    ''' </summary>
    Private _settings As New SQLLibConnectionSettings
    ''' <summary>
    ''' True while ApplySettingsToUI writes the fields, so the change events those writes raise do
    ''' not copy half-applied values back into _settings.
    ''' </summary>
    Private _applying As Boolean

    Public Property DialogType As DialogTypeEnum
    Public Property ServerBrowserEnabled As Boolean
    Public Property LoggerObject As DLLogger
    Public Property defaultDatabase As String

    ''' <summary>
    ''' Caption of the database row, which the constructor sets to "Database:" because that row's
    ''' caption entry is empty.
    ''' </summary>
    Public Property DatabaseLabelValue As String
        Get
            Return lblDatabase.Text
        End Get
        Set(value As String)
            lblDatabase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Disabling only blocks typing; Fields_Changed still copies the box text into Database on
    ''' every field change.
    ''' </summary>
    Public Property DatabaseSelectionEnabled As Boolean
        Get
            Return txtDatabase.Enabled
        End Get
        Set(value As Boolean)
            txtDatabase.Enabled = value
        End Set
    End Property

    Public Property ShowServerType As Boolean
        Get
            Return cboServerType.Visible
        End Get
        Set(value As Boolean)
            cboServerType.Visible = value
        End Set
    End Property

    Public Property ShowTestConnection As Boolean
        Get
            Return btnTest.Visible
        End Get
        Set(value As Boolean)
            btnTest.Visible = value
        End Set
    End Property

    Public Property showTestConnectionResultLabel As Boolean
        Get
            Return lblResult.Visible
        End Get
        Set(value As Boolean)
            lblResult.Visible = value
        End Set
    End Property

    Public Property WorkingCirclePosition As Point
        Get
            Return _working.Location
        End Get
        Set(value As Point)
            _working.Location = value
        End Set
    End Property

    ''' <summary>The settings as typed; setting them shows them.</summary>
    Public Property ConnectionSettings As SQLLibConnectionSettings
        Get
            Return _settings
        End Get
        Set(value As SQLLibConnectionSettings)
            ' Nothing is replaced by a new default object, so _settings and the getter are never
            ' Nothing; any other object is kept as given.
            _settings = If(value, New SQLLibConnectionSettings)
            ApplySettingsToUI()
        End Set
    End Property

    Public Sub New()
        Size = New Size(430, 300)
        ' The items are the enum names as strings. ApplySettingsToUI selects with ToString and
        ' Fields_Changed reads back with Enum.Parse, so the items must stay the plain names.
        cboServerType.Items.AddRange([Enum].GetNames(GetType(SQLLibConnectionSettings.Server_Type_Enum)))
        cboAuthentication.Items.AddRange([Enum].GetNames(GetType(SQLLibConnectionSettings.Authentication_Type_Enum)))
        ' Array order sets the top-to-bottom order of the fields; the last entry gets lblDatabase
        ' as its caption.
        Dim rows = New Control() {cboServerName, txtPort, cboServerType, cboAuthentication, txtUsername, txtPassword, txtDatabase}
        Dim captions = New String() {"Server:", "Port:", "Server type:", "Authentication:", "User:", "Password:", ""}
        For i = 0 To rows.Length - 1
            ' The last row reuses lblDatabase instead of a new label, so DatabaseLabelValue can
            ' rename it and the empty caption entry is never shown.
            Dim caption = If(i = rows.Length - 1, lblDatabase, New Label With {.Text = captions(i)})
            ' Captions sit 4 pixels lower than their fields. For example, row 2 (server type) puts
            ' its caption at y 68 and its field at y 64.
            caption.SetBounds(8, 12 + i * 28, 110, 20)
            rows(i).SetBounds(120, 8 + i * 28, 300, 24)
            rows(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Controls.Add(caption)
            Controls.Add(rows(i))
        Next
        ' Narrowed to 80 and no longer anchored right, so the port box does not stretch with the
        ' control as the other fields do.
        txtPort.Width = 80
        txtPort.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        ' With seven rows, 8 + 7 * 28 = 204 puts the checkbox and Test button just under the
        ' database row; the result label starts at 40 + 196 = 236.
        chkEncrypt.SetBounds(120, 8 + rows.Length * 28, 200, 24)
        btnTest.SetBounds(330, 8 + rows.Length * 28, 90, 26)
        lblResult.SetBounds(8, 40 + rows.Length * 28, 420, 36)
        lblDatabase.Text = "Database:"
        Controls.AddRange(New Control() {chkEncrypt, btnTest, lblResult, _working})
        ApplySettingsToUI()
    End Sub

    ''' <summary>Shows ConnectionSettings in the fields.</summary>
    Public Sub ApplySettingsToUI()
        ' Set before any write so every change event raised by the assignments returns early in
        ' Fields_Changed; Finally clears it even if an assignment throws.
        _applying = True
        Try
            cboServerName.Text = If(_settings.Server_Address, "")
            ' A port of 0 or less shows an empty box, and Fields_Changed turns empty text back
            ' into 0, so the two directions agree.
            txtPort.Text = If(_settings.Server_Port > 0, _settings.Server_Port.ToString(), "")
            cboServerType.SelectedItem = _settings.Server_Type.ToString()
            cboAuthentication.SelectedItem = _settings.Authentication_Type.ToString()
            txtUsername.Text = If(_settings.Username, "")
            txtPassword.Text = If(_settings.Password, "")
            txtDatabase.Text = If(_settings.Database, "")
            chkEncrypt.Checked = _settings.Encrypt
        Finally
            _applying = False
        End Try
    End Sub

    Private Sub Fields_Changed(sender As Object, e As EventArgs) Handles cboServerName.TextChanged, txtPort.TextChanged, cboServerType.SelectedIndexChanged,
        cboAuthentication.SelectedIndexChanged, txtUsername.TextChanged, txtPassword.TextChanged, txtDatabase.TextChanged, chkEncrypt.CheckedChanged
        If _applying Then Return
        Dim port As Integer
        With _settings
            .Server_Address = cboServerName.Text
            ' The whole record is rewritten from every field on each change. For example, port
            ' text "14x3" fails TryParse and stores 0.
            .Server_Port = If(Integer.TryParse(txtPort.Text, port), port, 0)
            ' With no selection the previous type is kept rather than reset.
            If cboServerType.SelectedItem IsNot Nothing Then .Server_Type = [Enum].Parse(GetType(SQLLibConnectionSettings.Server_Type_Enum), cboServerType.SelectedItem.ToString())
            If cboAuthentication.SelectedItem IsNot Nothing Then .Authentication_Type = [Enum].Parse(GetType(SQLLibConnectionSettings.Authentication_Type_Enum), cboAuthentication.SelectedItem.ToString())
            .Username = txtUsername.Text
            .Password = txtPassword.Text
            .Database = txtDatabase.Text
            .Encrypt = chkEncrypt.Checked
        End With
        ' One handler serves all fields, so sender tells which one changed; only server name edits
        ' raise serverNameChanged.
        If sender Is cboServerName Then RaiseEvent serverNameChanged(cboServerName.Text)
    End Sub

    ''' <summary>Tests ConnectionSettings, shows the result and raises ConnectionTestStatusChanged.</summary>
    Public Function ConnectionValidate() As SqlLib.Connection_Status_Enum
        ' The test runs synchronously in this call, so the circle is started and the label
        ' repainted with Refresh before waiting on the server.
        _working.Visible = True
        _working.Active = True
        lblResult.Text = "Testing " & _settings.Server_Address & "..."
        lblResult.Refresh()
        Dim sql As New SqlLib(LoggerObject) With {.Settings = _settings.Clone()}
        Dim status = sql.ValidateConnectionStatus()
        _working.Active = False
        _working.Visible = False
        ' For example, Connected shows just "Connected"; any other status appends ": " and
        ' sql.LastError.
        lblResult.Text = status.ToString() & If(status = SqlLib.Connection_Status_Enum.Connected, "", ": " & sql.LastError)
        lblResult.ForeColor = If(status = SqlLib.Connection_Status_Enum.Connected, Color.DarkGreen, Color.DarkRed)
        RaiseEvent ConnectionTestStatusChanged(status)
        Return status
    End Function

    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        ' The return value is dropped; the label and ConnectionTestStatusChanged carry the result.
        ConnectionValidate()
    End Sub

End Class
