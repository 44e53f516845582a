<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSalesMisReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSalesMisReport))
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.btnSearch = New System.Windows.Forms.Button
        Me.lblEntityID = New System.Windows.Forms.Label
        Me.xtbSearch = New xtb.xtb(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cfgbrokearge = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.grpDates = New System.Windows.Forms.GroupBox
        Me.lblExch = New System.Windows.Forms.Label
        Me.cmbExch = New System.Windows.Forms.ComboBox
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.dtpTO = New System.Windows.Forms.DateTimePicker
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTO = New System.Windows.Forms.Label
        Me.radDateRange = New System.Windows.Forms.RadioButton
        Me.radMtoD = New System.Windows.Forms.RadioButton
        Me.RadYtoD = New System.Windows.Forms.RadioButton
        Me.btnGetData = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmnuOthers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tlpSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuDateWiseRT = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnBack = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.cfgbrokearge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSearch.SuspendLayout()
        Me.grpDates.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.cmnuOthers.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.BackColor = System.Drawing.Color.Azure
        Me.TreeView1.Location = New System.Drawing.Point(-2, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(170, 636)
        Me.TreeView1.TabIndex = 0
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnSearch.Location = New System.Drawing.Point(160, 12)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'lblEntityID
        '
        Me.lblEntityID.AutoSize = True
        Me.lblEntityID.Location = New System.Drawing.Point(6, 19)
        Me.lblEntityID.Name = "lblEntityID"
        Me.lblEntityID.Size = New System.Drawing.Size(47, 13)
        Me.lblEntityID.TabIndex = 0
        Me.lblEntityID.Text = "Entity ID"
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
        Me.xtbSearch.CaseType = 1
        Me.xtbSearch.DataType = CType(0, Short)
        Me.xtbSearch.DateMask = "dd/mm/yyyy"
        Me.xtbSearch.DecimalPlaces = CType(0, Short)
        Me.xtbSearch.DefaultText = ""
        Me.xtbSearch.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbSearch.Editable = True
        Me.xtbSearch.FieldName = ""
        Me.xtbSearch.ForeColor = System.Drawing.Color.Gray
        Me.xtbSearch.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbSearch.Location = New System.Drawing.Point(59, 14)
        Me.xtbSearch.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbSearch.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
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
        Me.xtbSearch.TabIndex = 1
        Me.xtbSearch.TabOnReturnKey = True
        Me.xtbSearch.ValidData = True
        Me.xtbSearch.ValidKeys = ""
        Me.xtbSearch.ValidKeysData = Nothing
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 53)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.SlateGray
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.SlateGray
        Me.SplitContainer1.Panel2.Controls.Add(Me.cfgbrokearge)
        Me.SplitContainer1.Size = New System.Drawing.Size(1056, 659)
        Me.SplitContainer1.SplitterDistance = 171
        Me.SplitContainer1.TabIndex = 7
        '
        'cfgbrokearge
        '
        Me.cfgbrokearge.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgbrokearge.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgbrokearge.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgbrokearge.ColumnInfo = "0,0,0,0,0,90,Columns:"
        Me.cfgbrokearge.Location = New System.Drawing.Point(3, 3)
        Me.cfgbrokearge.Name = "cfgbrokearge"
        Me.cfgbrokearge.Rows.Count = 0
        Me.cfgbrokearge.Rows.DefaultSize = 18
        Me.cfgbrokearge.Rows.Fixed = 0
        Me.cfgbrokearge.Rows.MinSize = 22
        Me.cfgbrokearge.Size = New System.Drawing.Size(875, 633)
        Me.cfgbrokearge.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgbrokearge.Styles"))
        Me.cfgbrokearge.TabIndex = 0
        Me.cfgbrokearge.Tag = "MisReport"
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.lblEntityID)
        Me.grpSearch.Controls.Add(Me.xtbSearch)
        Me.grpSearch.Controls.Add(Me.btnSearch)
        Me.grpSearch.Location = New System.Drawing.Point(2, 0)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(247, 47)
        Me.grpSearch.TabIndex = 0
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Search"
        '
        'grpDates
        '
        Me.grpDates.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpDates.Controls.Add(Me.lblExch)
        Me.grpDates.Controls.Add(Me.cmbExch)
        Me.grpDates.Controls.Add(Me.dtpFrom)
        Me.grpDates.Controls.Add(Me.dtpTO)
        Me.grpDates.Controls.Add(Me.lblFrom)
        Me.grpDates.Controls.Add(Me.lblTO)
        Me.grpDates.Controls.Add(Me.radDateRange)
        Me.grpDates.Controls.Add(Me.radMtoD)
        Me.grpDates.Controls.Add(Me.RadYtoD)
        Me.grpDates.Location = New System.Drawing.Point(259, 0)
        Me.grpDates.Name = "grpDates"
        Me.grpDates.Size = New System.Drawing.Size(657, 47)
        Me.grpDates.TabIndex = 1
        Me.grpDates.TabStop = False
        '
        'lblExch
        '
        Me.lblExch.AutoSize = True
        Me.lblExch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExch.Location = New System.Drawing.Point(7, 19)
        Me.lblExch.Name = "lblExch"
        Me.lblExch.Size = New System.Drawing.Size(34, 13)
        Me.lblExch.TabIndex = 8
        Me.lblExch.Text = "Exch:"
        '
        'cmbExch
        '
        Me.cmbExch.FormattingEnabled = True
        Me.cmbExch.Location = New System.Drawing.Point(45, 16)
        Me.cmbExch.Name = "cmbExch"
        Me.cmbExch.Size = New System.Drawing.Size(62, 21)
        Me.cmbExch.TabIndex = 7
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "dd-MMM-yyyy"
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(430, 15)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(98, 20)
        Me.dtpFrom.TabIndex = 6
        Me.dtpFrom.Visible = False
        '
        'dtpTO
        '
        Me.dtpTO.CustomFormat = "dd-MMM-yyyy"
        Me.dtpTO.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTO.Location = New System.Drawing.Point(556, 14)
        Me.dtpTO.Name = "dtpTO"
        Me.dtpTO.Size = New System.Drawing.Size(94, 20)
        Me.dtpTO.TabIndex = 4
        Me.dtpTO.Visible = False
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(392, 18)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(36, 13)
        Me.lblFrom.TabIndex = 5
        Me.lblFrom.Text = "From :"
        Me.lblFrom.Visible = False
        '
        'lblTO
        '
        Me.lblTO.AutoSize = True
        Me.lblTO.Location = New System.Drawing.Point(529, 19)
        Me.lblTO.Name = "lblTO"
        Me.lblTO.Size = New System.Drawing.Size(26, 13)
        Me.lblTO.TabIndex = 3
        Me.lblTO.Text = "To :"
        Me.lblTO.Visible = False
        '
        'radDateRange
        '
        Me.radDateRange.AutoSize = True
        Me.radDateRange.Location = New System.Drawing.Point(311, 16)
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
        Me.radMtoD.Location = New System.Drawing.Point(214, 17)
        Me.radMtoD.Name = "radMtoD"
        Me.radMtoD.Size = New System.Drawing.Size(97, 17)
        Me.radMtoD.TabIndex = 1
        Me.radMtoD.TabStop = True
        Me.radMtoD.Text = "Month To Date"
        Me.radMtoD.UseVisualStyleBackColor = True
        '
        'RadYtoD
        '
        Me.RadYtoD.AutoSize = True
        Me.RadYtoD.Location = New System.Drawing.Point(122, 18)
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
        Me.btnGetData.Location = New System.Drawing.Point(925, 3)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(75, 23)
        Me.btnGetData.TabIndex = 2
        Me.btnGetData.Text = "Get Data"
        Me.btnGetData.UseVisualStyleBackColor = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 692)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1056, 22)
        Me.StatusStrip1.TabIndex = 13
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
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnBack.Location = New System.Drawing.Point(925, 29)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 14
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'frmSalesMisReport
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(1056, 714)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.grpDates)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.btnGetData)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSalesMisReport"
        Me.Text = "frmSalesMisReport"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.cfgbrokearge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.grpDates.ResumeLayout(False)
        Me.grpDates.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.cmnuOthers.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblEntityID As System.Windows.Forms.Label
    Friend WithEvents xtbSearch As xtb.xtb
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents cfgbrokearge As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grpDates As System.Windows.Forms.GroupBox
    Friend WithEvents radDateRange As System.Windows.Forms.RadioButton
    Friend WithEvents radMtoD As System.Windows.Forms.RadioButton
    Friend WithEvents RadYtoD As System.Windows.Forms.RadioButton
    Friend WithEvents dtpTO As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTO As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmnuOthers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tlpSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuDateWiseRT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents cmbExch As System.Windows.Forms.ComboBox
    Friend WithEvents lblExch As System.Windows.Forms.Label
End Class
