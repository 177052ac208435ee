<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class i68FifaForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(i68FifaForm))
        Me.btnFeatures = New norriNix.i68DarkButton()
        Me.btnLog = New norriNix.i68DarkButton()
        Me.btnShow = New norriNix.i68DarkButton()
        Me.btnCancel = New norriNix.i68DarkButton()
        Me.btnExit = New norriNix.i68DarkButton()
        Me.lblUpdate = New norriNix.i68Label()
        Me.lblVersion = New norriNix.i68Label()
        Me.btnFlag = New norriNix.i68Button()
        Me.lblStatus = New norriNix.i68Label()
        Me.lblSystem = New norriNix.i68Label()
        Me.SuspendLayout()
        '
        'btnFeatures
        '
        Me.btnFeatures.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnFeatures.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnFeatures.BorderSize = 0.0!
        Me.btnFeatures.BorderStyle = norriNix.i68Button.BorderStyles.None
        Me.btnFeatures.DisabledMode = norriNix.i68Button.DisabledModes.Full
        Me.btnFeatures.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFeatures.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnFeatures.HoverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnFeatures.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnFeatures.IsFocusActive = True
        Me.btnFeatures.Location = New System.Drawing.Point(456, 248)
        Me.btnFeatures.Name = "btnFeatures"
        Me.btnFeatures.Size = New System.Drawing.Size(154, 24)
        Me.btnFeatures.TabIndex = 6
        Me.btnFeatures.TabStop = True
        Me.btnFeatures.Text = "FEATURES"
        Me.btnFeatures.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLog
        '
        Me.btnLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnLog.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnLog.BorderSize = 0.0!
        Me.btnLog.BorderStyle = norriNix.i68Button.BorderStyles.None
        Me.btnLog.DisabledMode = norriNix.i68Button.DisabledModes.Full
        Me.btnLog.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnLog.HoverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnLog.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnLog.IsFocusActive = True
        Me.btnLog.Location = New System.Drawing.Point(300, 278)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(154, 28)
        Me.btnLog.TabIndex = 8
        Me.btnLog.TabStop = True
        Me.btnLog.Text = "LOG"
        Me.btnLog.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnShow
        '
        Me.btnShow.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnShow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnShow.BorderSize = 0.0!
        Me.btnShow.BorderStyle = norriNix.i68Button.BorderStyles.None
        Me.btnShow.DisabledMode = norriNix.i68Button.DisabledModes.Full
        Me.btnShow.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnShow.HoverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnShow.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnShow.IsFocusActive = True
        Me.btnShow.Location = New System.Drawing.Point(300, 248)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(154, 24)
        Me.btnShow.TabIndex = 5
        Me.btnShow.TabStop = True
        Me.btnShow.Text = "SHOWVIEW"
        Me.btnShow.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnCancel.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnCancel.BorderSize = 0.0!
        Me.btnCancel.BorderStyle = norriNix.i68Button.BorderStyles.None
        Me.btnCancel.DisabledMode = norriNix.i68Button.DisabledModes.Full
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnCancel.HoverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnCancel.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnCancel.IsFocusActive = True
        Me.btnCancel.Location = New System.Drawing.Point(140, 278)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(154, 28)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.TabStop = True
        Me.btnCancel.Text = "ANNULLA"
        Me.btnCancel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnExit.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(19, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnExit.BorderSize = 0.0!
        Me.btnExit.BorderStyle = norriNix.i68Button.BorderStyles.None
        Me.btnExit.DisabledMode = norriNix.i68Button.DisabledModes.Full
        Me.btnExit.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnExit.HoverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnExit.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnExit.IsFocusActive = True
        Me.btnExit.Location = New System.Drawing.Point(456, 278)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(154, 28)
        Me.btnExit.TabIndex = 9
        Me.btnExit.TabStop = True
        Me.btnExit.Text = "EXIT"
        Me.btnExit.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUpdate
        '
        Me.lblUpdate.BackColor = System.Drawing.Color.Transparent
        Me.lblUpdate.Checked = False
        Me.lblUpdate.CheckedBackcolor = System.Drawing.Color.Transparent
        Me.lblUpdate.CheckedForeColor = System.Drawing.Color.DarkOrange
        Me.lblUpdate.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdate.ForeColor = System.Drawing.Color.DarkGray
        Me.lblUpdate.HoverBackcolor = System.Drawing.Color.Transparent
        Me.lblUpdate.HoverForeColor = System.Drawing.Color.Gainsboro
        Me.lblUpdate.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblUpdate.IsMouseActive = False
        Me.lblUpdate.Location = New System.Drawing.Point(8, 174)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.ShadowColor = System.Drawing.Color.Black
        Me.lblUpdate.ShadowOffsets = New System.Drawing.Point(3, 4)
        Me.lblUpdate.Size = New System.Drawing.Size(110, 19)
        Me.lblUpdate.TabIndex = 2
        Me.lblUpdate.Text = "Update Label"
        Me.lblUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblUpdate.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Checked = False
        Me.lblVersion.CheckedBackcolor = System.Drawing.Color.Transparent
        Me.lblVersion.CheckedForeColor = System.Drawing.Color.DarkOrange
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.DarkGray
        Me.lblVersion.HoverBackcolor = System.Drawing.Color.Transparent
        Me.lblVersion.HoverForeColor = System.Drawing.Color.Gainsboro
        Me.lblVersion.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblVersion.IsMouseActive = False
        Me.lblVersion.Location = New System.Drawing.Point(8, 139)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.ShadowColor = System.Drawing.Color.Black
        Me.lblVersion.ShadowOffsets = New System.Drawing.Point(3, 4)
        Me.lblVersion.Size = New System.Drawing.Size(110, 19)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "Version Label"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblVersion.Visible = False
        '
        'btnFlag
        '
        Me.btnFlag.BackColor = System.Drawing.SystemColors.Control
        Me.btnFlag.BackgroundImage = CType(resources.GetObject("btnFlag.BackgroundImage"), System.Drawing.Image)
        Me.btnFlag.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnFlag.BorderColor = System.Drawing.SystemColors.Control
        Me.btnFlag.BorderSize = 2.0!
        Me.btnFlag.DisabledMode = norriNix.i68Button.DisabledModes.ForecolorOnly
        Me.btnFlag.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.btnFlag.HoverBackColor = System.Drawing.Color.SkyBlue
        Me.btnFlag.HoverForeColor = System.Drawing.Color.White
        Me.btnFlag.Location = New System.Drawing.Point(19, 30)
        Me.btnFlag.Name = "btnFlag"
        Me.btnFlag.Size = New System.Drawing.Size(62, 32)
        Me.btnFlag.TabIndex = 4
        Me.btnFlag.TabStop = True
        Me.btnFlag.Text = Nothing
        Me.btnFlag.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Checked = False
        Me.lblStatus.CheckedBackcolor = System.Drawing.Color.Transparent
        Me.lblStatus.CheckedForeColor = System.Drawing.Color.DarkOrange
        Me.lblStatus.FlashingInterval = 300
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Gainsboro
        Me.lblStatus.HoverBackcolor = System.Drawing.Color.Transparent
        Me.lblStatus.HoverForeColor = System.Drawing.Color.DarkOrange
        Me.lblStatus.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStatus.IsMouseActive = False
        Me.lblStatus.Location = New System.Drawing.Point(12, 86)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.ShadowColor = System.Drawing.Color.Black
        Me.lblStatus.ShadowOffsets = New System.Drawing.Point(5, 4)
        Me.lblStatus.Size = New System.Drawing.Size(113, 25)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Status Label"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSystem
        '
        Me.lblSystem.BackColor = System.Drawing.Color.Transparent
        Me.lblSystem.Checked = False
        Me.lblSystem.CheckedBackcolor = System.Drawing.Color.Transparent
        Me.lblSystem.CheckedForeColor = System.Drawing.Color.DarkOrange
        Me.lblSystem.Font = New System.Drawing.Font("Segoe UI", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystem.ForeColor = System.Drawing.Color.Silver
        Me.lblSystem.HoverBackcolor = System.Drawing.Color.Transparent
        Me.lblSystem.HoverForeColor = System.Drawing.Color.Gainsboro
        Me.lblSystem.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSystem.IsMouseActive = False
        Me.lblSystem.Location = New System.Drawing.Point(105, 21)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.ShadowColor = System.Drawing.Color.Black
        Me.lblSystem.ShadowOffsets = New System.Drawing.Point(3, 4)
        Me.lblSystem.Size = New System.Drawing.Size(480, 41)
        Me.lblSystem.TabIndex = 0
        Me.lblSystem.Text = "System Label"
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSystem.Visible = False
        '
        'i68FifaForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.SlateGray
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(640, 384)
        Me.Controls.Add(Me.btnFeatures)
        Me.Controls.Add(Me.btnLog)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnFlag)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblSystem)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "i68FifaForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents btnFlag As norriNix.i68Button
    Protected Friend WithEvents btnExit As norriNix.i68DarkButton
    Protected Friend WithEvents lblSystem As norriNix.i68Label
    Protected Friend WithEvents lblStatus As norriNix.i68Label
    Protected Friend WithEvents lblVersion As norriNix.i68Label
    Protected Friend WithEvents lblUpdate As norriNix.i68Label
    Protected Friend WithEvents btnCancel As norriNix.i68DarkButton
    Protected Friend WithEvents btnLog As norriNix.i68DarkButton
    Public WithEvents btnFeatures As norriNix.i68DarkButton
    Public WithEvents btnShow As norriNix.i68DarkButton
End Class
