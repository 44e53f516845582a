<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMappedIPList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMappedIPList))
        Me.cfgMappedIpAddresses = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.cfgMappedIpAddresses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgMappedIpAddresses
        '
        Me.cfgMappedIpAddresses.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.cfgMappedIpAddresses.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgMappedIpAddresses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgMappedIpAddresses.Location = New System.Drawing.Point(0, 0)
        Me.cfgMappedIpAddresses.Name = "cfgMappedIpAddresses"
        Me.cfgMappedIpAddresses.Rows.Count = 1
        Me.cfgMappedIpAddresses.Rows.DefaultSize = 18
        Me.cfgMappedIpAddresses.Size = New System.Drawing.Size(432, 361)
        Me.cfgMappedIpAddresses.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgMappedIpAddresses.Styles"))
        Me.cfgMappedIpAddresses.TabIndex = 0
        Me.cfgMappedIpAddresses.Tag = "IPAddressList"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 339)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(432, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tlpTotalRecords
        '
        Me.tlpTotalRecords.ActiveLinkColor = System.Drawing.Color.Blue
        Me.tlpTotalRecords.BackColor = System.Drawing.Color.Black
        Me.tlpTotalRecords.ForeColor = System.Drawing.Color.Lime
        Me.tlpTotalRecords.Name = "tlpTotalRecords"
        Me.tlpTotalRecords.Size = New System.Drawing.Size(77, 17)
        Me.tlpTotalRecords.Text = "TotalRecords :"
        '
        'frmMappedIPList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(432, 361)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgMappedIpAddresses)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmMappedIPList"
        Me.Text = "Mapped IPAddresses Details"
        CType(Me.cfgMappedIpAddresses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgMappedIpAddresses As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
End Class
