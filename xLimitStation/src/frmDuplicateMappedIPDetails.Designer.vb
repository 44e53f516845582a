<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDuplicateMappedIPDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDuplicateMappedIPDetails))
        Me.cfgMisMatchClIPList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.cfgMisMatchClIPList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgMisMatchClIPList
        '
        Me.cfgMisMatchClIPList.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.cfgMisMatchClIPList.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgMisMatchClIPList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgMisMatchClIPList.Location = New System.Drawing.Point(0, 0)
        Me.cfgMisMatchClIPList.Name = "cfgMisMatchClIPList"
        Me.cfgMisMatchClIPList.Rows.Count = 1
        Me.cfgMisMatchClIPList.Rows.DefaultSize = 18
        Me.cfgMisMatchClIPList.Size = New System.Drawing.Size(383, 359)
        Me.cfgMisMatchClIPList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgMisMatchClIPList.Styles"))
        Me.cfgMisMatchClIPList.TabIndex = 0
        Me.cfgMisMatchClIPList.Tag = "ClientCodeManagerMismatch"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 337)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(383, 22)
        Me.StatusStrip1.TabIndex = 2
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
        'frmDuplicateMappedIPDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(383, 359)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgMisMatchClIPList)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmDuplicateMappedIPDetails"
        Me.Text = "ClientCode Manager Mismatch"
        CType(Me.cfgMisMatchClIPList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgMisMatchClIPList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
End Class
