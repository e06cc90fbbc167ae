<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSceltaPratica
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSceltaPratica))
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumPrat = New MaskedTextBoxConvalida
        Me.cmbStudi = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtCommento = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.StLbl1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.BtnSalva = New System.Windows.Forms.ToolStripButton
        Me.BtnCerca = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BtnMostraConfig = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.CmbConfigurazioni = New System.Windows.Forms.ToolStripComboBox
        Me.BtnConnect = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip.SuspendLayout()
        Me.ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Codice studio "
        '
        'NumPrat
        '
        Me.NumPrat.Location = New System.Drawing.Point(228, 96)
        Me.NumPrat.Mask = "999999"
        Me.NumPrat.Name = "NumPrat"
        Me.NumPrat.Size = New System.Drawing.Size(54, 20)
        Me.NumPrat.TabIndex = 3
        '
        'cmbStudi
        '
        Me.cmbStudi.FormattingEnabled = True
        Me.cmbStudi.Location = New System.Drawing.Point(96, 60)
        Me.cmbStudi.Name = "cmbStudi"
        Me.cmbStudi.Size = New System.Drawing.Size(396, 21)
        Me.cmbStudi.TabIndex = 1
        Me.cmbStudi.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(201, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Numero pratica a cui collegare l'elemento"
        '
        'TxtCommento
        '
        Me.TxtCommento.Location = New System.Drawing.Point(12, 156)
        Me.TxtCommento.Multiline = True
        Me.TxtCommento.Name = "TxtCommento"
        Me.TxtCommento.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtCommento.Size = New System.Drawing.Size(480, 54)
        Me.TxtCommento.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 138)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(147, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Eventuale commento alla mail"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StLbl1})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 228)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip.Size = New System.Drawing.Size(506, 22)
        Me.StatusStrip.TabIndex = 9
        '
        'StLbl1
        '
        Me.StLbl1.Name = "StLbl1"
        Me.StLbl1.Size = New System.Drawing.Size(111, 17)
        Me.StLbl1.Text = "ToolStripStatusLabel1"
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnSalva, Me.BtnCerca, Me.ToolStripSeparator1, Me.BtnMostraConfig, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.CmbConfigurazioni, Me.BtnConnect})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip.Size = New System.Drawing.Size(506, 39)
        Me.ToolStrip.TabIndex = 10
        Me.ToolStrip.Text = "ToolStrip1"
        '
        'BtnSalva
        '
        Me.BtnSalva.Image = Global.BrataVia.My.Resources.Resources.Salva
        Me.BtnSalva.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnSalva.Name = "BtnSalva"
        Me.BtnSalva.Size = New System.Drawing.Size(78, 36)
        Me.BtnSalva.Text = "Collega"
        '
        'BtnCerca
        '
        Me.BtnCerca.Image = Global.BrataVia.My.Resources.Resources.search32x32
        Me.BtnCerca.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCerca.Name = "BtnCerca"
        Me.BtnCerca.Size = New System.Drawing.Size(76, 36)
        Me.BtnCerca.Text = "Pratica"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'BtnMostraConfig
        '
        Me.BtnMostraConfig.Image = Global.BrataVia.My.Resources.Resources.advancedsettings
        Me.BtnMostraConfig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnMostraConfig.Name = "BtnMostraConfig"
        Me.BtnMostraConfig.Size = New System.Drawing.Size(90, 36)
        Me.BtnMostraConfig.Text = "Configura"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(69, 36)
        Me.ToolStripLabel1.Text = "Conf. attiva:"
        '
        'CmbConfigurazioni
        '
        Me.CmbConfigurazioni.Name = "CmbConfigurazioni"
        Me.CmbConfigurazioni.Size = New System.Drawing.Size(121, 39)
        '
        'BtnConnect
        '
        Me.BtnConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnConnect.Image = Global.BrataVia.My.Resources.Resources.connect_to_network
        Me.BtnConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnConnect.Name = "BtnConnect"
        Me.BtnConnect.Size = New System.Drawing.Size(36, 36)
        Me.BtnConnect.Text = "Connetti"
        '
        'FrmSceltaPratica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 250)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtCommento)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbStudi)
        Me.Controls.Add(Me.NumPrat)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSceltaPratica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scegliere la pratica alla quale collegarsi"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumPrat As MaskedTextBoxConvalida
    Friend WithEvents cmbStudi As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtCommento As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StLbl1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnSalva As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnCerca As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnMostraConfig As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmbConfigurazioni As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BtnConnect As System.Windows.Forms.ToolStripButton
End Class
