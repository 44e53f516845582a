<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIndLimitReq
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIndLimitReq))
        Me.cfgIndLimitAppGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.cfgIndLimitAppGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgIndLimitAppGrid
        '
        Me.cfgIndLimitAppGrid.ColumnInfo = "10,0,0,0,0,85,Columns:"
        Me.cfgIndLimitAppGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgIndLimitAppGrid.Location = New System.Drawing.Point(0, 0)
        Me.cfgIndLimitAppGrid.Name = "cfgIndLimitAppGrid"
        Me.cfgIndLimitAppGrid.Rows.Count = 1
        Me.cfgIndLimitAppGrid.Rows.DefaultSize = 17
        Me.cfgIndLimitAppGrid.Size = New System.Drawing.Size(707, 442)
        Me.cfgIndLimitAppGrid.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgIndLimitAppGrid.Styles"))
        Me.cfgIndLimitAppGrid.TabIndex = 0
        Me.cfgIndLimitAppGrid.Tag = "UserWiseLImitReqs"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 420)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(707, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tlpTotalRecords
        '
        Me.tlpTotalRecords.BackColor = System.Drawing.Color.Black
        Me.tlpTotalRecords.ForeColor = System.Drawing.Color.Lime
        Me.tlpTotalRecords.Name = "tlpTotalRecords"
        Me.tlpTotalRecords.Size = New System.Drawing.Size(80, 17)
        Me.tlpTotalRecords.Text = "Total Records :"
        '
        'frmIndLimitReq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 442)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgIndLimitAppGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmIndLimitReq"
        Me.Text = "Individual Limit Request "
        CType(Me.cfgIndLimitAppGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgIndLimitAppGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
End Class
