Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAllClientMarginLedger
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllClientMarginLedger))
        Me.cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveToExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.cfgAllClientMargin = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tlpTotalRecords = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmnu.SuspendLayout()
        CType(Me.cfgAllClientMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmnu
        '
        Me.cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.mnuSaveToExcel})
        Me.cmnu.Name = "cmnu"
        Me.cmnu.Size = New System.Drawing.Size(153, 48)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(152, 22)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuSaveToExcel
        '
        Me.mnuSaveToExcel.Name = "mnuSaveToExcel"
        Me.mnuSaveToExcel.Size = New System.Drawing.Size(152, 22)
        Me.mnuSaveToExcel.Text = "Save To Excel"
        '
        'cfgAllClientMargin
        '
        Me.cfgAllClientMargin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cfgAllClientMargin.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgAllClientMargin.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgAllClientMargin.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgAllClientMargin.ContextMenuStrip = Me.cmnu
        Me.cfgAllClientMargin.Location = New System.Drawing.Point(-2, -1)
        Me.cfgAllClientMargin.Name = "cfgAllClientMargin"
        Me.cfgAllClientMargin.Rows.DefaultSize = 18
        Me.cfgAllClientMargin.Rows.MinSize = 22
        Me.cfgAllClientMargin.Size = New System.Drawing.Size(912, 429)
        Me.cfgAllClientMargin.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgAllClientMargin.Styles"))
        Me.cfgAllClientMargin.TabIndex = 9
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlpTotalRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 406)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(910, 22)
        Me.StatusStrip1.TabIndex = 10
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
        'frmAllClientMarginLedger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(910, 428)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cfgAllClientMargin)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmAllClientMarginLedger"
        Me.Text = "All Client Margin Ledger"
        Me.cmnu.ResumeLayout(False)
        CType(Me.cfgAllClientMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSaveToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cfgAllClientMargin As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpTotalRecords As System.Windows.Forms.ToolStripStatusLabel
#End Region
End Class
