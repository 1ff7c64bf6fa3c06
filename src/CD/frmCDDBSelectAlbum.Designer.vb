Namespace CD
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCDDBSelectAlbum
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	 Public WithEvents cmdSubmit As System.Windows.Forms.Button
	 Public WithEvents lstList As System.Windows.Forms.ListBox
	 Public WithEvents cmdSelect As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdSubmit = New System.Windows.Forms.Button
		Me.lstList = New System.Windows.Forms.ListBox
		Me.cmdSelect = New System.Windows.Forms.Button
		Me.SuspendLayout()
		Me.cmdSubmit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubmit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSubmit.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdSubmit.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdSubmit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSubmit.Location = New System.Drawing.Point(188, 156)
		Me.cmdSubmit.Name = "cmdSubmit"
		Me.cmdSubmit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSubmit.Size = New System.Drawing.Size(119, 30)
		Me.cmdSubmit.TabIndex = 1
		Me.cmdSubmit.Text = " Cancel "
		Me.cmdSubmit.UseVisualStyleBackColor = False
		Me.lstList.BackColor = System.Drawing.SystemColors.Window
		Me.lstList.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstList.IntegralHeight = False
		Me.lstList.Location = New System.Drawing.Point(2, 2)
		Me.lstList.Name = "lstList"
		Me.lstList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstList.Size = New System.Drawing.Size(305, 152)
		Me.lstList.TabIndex = 2
		Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelect.Location = New System.Drawing.Point(2, 156)
		Me.cmdSelect.Name = "cmdSelect"
		Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelect.Size = New System.Drawing.Size(180, 30)
		Me.cmdSelect.TabIndex = 0
		Me.cmdSelect.Text = " OK "
		Me.cmdSelect.UseVisualStyleBackColor = False
		Me.AcceptButton = Me.cmdSelect
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdSubmit
		Me.ClientSize = New System.Drawing.Size(309, 189)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdSubmit)
		Me.Controls.Add(Me.lstList)
		Me.Controls.Add(Me.cmdSelect)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(942, 190)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCDDBSelectAlbum"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select one:"
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
End Namespace
