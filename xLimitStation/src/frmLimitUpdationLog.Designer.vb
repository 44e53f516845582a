Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimitUpdationLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitUpdationLog))
        Me.cfgLimitUpdationLog = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.cfgLimitUpdationLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgLimitUpdationLog
        '
        Me.cfgLimitUpdationLog.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgLimitUpdationLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgLimitUpdationLog.Location = New System.Drawing.Point(0, 0)
        Me.cfgLimitUpdationLog.Name = "cfgLimitUpdationLog"
        Me.cfgLimitUpdationLog.Rows.Count = 1
        Me.cfgLimitUpdationLog.Rows.DefaultSize = 18
        Me.cfgLimitUpdationLog.Size = New System.Drawing.Size(494, 346)
        Me.cfgLimitUpdationLog.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgLimitUpdationLog.Styles"))
        Me.cfgLimitUpdationLog.TabIndex = 0
        Me.cfgLimitUpdationLog.Tag = "LimitUpdationLog"
        '
        'frmLimitUpdationLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(494, 346)
        Me.Controls.Add(Me.cfgLimitUpdationLog)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmLimitUpdationLog"
        Me.Text = "LimitUpdation Log"
        CType(Me.cfgLimitUpdationLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cfgLimitUpdationLog As C1.Win.C1FlexGrid.C1FlexGrid
End Class
