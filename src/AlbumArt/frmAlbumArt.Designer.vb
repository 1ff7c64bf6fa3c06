Namespace AlbumArt
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlbumArt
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
	Public WithEvents tmrShowAlbumArt As System.Windows.Forms.Timer
	Public WithEvents imgArt As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.tmrShowAlbumArt = New System.Windows.Forms.Timer(components)
		Me.imgArt = New System.Windows.Forms.PictureBox
		Me.cmsContextMenu = New System.Windows.Forms.ContextMenuStrip(components)
		Me.tsmAlwaysOnTop = New System.Windows.Forms.ToolStripMenuItem
		Me.tsSeparator1 = New System.Windows.Forms.ToolStripSeparator
		Me.tsmX100 = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmX200 = New System.Windows.Forms.ToolStripMenuItem
		Me.tsmX300 = New System.Windows.Forms.ToolStripMenuItem
		Me.tsSaveSeparator = New System.Windows.Forms.ToolStripSeparator
		Me.tsmSaveToFile = New System.Windows.Forms.ToolStripMenuItem
		Me.tsHideSeparator = New System.Windows.Forms.ToolStripSeparator
		Me.tsmHide = New System.Windows.Forms.ToolStripMenuItem
		Me.tmrShowEmbeddedArt = New System.Windows.Forms.Timer(components)
		Me.tmrShowExternalArt = New System.Windows.Forms.Timer(components)
		CType(Me.imgArt, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cmsContextMenu.SuspendLayout()
		Me.SuspendLayout()
		Me.tmrShowAlbumArt.Interval = 10
		'
		'imgArt
		'
		Me.imgArt.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgArt.ErrorImage = Nothing
		Me.imgArt.InitialImage = Nothing
		Me.imgArt.Location = New System.Drawing.Point(0, 0)
		Me.imgArt.Name = "imgArt"
		Me.imgArt.Size = New System.Drawing.Size(100, 100)
		Me.imgArt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgArt.TabIndex = 0
		Me.imgArt.TabStop = False
		'
		'cmsContextMenu
		'
		Me.cmsContextMenu.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.cmsContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAlwaysOnTop, Me.tsSeparator1, Me.tsmX100, Me.tsmX200, Me.tsmX300, Me.tsSaveSeparator, Me.tsmSaveToFile, Me.tsHideSeparator, Me.tsmHide})
		Me.cmsContextMenu.Name = "cmsContextMenu"
		Me.cmsContextMenu.Size = New System.Drawing.Size(147, 154)
		'
		'tsmAlwaysOnTop
		'
		Me.tsmAlwaysOnTop.Name = "tsmAlwaysOnTop"
		Me.tsmAlwaysOnTop.Size = New System.Drawing.Size(146, 22)
		Me.tsmAlwaysOnTop.Text = "Always On Top"
		'
		'tsSeparator1
		'
		Me.tsSeparator1.Name = "tsSeparator1"
		Me.tsSeparator1.Size = New System.Drawing.Size(143, 6)
		'
		'tsmX100
		'
		Me.tsmX100.Name = "tsmX100"
		Me.tsmX100.Size = New System.Drawing.Size(146, 22)
		Me.tsmX100.Text = "100 x 100"
		'
		'tsmX200
		'
		Me.tsmX200.Name = "tsmX200"
		Me.tsmX200.Size = New System.Drawing.Size(146, 22)
		Me.tsmX200.Text = "200 x 200"
		'
		'tsmX300
		'
		Me.tsmX300.Name = "tsmX300"
		Me.tsmX300.Size = New System.Drawing.Size(146, 22)
		Me.tsmX300.Text = "300 x 300"
		'
		'tsSaveSeparator
		'
		Me.tsSaveSeparator.Name = "tsSaveSeparator"
		Me.tsSaveSeparator.Size = New System.Drawing.Size(143, 6)
		'
		'tsmSaveToFile
		'
		Me.tsmSaveToFile.Name = "tsmSaveToFile"
		Me.tsmSaveToFile.Size = New System.Drawing.Size(146, 22)
		Me.tsmSaveToFile.Text = "Save"
		'
		'tsHideSeparator
		'
		Me.tsHideSeparator.Name = "tsHideSeparator"
		Me.tsHideSeparator.Size = New System.Drawing.Size(143, 6)
		'
		'tsmHide
		'
		Me.tsmHide.Name = "tsmHide"
		Me.tsmHide.Size = New System.Drawing.Size(146, 22)
		Me.tsmHide.Text = "Hide"
		'
		'tmrShowEmbeddedArt
		'
		Me.tmrShowEmbeddedArt.Interval = 10
		'
		'tmrShowExternalArt
		'
		Me.tmrShowExternalArt.Interval = 10
		'
		'frmAlbumArt
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(301, 324)
		Me.ContextMenuStrip = Me.cmsContextMenu
		Me.ControlBox = False
		Me.Controls.Add(Me.imgArt)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Location = New System.Drawing.Point(1038, 128)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(100, 100)
		Me.Name = "frmAlbumArt"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Album Art"
		CType(Me.imgArt, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cmsContextMenu.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents cmsContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmAlwaysOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmX100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmX200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmX300 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents tmrShowEmbeddedArt As System.Windows.Forms.Timer
    Public WithEvents tmrShowExternalArt As System.Windows.Forms.Timer
    Friend WithEvents tsHideSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSaveSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmSaveToFile As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
End Namespace
