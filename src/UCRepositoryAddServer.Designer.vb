<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCRepositoryAddServer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCRepositoryAddServer))
        Dim SQLLibConnectionSettings1 As GalteZa.SQLLibConnectionSettings = New GalteZa.SQLLibConnectionSettings()
        Dim DLLogger1 As GalteZa.DLLogger = New GalteZa.DLLogger()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServerComments = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnTestConnection = New Global.UCRepository.DLAlphaButton()
        Me.btnCancel = New Global.UCRepository.DLAlphaButton()
        Me.btnSaveAndClose = New Global.UCRepository.DLAlphaButton()
        Me.DlsqlAuthDialog1 = New Global.UCRepository.DLSQLAuthDialog()
        Me.DlWindowTitle1 = New Global.UCRepository.DLWindowTitle()
        Me.SuspendLayout()
        '
        'txtServerName
        '
        Me.txtServerName.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerName.Location = New System.Drawing.Point(113, 30)
        Me.txtServerName.MaxLength = 255
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(392, 27)
        Me.txtServerName.TabIndex = 1
        Me.txtServerName.Text = "NewServer0001"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 19)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Server Name:"
        '
        'txtServerComments
        '
        Me.txtServerComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerComments.Location = New System.Drawing.Point(60, 324)
        Me.txtServerComments.Multiline = True
        Me.txtServerComments.Name = "txtServerComments"
        Me.txtServerComments.Size = New System.Drawing.Size(499, 43)
        Me.txtServerComments.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 326)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 15)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Notes:"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnTestConnection.ActiveOnClick = False
        Me.btnTestConnection.AlphaMax = CType(255, Byte)
        Me.btnTestConnection.AlphaMin = CType(180, Byte)
        Me.btnTestConnection.AlphaToolTip = Nothing
        Me.btnTestConnection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnection.BackColor = System.Drawing.SystemColors.Control
        Me.btnTestConnection.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnTestConnection.ButtonBorder = New Ascend.Border(CType(1, Byte))
        Me.btnTestConnection.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestConnection.ButtonForeColor = System.Drawing.Color.Black
        Me.btnTestConnection.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnTestConnection.Caption = "&Test Connection"
        Me.btnTestConnection.CornerRadius = New Ascend.CornerRadius(8)
        Me.btnTestConnection.debugReset = True
        Me.btnTestConnection.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnTestConnection.dynamicFontSize = False
        Me.btnTestConnection.EnterActsLikeLeftClick = True
        Me.btnTestConnection.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestConnection.GradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.GradientLowColor = System.Drawing.Color.Silver
        Me.btnTestConnection.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTestConnection.HighColorLumiance = 1.4!
        Me.btnTestConnection.HighlightBorder = False
        Me.btnTestConnection.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnTestConnection.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnTestConnection.Image = CType(resources.GetObject("btnTestConnection.Image"), System.Drawing.Image)
        Me.btnTestConnection.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTestConnection.ImageHighlight = Nothing
        Me.btnTestConnection.ImageMakeHighlightBlue = False
        Me.btnTestConnection.ImageMakeHighlightBright = False
        Me.btnTestConnection.ImageMakeHighlightGreen = False
        Me.btnTestConnection.ImageMakeHighlightRed = False
        Me.btnTestConnection.ImageMakeHighlightYellow = False
        Me.btnTestConnection.IsDynamicAnimationStep = True
        Me.btnTestConnection.Location = New System.Drawing.Point(3, 372)
        Me.btnTestConnection.LowColorLuminance = 1.3!
        Me.btnTestConnection.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.RenderMode = Ascend.Windows.Forms.RenderMode.System
        Me.btnTestConnection.ShowBorderOnHighlight = False
        Me.btnTestConnection.Size = New System.Drawing.Size(154, 51)
        Me.btnTestConnection.TabIndex = 6
        Me.btnTestConnection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnCancel.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnCancel.ActiveOnClick = False
        Me.btnCancel.AlphaMax = CType(255, Byte)
        Me.btnCancel.AlphaMin = CType(150, Byte)
        Me.btnCancel.AlphaToolTip = Nothing
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnCancel.ButtonBorder = New Ascend.Border(CType(1, Byte))
        Me.btnCancel.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ButtonForeColor = System.Drawing.Color.Black
        Me.btnCancel.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnCancel.Caption = "C&ancel"
        Me.btnCancel.CornerRadius = New Ascend.CornerRadius(8)
        Me.btnCancel.debugReset = True
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnCancel.dynamicFontSize = False
        Me.btnCancel.EnterActsLikeLeftClick = True
        Me.btnCancel.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GradientHighColor = System.Drawing.Color.White
        Me.btnCancel.GradientLowColor = System.Drawing.Color.Silver
        Me.btnCancel.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.HighColorLumiance = 1.4!
        Me.btnCancel.HighlightBorder = False
        Me.btnCancel.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnCancel.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.ImageHighlight = Nothing
        Me.btnCancel.ImageMakeHighlightBlue = False
        Me.btnCancel.ImageMakeHighlightBright = False
        Me.btnCancel.ImageMakeHighlightGreen = False
        Me.btnCancel.ImageMakeHighlightRed = False
        Me.btnCancel.ImageMakeHighlightYellow = False
        Me.btnCancel.IsDynamicAnimationStep = True
        Me.btnCancel.Location = New System.Drawing.Point(419, 372)
        Me.btnCancel.LowColorLuminance = 1.3!
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RenderMode = Ascend.Windows.Forms.RenderMode.System
        Me.btnCancel.ShowBorderOnHighlight = False
        Me.btnCancel.Size = New System.Drawing.Size(144, 51)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSaveAndClose
        '
        Me.btnSaveAndClose.ActiveGradientHighColor = System.Drawing.Color.White
        Me.btnSaveAndClose.ActiveGradientLowColor = System.Drawing.Color.Silver
        Me.btnSaveAndClose.ActiveOnClick = False
        Me.btnSaveAndClose.AlphaMax = CType(255, Byte)
        Me.btnSaveAndClose.AlphaMin = CType(180, Byte)
        Me.btnSaveAndClose.AlphaToolTip = Nothing
        Me.btnSaveAndClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAndClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnSaveAndClose.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnSaveAndClose.ButtonBorder = New Ascend.Border(CType(1, Byte))
        Me.btnSaveAndClose.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAndClose.ButtonForeColor = System.Drawing.Color.Black
        Me.btnSaveAndClose.ButtonForeColorHigh = System.Drawing.Color.Black
        Me.btnSaveAndClose.Caption = "&Save && Close"
        Me.btnSaveAndClose.CornerRadius = New Ascend.CornerRadius(8)
        Me.btnSaveAndClose.debugReset = True
        Me.btnSaveAndClose.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnSaveAndClose.dynamicFontSize = False
        Me.btnSaveAndClose.EnterActsLikeLeftClick = True
        Me.btnSaveAndClose.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAndClose.GradientHighColor = System.Drawing.Color.White
        Me.btnSaveAndClose.GradientLowColor = System.Drawing.Color.Silver
        Me.btnSaveAndClose.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSaveAndClose.HighColorLumiance = 1.4!
        Me.btnSaveAndClose.HighlightBorder = False
        Me.btnSaveAndClose.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnSaveAndClose.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnSaveAndClose.Image = CType(resources.GetObject("btnSaveAndClose.Image"), System.Drawing.Image)
        Me.btnSaveAndClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSaveAndClose.ImageHighlight = Nothing
        Me.btnSaveAndClose.ImageMakeHighlightBlue = False
        Me.btnSaveAndClose.ImageMakeHighlightBright = False
        Me.btnSaveAndClose.ImageMakeHighlightGreen = False
        Me.btnSaveAndClose.ImageMakeHighlightRed = False
        Me.btnSaveAndClose.ImageMakeHighlightYellow = False
        Me.btnSaveAndClose.IsDynamicAnimationStep = True
        Me.btnSaveAndClose.Location = New System.Drawing.Point(272, 372)
        Me.btnSaveAndClose.LowColorLuminance = 1.3!
        Me.btnSaveAndClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSaveAndClose.Name = "btnSaveAndClose"
        Me.btnSaveAndClose.RenderMode = Ascend.Windows.Forms.RenderMode.System
        Me.btnSaveAndClose.ShowBorderOnHighlight = False
        Me.btnSaveAndClose.Size = New System.Drawing.Size(142, 51)
        Me.btnSaveAndClose.TabIndex = 4
        Me.btnSaveAndClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DlsqlAuthDialog1
        '
        Me.DlsqlAuthDialog1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DlsqlAuthDialog1.BackColor = System.Drawing.SystemColors.Control
        SQLLibConnectionSettings1.AsyncConnection = True
        SQLLibConnectionSettings1.Authentication_Type = GalteZa.SQLLibConnectionSettings.Authentication_Type_Enum.Integrated
        SQLLibConnectionSettings1.ConnectionTimeout = 10
        SQLLibConnectionSettings1.Database = "master"
        SQLLibConnectionSettings1.Encrypt = False
        SQLLibConnectionSettings1.IsDirty = True
        SQLLibConnectionSettings1.Password = ""
        SQLLibConnectionSettings1.QueryTimeout = 60
        SQLLibConnectionSettings1.Server_Address = Nothing
        SQLLibConnectionSettings1.Server_Port = 0
        SQLLibConnectionSettings1.Server_Protocol = GalteZa.SQLLibConnectionSettings.Server_Protocol_Enum.SQLOLEDB
        SQLLibConnectionSettings1.Server_Type = GalteZa.SQLLibConnectionSettings.Server_Type_Enum.SQLSERVER
        SQLLibConnectionSettings1.Use_Mars = False
        SQLLibConnectionSettings1.useDAC = False
        SQLLibConnectionSettings1.Username = ""
        Me.DlsqlAuthDialog1.ConnectionSettings = SQLLibConnectionSettings1
        Me.DlsqlAuthDialog1.DatabaseLabelValue = "Default Database:"
        Me.DlsqlAuthDialog1.DatabaseSelectionEnabled = True
        Me.DlsqlAuthDialog1.defaultDatabase = "master"
        Me.DlsqlAuthDialog1.DialogType = DLSQLAuthDialog.DialogTypeEnum.Full
        Me.DlsqlAuthDialog1.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlsqlAuthDialog1.Location = New System.Drawing.Point(3, 59)
        DLLogger1.Default_Severity = GalteZa.DLLogger.LogSeverity_Enum.Debug
        DLLogger1.logfileMaxSizeK = CType(10240, Long)
        DLLogger1.logFilename = Nothing
        DLLogger1.LogToTableDBSettings = Nothing
        DLLogger1.LogType = 0
        DLLogger1.PipeName = "\\.\pipe\dllogger"
        DLLogger1.RaiseListViewWriteEvent = False
        Me.DlsqlAuthDialog1.LoggerObject = DLLogger1
        Me.DlsqlAuthDialog1.MinimumSize = New System.Drawing.Size(300, 200)
        Me.DlsqlAuthDialog1.Name = "DlsqlAuthDialog1"
        Me.DlsqlAuthDialog1.ServerBrowserEnabled = True
        Me.DlsqlAuthDialog1.ShowServerType = True
        Me.DlsqlAuthDialog1.ShowTestConnection = False
        Me.DlsqlAuthDialog1.showTestConnectionResultLabel = True
        Me.DlsqlAuthDialog1.Size = New System.Drawing.Size(556, 263)
        Me.DlsqlAuthDialog1.TabIndex = 2
        Me.DlsqlAuthDialog1.WorkingCirclePosition = New System.Drawing.Point(230, 204)
        '
        'DlWindowTitle1
        '
        Me.DlWindowTitle1.AlphaAnimation = True
        Me.DlWindowTitle1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DlWindowTitle1.AnchorInParentWindow = True
        Me.DlWindowTitle1.AntiAlias = False
        Me.DlWindowTitle1.BackColor = System.Drawing.Color.Transparent
        Me.DlWindowTitle1.ButtonsHighlightGradientHighColor = System.Drawing.Color.White
        Me.DlWindowTitle1.ButtonsHighlightGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.DlWindowTitle1.CloseButtonVisible = True
        Me.DlWindowTitle1.ControlsAlphaLevel = 255
        Me.DlWindowTitle1.Curve = 8
        Me.DlWindowTitle1.debugReset = True
        Me.DlWindowTitle1.DynamicIconSize = True
        Me.DlWindowTitle1.DynamicTitleSize = False
        Me.DlWindowTitle1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlWindowTitle1.GradientHighColor = System.Drawing.Color.DimGray
        Me.DlWindowTitle1.GradientLowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DlWindowTitle1.Icon = CType(resources.GetObject("DlWindowTitle1.Icon"), System.Drawing.Icon)
        Me.DlWindowTitle1.IconMouseOver = CType(resources.GetObject("DlWindowTitle1.IconMouseOver"), System.Drawing.Icon)
        Me.DlWindowTitle1.Icons3D = False
        Me.DlWindowTitle1.Image = CType(resources.GetObject("DlWindowTitle1.Image"), System.Drawing.Image)
        Me.DlWindowTitle1.IsDockingWindow = False
        Me.DlWindowTitle1.Location = New System.Drawing.Point(2, 0)
        Me.DlWindowTitle1.Margin = New System.Windows.Forms.Padding(4)
        Me.DlWindowTitle1.MaxButtonEnabled = True
        Me.DlWindowTitle1.MaxButtonVisible = False
        Me.DlWindowTitle1.MinButtonVisible = False
        Me.DlWindowTitle1.Moveable = True
        Me.DlWindowTitle1.Name = "DlWindowTitle1"
        Me.DlWindowTitle1.OverrideAutoEvent_Close = False
        Me.DlWindowTitle1.PanelAlphaLevel = 255
        Me.DlWindowTitle1.RenderMode = Ascend.Windows.Forms.RenderMode.System
        Me.DlWindowTitle1.ShadeButtonVisible = False
        Me.DlWindowTitle1.ShowBorder = False
        Me.DlWindowTitle1.Size = New System.Drawing.Size(564, 27)
        Me.DlWindowTitle1.TabIndex = 1
        Me.DlWindowTitle1.Title = "Add/Modify Server"
        Me.DlWindowTitle1.TitleFont = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlWindowTitle1.TitleForeColor = System.Drawing.Color.DarkBlue
        Me.DlWindowTitle1.TopMostPreview = False
        Me.DlWindowTitle1.WindowMenu = Nothing
        Me.DlWindowTitle1.WindowMenuButtonVisible = False
        Me.DlWindowTitle1.WindowState = System.Windows.Forms.FormWindowState.Normal
        '
        'UCRepositoryAddServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtServerComments)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtServerName)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSaveAndClose)
        Me.Controls.Add(Me.DlsqlAuthDialog1)
        Me.Controls.Add(Me.DlWindowTitle1)
        Me.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "UCRepositoryAddServer"
        Me.Size = New System.Drawing.Size(568, 426)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DlWindowTitle1 As DLWindowTitle
    Friend WithEvents btnTestConnection As DLAlphaButton
    Friend WithEvents btnCancel As DLAlphaButton
    Friend WithEvents btnSaveAndClose As DLAlphaButton
    Friend WithEvents txtServerName As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtServerComments As TextBox
    Friend WithEvents Label2 As Label
    Protected WithEvents DlsqlAuthDialog1 As DLSQLAuthDialog
End Class
