<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntityWiseRevenueTracker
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEntityWiseRevenueTracker))
        Me.dtpTO = New System.Windows.Forms.DateTimePicker
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTO = New System.Windows.Forms.Label
        Me.radDateRange = New System.Windows.Forms.RadioButton
        Me.radMtoD = New System.Windows.Forms.RadioButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        Me.RadYtoD = New System.Windows.Forms.RadioButton
        Me.btnGetData = New System.Windows.Forms.Button
        Me.cfgbrokearge = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.lbDesignation = New System.Windows.Forms.Label
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.lblEntityID = New System.Windows.Forms.Label
        Me.xtbSearch = New xtb.xtb(Me.components)
        Me.cmbDesignation = New System.Windows.Forms.ComboBox
        Me.cmnuOthers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tlpSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuDateWiseRT = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        CType(Me.cfgbrokearge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDates.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.cmnuOthers.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpTO
        '
        Me.dtpTO.CustomFormat = "dd-MMM-yyyy"
        Me.dtpTO.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTO.Location = New System.Drawing.Point(434, 14)
        Me.dtpTO.Name = "dtpTO"
        Me.dtpTO.Size = New System.Drawing.Size(94, 20)
        Me.dtpTO.TabIndex = 4
        Me.dtpTO.Visible = False
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(270, 18)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(36, 13)
        Me.lblFrom.TabIndex = 5
        Me.lblFrom.Text = "From :"
        Me.lblFrom.Visible = False
        '
        'lblTO
        '
        Me.lblTO.AutoSize = True
        Me.lblTO.Location = New System.Drawing.Point(407, 19)
        Me.lblTO.Name = "lblTO"
        Me.lblTO.Size = New System.Drawing.Size(26, 13)
        Me.lblTO.TabIndex = 3
        Me.lblTO.Text = "To :"
        Me.lblTO.Visible = False
        '
        'radDateRange
        '
        Me.radDateRange.AutoSize = True
        Me.radDateRange.Location = New System.Drawing.Point(189, 16)
        Me.radDateRange.Name = "radDateRange"
        Me.radDateRange.Size = New System.Drawing.Size(83, 17)
        Me.radDateRange.TabIndex = 2
        Me.radDateRange.TabStop = True
        Me.radDateRange.Text = "Date Range"
        Me.radDateRange.UseVisualStyleBackColor = True
        '
        'radMtoD
        '
        Me.radMtoD.AutoSize = True
        Me.radMtoD.Location = New System.Drawing.Point(92, 17)
        Me.radMtoD.Name = "radMtoD"
        Me.radMtoD.Size = New System.Drawing.Size(97, 17)
        Me.radMtoD.TabIndex = 1
        Me.radMtoD.TabStop = True
        Me.radMtoD.Text = "Month To Date"
        Me.radMtoD.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 685)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1070, 22)
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tlpTotalRecords
        '
        Me.tlpTotalRecords.ActiveLinkColor = System.Drawing.Color.Black
        Me.tlpTotalRecords.BackColor = System.Drawing.Color.Black
        Me.tlpTotalRecords.ForeColor = System.Drawing.Color.Lime
        Me.tlpTotalRecords.Name = "tlpTotalRecords"
        Me.tlpTotalRecords.Size = New System.Drawing.Size(80, 17)
        Me.tlpTotalRecords.Text = "Total Records :"
        '
        'RadYtoD
        '
        Me.RadYtoD.AutoSize = True
        Me.RadYtoD.Location = New System.Drawing.Point(5, 17)
        Me.RadYtoD.Name = "RadYtoD"
        Me.RadYtoD.Size = New System.Drawing.Size(89, 17)
        Me.RadYtoD.TabIndex = 0
        Me.RadYtoD.TabStop = True
        Me.RadYtoD.Text = "Year To Date"
        Me.RadYtoD.UseVisualStyleBackColor = True
        '
        'btnGetData
        '
        Me.btnGetData.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnGetData.Location = New System.Drawing.Point(812, 14)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(75, 23)
        Me.btnGetData.TabIndex = 16
        Me.btnGetData.Text = "Get Data"
        Me.btnGetData.UseVisualStyleBackColor = False
        '
        'cfgbrokearge
        '
        Me.cfgbrokearge.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgbrokearge.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgbrokearge.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgbrokearge.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.cfgbrokearge.Location = New System.Drawing.Point(2, 50)
        Me.cfgbrokearge.Name = "cfgbrokearge"
        Me.cfgbrokearge.Rows.Count = 0
        Me.cfgbrokearge.Rows.DefaultSize = 18
        Me.cfgbrokearge.Rows.Fixed = 0
        Me.cfgbrokearge.Rows.MinSize = 22
        Me.cfgbrokearge.Size = New System.Drawing.Size(1068, 632)
        Me.cfgbrokearge.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgbrokearge.Styles"))
        Me.cfgbrokearge.TabIndex = 0
        Me.cfgbrokearge.Tag = "MisReport"
        '
        'grpDates
        '
        Me.grpDates.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.dtpTO)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.Controls.Add(Me.lblTO)
        Me.grpDates.Controls.Add(Me.radDateRange)
        Me.grpDates.Controls.Add(Me.radMtoD)
        Me.grpDates.Controls.Add(Me.RadYtoD)
        Me.grpDates.Location = New System.Drawing.Point(255, 0)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(536, 47)
        Me.grpDates.TabIndex = 15
        Me.grpDates.TabStop = False
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "dd-MMM-yyyy"
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(308, 15)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(98, 20)
        Me.dtpFrom.TabIndex = 6
        Me.dtpFrom.Visible = False
        '
        'lbDesignation
        '
        Me.lbDesignation.AutoSize = True
        Me.lbDesignation.Location = New System.Drawing.Point(6, 19)
        Me.lbDesignation.Name = "lbDesignation"
        Me.lbDesignation.Size = New System.Drawing.Size(65, 13)
        Me.lbDesignation.TabIndex = 0
        Me.lbDesignation.Text = "DesigNation"
        Me.lbDesignation.Visible = False
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.lblEntityID)
        Me.grpSearch.Controls.Add(Me.xtbSearch)
        Me.grpSearch.Controls.Add(Me.cmbDesignation)
        Me.grpSearch.Controls.Add(Me.lbDesignation)
        Me.grpSearch.Location = New System.Drawing.Point(2, -1)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(247, 47)
        Me.grpSearch.TabIndex = 14
        Me.grpSearch.TabStop = False
        '
        'lblEntityID
        '
        Me.lblEntityID.AutoSize = True
        Me.lblEntityID.Location = New System.Drawing.Point(24, 20)
        Me.lblEntityID.Name = "lblEntityID"
        Me.lblEntityID.Size = New System.Drawing.Size(47, 13)
        Me.lblEntityID.TabIndex = 19
        Me.lblEntityID.Text = "Entity ID"
        Me.lblEntityID.Visible = False
        '
        'xtbSearch
        '
        Me.xtbSearch.Alignment = 0
        Me.xtbSearch.AllowNegative = False
        Me.xtbSearch.AllowSpaces = True
        Me.xtbSearch.AllowSplChars = False
        Me.xtbSearch.Appearance = 0
        Me.xtbSearch.AssocCtl = ""
        Me.xtbSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbSearch.BorderStyle1 = 1
        Me.xtbSearch.CaseType = xtb.xtb.eCaseType.xUpper
        Me.xtbSearch.DataType = xtb.xtb.eDataType.xString
        Me.xtbSearch.DateMask = "dd/mm/yyyy"
        Me.xtbSearch.DecimalPlaces = CType(0, Short)
        Me.xtbSearch.DefaultText = ""
        Me.xtbSearch.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbSearch.Editable = True
        Me.xtbSearch.FieldName = ""
        Me.xtbSearch.ForeColor = System.Drawing.Color.Gray
        Me.xtbSearch.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbSearch.Location = New System.Drawing.Point(77, 15)
        Me.xtbSearch.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbSearch.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbSearch.MaintainState = True
        Me.xtbSearch.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbSearch.Name = "xtbSearch"
        Me.xtbSearch.Persist = False
        Me.xtbSearch.RangeMax = 0
        Me.xtbSearch.RangeMin = 0
        Me.xtbSearch.Required = False
        Me.xtbSearch.SaveData = True
        Me.xtbSearch.Size = New System.Drawing.Size(95, 20)
        Me.xtbSearch.TabIndex = 20
        Me.xtbSearch.TabOnReturnKey = True
        Me.xtbSearch.ValidData = False
        Me.xtbSearch.ValidKeys = ""
        Me.xtbSearch.ValidKeysData = Nothing
        Me.xtbSearch.Visible = False
        '
        'cmbDesignation
        '
        Me.cmbDesignation.FormattingEnabled = True
        Me.cmbDesignation.Location = New System.Drawing.Point(77, 15)
        Me.cmbDesignation.Name = "cmbDesignation"
        Me.cmbDesignation.Size = New System.Drawing.Size(164, 21)
        Me.cmbDesignation.TabIndex = 1
        Me.cmbDesignation.Visible = False
        '
        'cmnuOthers
        '
        Me.cmnuOthers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpSeparator1, Me.cmnuDateWiseRT})
        Me.cmnuOthers.Name = "cmnuOthers"
        Me.cmnuOthers.Size = New System.Drawing.Size(220, 32)
        '
        'tlpSeparator1
        '
        Me.tlpSeparator1.Name = "tlpSeparator1"
        Me.tlpSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'cmnuDateWiseRT
        '
        Me.cmnuDateWiseRT.Name = "cmnuDateWiseRT"
        Me.cmnuDateWiseRT.Size = New System.Drawing.Size(219, 22)
        Me.cmnuDateWiseRT.Text = "Date Wise Revenue Tracker"
        '
        'frmEntityWiseRevenueTracker
        '
        Me.AcceptButton = Me.btnGetData
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(1070, 707)
        Me.Controls.Add(Me.cfgbrokearge)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnGetData)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmEntityWiseRevenueTracker"
        Me.Text = "frmEntityWiseRevenueTracker"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.cfgbrokearge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.cmnuOthers.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpTO As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTO As System.Windows.Forms.Label
    Friend WithEvents radDateRange As System.Windows.Forms.RadioButton
    Friend WithEvents radMtoD As System.Windows.Forms.RadioButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RadYtoD As System.Windows.Forms.RadioButton
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    Friend WithEvents cfgbrokearge As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbDesignation As System.Windows.Forms.Label
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDesignation As System.Windows.Forms.ComboBox
    Friend WithEvents lblEntityID As System.Windows.Forms.Label
    Friend WithEvents xtbSearch As xtb.xtb
    Friend WithEvents cmnuOthers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuDateWiseRT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlpSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
