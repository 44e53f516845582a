<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUploadCheque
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUploadCheque))
        Me.picchequeimage = New System.Windows.Forms.PictureBox()
        CType(Me.picchequeimage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picchequeimage
        '
        Me.picchequeimage.Location = New System.Drawing.Point(2, 2)
        Me.picchequeimage.Name = "picchequeimage"
        Me.picchequeimage.Size = New System.Drawing.Size(611, 312)
        Me.picchequeimage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picchequeimage.TabIndex = 3
        Me.picchequeimage.TabStop = False
        '
        'frmUploadCheque
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(615, 316)
        Me.Controls.Add(Me.picchequeimage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUploadCheque"
        Me.Text = "UploadCheque"
        CType(Me.picchequeimage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picchequeimage As System.Windows.Forms.PictureBox
End Class
