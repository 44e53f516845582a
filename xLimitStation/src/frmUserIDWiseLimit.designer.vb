<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserIDWiseLimit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserIDWiseLimit))
        Me.cfgUsersLimit = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.cfgUsersLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgUsersLimit
        '
        Me.cfgUsersLimit.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgUsersLimit.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgUsersLimit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgUsersLimit.Location = New System.Drawing.Point(0, 0)
        Me.cfgUsersLimit.Name = "cfgUsersLimit"
        Me.cfgUsersLimit.Rows.Count = 1
        Me.cfgUsersLimit.Rows.DefaultSize = 18
        Me.cfgUsersLimit.Size = New System.Drawing.Size(361, 315)
        Me.cfgUsersLimit.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgUsersLimit.Styles"))
        Me.cfgUsersLimit.TabIndex = 0
        Me.cfgUsersLimit.Tag = "UsersLimit"
        '
        'frmUserIDWiseLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(361, 315)
        Me.Controls.Add(Me.cfgUsersLimit)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmUserIDWiseLimit"
        Me.Text = "User ID Wise Limit Amount"
        CType(Me.cfgUsersLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cfgUsersLimit As C1.Win.C1FlexGrid.C1FlexGrid
End Class
