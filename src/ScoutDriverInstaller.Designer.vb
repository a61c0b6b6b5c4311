<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScoutDriverInstaller
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScoutDriverInstaller))
    Me.btnInstall = New System.Windows.Forms.Button()
    Me.btnRemove = New System.Windows.Forms.Button()
    Me.lblOS = New System.Windows.Forms.Label()
    Me.txtSNBridge = New System.Windows.Forms.TextBox()
    Me.gbDevice = New System.Windows.Forms.GroupBox()
    Me.lblSNEpp2Usb = New System.Windows.Forms.Label()
    Me.txtSNEpp2Usb = New System.Windows.Forms.TextBox()
    Me.lblSNDockingBase = New System.Windows.Forms.Label()
    Me.txtSNDockingBase = New System.Windows.Forms.TextBox()
    Me.lblSNBridge = New System.Windows.Forms.Label()
    Me.lblShadowPiccolo = New System.Windows.Forms.Label()
    Me.lblShadowBridge = New System.Windows.Forms.Label()
    Me.lblShadowEpp2Usb = New System.Windows.Forms.Label()
    Me.lblShadowDockingBase = New System.Windows.Forms.Label()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.pctPiccolo = New System.Windows.Forms.PictureBox()
    Me.pctEpp2Usb = New System.Windows.Forms.PictureBox()
    Me.pctDockingBase = New System.Windows.Forms.PictureBox()
    Me.pctBridge = New System.Windows.Forms.PictureBox()
    Me.gbDevice.SuspendLayout()
    CType(Me.pctPiccolo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pctEpp2Usb, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pctDockingBase, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pctBridge, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'btnInstall
    '
    Me.btnInstall.Enabled = False
    Me.btnInstall.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnInstall.Location = New System.Drawing.Point(532, 273)
    Me.btnInstall.Name = "btnInstall"
    Me.btnInstall.Size = New System.Drawing.Size(143, 43)
    Me.btnInstall.TabIndex = 0
    Me.btnInstall.Text = "Install"
    Me.btnInstall.UseVisualStyleBackColor = True
    '
    'btnRemove
    '
    Me.btnRemove.Enabled = False
    Me.btnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnRemove.Location = New System.Drawing.Point(681, 273)
    Me.btnRemove.Name = "btnRemove"
    Me.btnRemove.Size = New System.Drawing.Size(143, 43)
    Me.btnRemove.TabIndex = 1
    Me.btnRemove.Text = "Remove"
    Me.btnRemove.UseVisualStyleBackColor = True
    '
    'lblOS
    '
    Me.lblOS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblOS.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.lblOS.Location = New System.Drawing.Point(0, 327)
    Me.lblOS.Name = "lblOS"
    Me.lblOS.Size = New System.Drawing.Size(834, 26)
    Me.lblOS.TabIndex = 0
    Me.lblOS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtSNBridge
    '
    Me.txtSNBridge.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSNBridge.Location = New System.Drawing.Point(95, 209)
    Me.txtSNBridge.Name = "txtSNBridge"
    Me.txtSNBridge.Size = New System.Drawing.Size(100, 26)
    Me.txtSNBridge.TabIndex = 0
    Me.txtSNBridge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'gbDevice
    '
    Me.gbDevice.Controls.Add(Me.lblSNEpp2Usb)
    Me.gbDevice.Controls.Add(Me.txtSNEpp2Usb)
    Me.gbDevice.Controls.Add(Me.lblSNDockingBase)
    Me.gbDevice.Controls.Add(Me.txtSNDockingBase)
    Me.gbDevice.Controls.Add(Me.pctPiccolo)
    Me.gbDevice.Controls.Add(Me.lblSNBridge)
    Me.gbDevice.Controls.Add(Me.pctEpp2Usb)
    Me.gbDevice.Controls.Add(Me.lblShadowPiccolo)
    Me.gbDevice.Controls.Add(Me.pctDockingBase)
    Me.gbDevice.Controls.Add(Me.pctBridge)
    Me.gbDevice.Controls.Add(Me.txtSNBridge)
    Me.gbDevice.Controls.Add(Me.lblShadowBridge)
    Me.gbDevice.Controls.Add(Me.lblShadowEpp2Usb)
    Me.gbDevice.Controls.Add(Me.lblShadowDockingBase)
    Me.gbDevice.Location = New System.Drawing.Point(12, 12)
    Me.gbDevice.Name = "gbDevice"
    Me.gbDevice.Size = New System.Drawing.Size(812, 255)
    Me.gbDevice.TabIndex = 9
    Me.gbDevice.TabStop = False
    Me.gbDevice.Text = "Device"
    '
    'lblSNEpp2Usb
    '
    Me.lblSNEpp2Usb.AutoSize = True
    Me.lblSNEpp2Usb.BackColor = System.Drawing.Color.Transparent
    Me.lblSNEpp2Usb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSNEpp2Usb.Location = New System.Drawing.Point(618, 217)
    Me.lblSNEpp2Usb.Name = "lblSNEpp2Usb"
    Me.lblSNEpp2Usb.Size = New System.Drawing.Size(71, 13)
    Me.lblSNEpp2Usb.TabIndex = 19
    Me.lblSNEpp2Usb.Text = "Serial number"
    '
    'txtSNEpp2Usb
    '
    Me.txtSNEpp2Usb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSNEpp2Usb.Location = New System.Drawing.Point(695, 209)
    Me.txtSNEpp2Usb.Name = "txtSNEpp2Usb"
    Me.txtSNEpp2Usb.Size = New System.Drawing.Size(100, 26)
    Me.txtSNEpp2Usb.TabIndex = 2
    Me.txtSNEpp2Usb.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lblSNDockingBase
    '
    Me.lblSNDockingBase.AutoSize = True
    Me.lblSNDockingBase.BackColor = System.Drawing.Color.Transparent
    Me.lblSNDockingBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSNDockingBase.Location = New System.Drawing.Point(218, 217)
    Me.lblSNDockingBase.Name = "lblSNDockingBase"
    Me.lblSNDockingBase.Size = New System.Drawing.Size(71, 13)
    Me.lblSNDockingBase.TabIndex = 17
    Me.lblSNDockingBase.Text = "Serial number"
    '
    'txtSNDockingBase
    '
    Me.txtSNDockingBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSNDockingBase.Location = New System.Drawing.Point(295, 209)
    Me.txtSNDockingBase.Name = "txtSNDockingBase"
    Me.txtSNDockingBase.Size = New System.Drawing.Size(100, 26)
    Me.txtSNDockingBase.TabIndex = 1
    Me.txtSNDockingBase.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lblSNBridge
    '
    Me.lblSNBridge.AutoSize = True
    Me.lblSNBridge.BackColor = System.Drawing.Color.Transparent
    Me.lblSNBridge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSNBridge.Location = New System.Drawing.Point(18, 217)
    Me.lblSNBridge.Name = "lblSNBridge"
    Me.lblSNBridge.Size = New System.Drawing.Size(71, 13)
    Me.lblSNBridge.TabIndex = 15
    Me.lblSNBridge.Text = "Serial number"
    '
    'lblShadowPiccolo
    '
    Me.lblShadowPiccolo.BackColor = System.Drawing.SystemColors.Control
    Me.lblShadowPiccolo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblShadowPiccolo.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblShadowPiccolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblShadowPiccolo.Location = New System.Drawing.Point(411, 19)
    Me.lblShadowPiccolo.Name = "lblShadowPiccolo"
    Me.lblShadowPiccolo.Size = New System.Drawing.Size(189, 224)
    Me.lblShadowPiccolo.TabIndex = 21
    Me.lblShadowPiccolo.Text = "Piccolo"
    Me.lblShadowPiccolo.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lblShadowBridge
    '
    Me.lblShadowBridge.BackColor = System.Drawing.SystemColors.Control
    Me.lblShadowBridge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblShadowBridge.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblShadowBridge.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblShadowBridge.Location = New System.Drawing.Point(11, 19)
    Me.lblShadowBridge.Name = "lblShadowBridge"
    Me.lblShadowBridge.Size = New System.Drawing.Size(189, 224)
    Me.lblShadowBridge.TabIndex = 12
    Me.lblShadowBridge.Text = "Bridge"
    Me.lblShadowBridge.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lblShadowEpp2Usb
    '
    Me.lblShadowEpp2Usb.BackColor = System.Drawing.SystemColors.Control
    Me.lblShadowEpp2Usb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblShadowEpp2Usb.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblShadowEpp2Usb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblShadowEpp2Usb.Location = New System.Drawing.Point(611, 19)
    Me.lblShadowEpp2Usb.Name = "lblShadowEpp2Usb"
    Me.lblShadowEpp2Usb.Size = New System.Drawing.Size(189, 224)
    Me.lblShadowEpp2Usb.TabIndex = 14
    Me.lblShadowEpp2Usb.Text = "Epp2Usb"
    Me.lblShadowEpp2Usb.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lblShadowDockingBase
    '
    Me.lblShadowDockingBase.BackColor = System.Drawing.SystemColors.Control
    Me.lblShadowDockingBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblShadowDockingBase.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblShadowDockingBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblShadowDockingBase.Location = New System.Drawing.Point(211, 19)
    Me.lblShadowDockingBase.Name = "lblShadowDockingBase"
    Me.lblShadowDockingBase.Size = New System.Drawing.Size(189, 224)
    Me.lblShadowDockingBase.TabIndex = 13
    Me.lblShadowDockingBase.Text = "Docking Base"
    Me.lblShadowDockingBase.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'TextBox1
    '
    Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TextBox1.Location = New System.Drawing.Point(1042, 140)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(100, 26)
    Me.TextBox1.TabIndex = 0
    Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'pctPiccolo
    '
    Me.pctPiccolo.BackgroundImage = My.Resources.Resources.Piccolo
    Me.pctPiccolo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.pctPiccolo.Cursor = System.Windows.Forms.Cursors.Hand
    Me.pctPiccolo.Location = New System.Drawing.Point(416, 41)
    Me.pctPiccolo.Name = "pctPiccolo"
    Me.pctPiccolo.Size = New System.Drawing.Size(179, 162)
    Me.pctPiccolo.TabIndex = 20
    Me.pctPiccolo.TabStop = False
    '
    'pctEpp2Usb
    '
    Me.pctEpp2Usb.BackgroundImage = My.Resources.Resources.EPP2USB
    Me.pctEpp2Usb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.pctEpp2Usb.Cursor = System.Windows.Forms.Cursors.Hand
    Me.pctEpp2Usb.Location = New System.Drawing.Point(616, 41)
    Me.pctEpp2Usb.Name = "pctEpp2Usb"
    Me.pctEpp2Usb.Size = New System.Drawing.Size(179, 162)
    Me.pctEpp2Usb.TabIndex = 11
    Me.pctEpp2Usb.TabStop = False
    '
    'pctDockingBase
    '
    Me.pctDockingBase.BackgroundImage = My.Resources.Resources.DockingBase
    Me.pctDockingBase.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.pctDockingBase.Cursor = System.Windows.Forms.Cursors.Hand
    Me.pctDockingBase.Location = New System.Drawing.Point(216, 41)
    Me.pctDockingBase.Name = "pctDockingBase"
    Me.pctDockingBase.Size = New System.Drawing.Size(179, 162)
    Me.pctDockingBase.TabIndex = 10
    Me.pctDockingBase.TabStop = False
    '
    'pctBridge
    '
    Me.pctBridge.BackgroundImage = My.Resources.Resources.Bridge
    Me.pctBridge.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
    Me.pctBridge.Cursor = System.Windows.Forms.Cursors.Hand
    Me.pctBridge.Location = New System.Drawing.Point(16, 41)
    Me.pctBridge.Name = "pctBridge"
    Me.pctBridge.Size = New System.Drawing.Size(179, 162)
    Me.pctBridge.TabIndex = 9
    Me.pctBridge.TabStop = False
    '
    'ScoutDriverInstaller
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(834, 353)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.gbDevice)
    Me.Controls.Add(Me.btnRemove)
    Me.Controls.Add(Me.lblOS)
    Me.Controls.Add(Me.btnInstall)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "KeratronDriverInstall"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Quatenex 2000 S.p.A Keratron family driver installer"
    Me.gbDevice.ResumeLayout(False)
    Me.gbDevice.PerformLayout()
    CType(Me.pctPiccolo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pctEpp2Usb, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pctDockingBase, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pctBridge, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents btnInstall As System.Windows.Forms.Button
  Friend WithEvents btnRemove As System.Windows.Forms.Button
  Friend WithEvents lblOS As System.Windows.Forms.Label
  Friend WithEvents txtSNBridge As System.Windows.Forms.TextBox
  Friend WithEvents gbDevice As System.Windows.Forms.GroupBox
  Friend WithEvents pctEpp2Usb As System.Windows.Forms.PictureBox
  Friend WithEvents pctDockingBase As System.Windows.Forms.PictureBox
  Friend WithEvents pctBridge As System.Windows.Forms.PictureBox
  Friend WithEvents lblShadowBridge As System.Windows.Forms.Label
  Friend WithEvents lblShadowEpp2Usb As System.Windows.Forms.Label
  Friend WithEvents lblShadowDockingBase As System.Windows.Forms.Label
  Friend WithEvents lblSNEpp2Usb As System.Windows.Forms.Label
  Friend WithEvents txtSNEpp2Usb As System.Windows.Forms.TextBox
  Friend WithEvents lblSNDockingBase As System.Windows.Forms.Label
  Friend WithEvents txtSNDockingBase As System.Windows.Forms.TextBox
  Friend WithEvents lblSNBridge As System.Windows.Forms.Label
  Friend WithEvents pctPiccolo As System.Windows.Forms.PictureBox
  Friend WithEvents lblShadowPiccolo As System.Windows.Forms.Label
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

End Class
