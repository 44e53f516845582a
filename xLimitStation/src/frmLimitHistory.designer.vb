<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimitHistory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitHistory))
        Me.cfgLimitHistory = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblClientCode = New System.Windows.Forms.Label()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.lblHistoryDate = New System.Windows.Forms.Label()
        Me.cmbHistoryDates = New System.Windows.Forms.ComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        CType(Me.cfgLimitHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgLimitHistory
        '
        Me.cfgLimitHistory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cfgLimitHistory.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgLimitHistory.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgLimitHistory.Location = New System.Drawing.Point(-1, 36)
        Me.cfgLimitHistory.Name = "cfgLimitHistory"
        Me.cfgLimitHistory.Rows.Count = 1
        Me.cfgLimitHistory.Rows.DefaultSize = 18
        Me.cfgLimitHistory.Size = New System.Drawing.Size(879, 504)
        Me.cfgLimitHistory.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgLimitHistory.Styles"))
        Me.cfgLimitHistory.TabIndex = 0
        Me.cfgLimitHistory.Tag = "History"
        '
        'lblClientCode
        '
        Me.lblClientCode.AutoSize = True
        Me.lblClientCode.Location = New System.Drawing.Point(212, 12)
        Me.lblClientCode.Name = "lblClientCode"
        Me.lblClientCode.Size = New System.Drawing.Size(62, 13)
        Me.lblClientCode.TabIndex = 1
        Me.lblClientCode.Text = "Client Code"
        '
        'cmbClientCode
        '
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(280, 9)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(121, 21)
        Me.cmbClientCode.TabIndex = 2
        '
        'lblHistoryDate
        '
        Me.lblHistoryDate.AutoSize = True
        Me.lblHistoryDate.Location = New System.Drawing.Point(12, 12)
        Me.lblHistoryDate.Name = "lblHistoryDate"
        Me.lblHistoryDate.Size = New System.Drawing.Size(67, 13)
        Me.lblHistoryDate.TabIndex = 3
        Me.lblHistoryDate.Text = "History Date"
        '
        'cmbHistoryDates
        '
        Me.cmbHistoryDates.FormattingEnabled = True
        Me.cmbHistoryDates.Location = New System.Drawing.Point(85, 9)
        Me.cmbHistoryDates.Name = "cmbHistoryDates"
        Me.cmbHistoryDates.Size = New System.Drawing.Size(121, 21)
        Me.cmbHistoryDates.TabIndex = 4
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(434, 7)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'frmLimitHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(879, 541)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.cmbHistoryDates)
        Me.Controls.Add(Me.lblHistoryDate)
        Me.Controls.Add(Me.cmbClientCode)
        Me.Controls.Add(Me.lblClientCode)
        Me.Controls.Add(Me.cfgLimitHistory)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmLimitHistory"
        Me.Text = "Limit History"
        CType(Me.cfgLimitHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgLimitHistory As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblClientCode As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblHistoryDate As System.Windows.Forms.Label
    Friend WithEvents cmbHistoryDates As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
End Class
