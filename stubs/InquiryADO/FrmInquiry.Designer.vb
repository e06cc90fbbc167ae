' Stand-in for VelvirexLex's InquiryADO component: designer part of FrmInquiry.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmInquiry
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LblCerca = New System.Windows.Forms.Label()
        Me.TxtCerca = New System.Windows.Forms.TextBox()
        Me.GrdRisultati = New System.Windows.Forms.DataGridView()
        Me.BtnScegli = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        CType(Me.GrdRisultati, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblCerca
        '
        Me.LblCerca.AutoSize = True
        Me.LblCerca.Location = New System.Drawing.Point(12, 15)
        Me.LblCerca.Name = "LblCerca"
        Me.LblCerca.Size = New System.Drawing.Size(38, 13)
        Me.LblCerca.TabIndex = 0
        Me.LblCerca.Text = "Cerca:"
        '
        'TxtCerca
        '
        Me.TxtCerca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtCerca.Location = New System.Drawing.Point(160, 12)
        Me.TxtCerca.Name = "TxtCerca"
        Me.TxtCerca.Size = New System.Drawing.Size(512, 20)
        Me.TxtCerca.TabIndex = 1
        '
        'GrdRisultati
        '
        Me.GrdRisultati.AllowUserToAddRows = False
        Me.GrdRisultati.AllowUserToDeleteRows = False
        Me.GrdRisultati.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdRisultati.Location = New System.Drawing.Point(12, 40)
        Me.GrdRisultati.MultiSelect = False
        Me.GrdRisultati.Name = "GrdRisultati"
        Me.GrdRisultati.ReadOnly = True
        Me.GrdRisultati.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GrdRisultati.Size = New System.Drawing.Size(660, 370)
        Me.GrdRisultati.TabIndex = 2
        '
        'BtnScegli
        '
        Me.BtnScegli.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnScegli.Location = New System.Drawing.Point(516, 420)
        Me.BtnScegli.Name = "BtnScegli"
        Me.BtnScegli.Size = New System.Drawing.Size(75, 25)
        Me.BtnScegli.TabIndex = 3
        Me.BtnScegli.Text = "Scegli"
        Me.BtnScegli.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAnnulla.Location = New System.Drawing.Point(597, 420)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(75, 25)
        Me.BtnAnnulla.TabIndex = 4
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'FrmInquiry
        '
        Me.AcceptButton = Me.BtnScegli
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(684, 457)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnScegli)
        Me.Controls.Add(Me.GrdRisultati)
        Me.Controls.Add(Me.TxtCerca)
        Me.Controls.Add(Me.LblCerca)
        Me.MinimizeBox = False
        Me.Name = "FrmInquiry"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ricerca"
        CType(Me.GrdRisultati, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblCerca As System.Windows.Forms.Label
    Friend WithEvents TxtCerca As System.Windows.Forms.TextBox
    Friend WithEvents GrdRisultati As System.Windows.Forms.DataGridView
    Friend WithEvents BtnScegli As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button

End Class
