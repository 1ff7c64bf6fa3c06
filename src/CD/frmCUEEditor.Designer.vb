Option Strict Off
Option Explicit On
Namespace CD
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCUEEditor
    Inherits System.Windows.Forms.Form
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
	Public WithEvents txtYear As System.Windows.Forms.MaskedTextBox
	Public WithEvents txtArtist As System.Windows.Forms.TextBox
	Public WithEvents txtAlbum As System.Windows.Forms.TextBox
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents btnChangeCase As System.Windows.Forms.Button
	Public WithEvents chkUpdateAllColumns As System.Windows.Forms.CheckBox
	Public WithEvents optFirstLetterCaps As System.Windows.Forms.RadioButton
	Public WithEvents optAllFirstLettersCaps As System.Windows.Forms.RadioButton
	Public WithEvents lblYear As System.Windows.Forms.Label
	Public WithEvents imgLB As System.Windows.Forms.PictureBox
	Public WithEvents imgRB As System.Windows.Forms.PictureBox
	Public WithEvents imgRT As System.Windows.Forms.PictureBox
	Public WithEvents imgTF As System.Windows.Forms.PictureBox
	Public WithEvents imgLF As System.Windows.Forms.PictureBox
	Public WithEvents imgRF As System.Windows.Forms.PictureBox
	Public WithEvents imgBF As System.Windows.Forms.PictureBox
	Public WithEvents lblChangeCase As System.Windows.Forms.Label
	Public WithEvents lblArtist As System.Windows.Forms.Label
	Public WithEvents lblAlbum As System.Windows.Forms.Label
	Friend WithEvents rcList As AxXtremeReportControl.AxReportControl
	Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
	Friend WithEvents ssLabel As System.Windows.Forms.ToolStripStatusLabel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCUEEditor))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnFindFiles = New System.Windows.Forms.Button()
        Me.btnSwapArtistAndTitle = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtArtist = New System.Windows.Forms.TextBox()
        Me.txtAlbum = New System.Windows.Forms.TextBox()
        Me.txtYear = New System.Windows.Forms.MaskedTextBox()
        Me.btnChangeCase = New System.Windows.Forms.Button()
        Me.chkUpdateAllColumns = New System.Windows.Forms.CheckBox()
        Me.optFirstLetterCaps = New System.Windows.Forms.RadioButton()
        Me.optAllFirstLettersCaps = New System.Windows.Forms.RadioButton()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.imgLB = New System.Windows.Forms.PictureBox()
        Me.imgRB = New System.Windows.Forms.PictureBox()
        Me.imgRT = New System.Windows.Forms.PictureBox()
        Me.imgTF = New System.Windows.Forms.PictureBox()
        Me.imgLF = New System.Windows.Forms.PictureBox()
        Me.imgRF = New System.Windows.Forms.PictureBox()
        Me.imgBF = New System.Windows.Forms.PictureBox()
        Me.lblChangeCase = New System.Windows.Forms.Label()
        Me.lblArtist = New System.Windows.Forms.Label()
        Me.lblAlbum = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ssLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.rcList = New AxXtremeReportControl.AxReportControl()
        Me.btnSetArtist = New System.Windows.Forms.Button()
        Me.cmbGenre = New System.Windows.Forms.ComboBox()
        Me.lblGenre = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.imgLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgTF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgLF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgBF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.rcList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(485, 288)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(81, 25)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Ctrl-Enter")
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnFindFiles
        '
        Me.btnFindFiles.BackColor = System.Drawing.SystemColors.Control
        Me.btnFindFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnFindFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFindFiles.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnFindFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnFindFiles.Location = New System.Drawing.Point(121, 288)
        Me.btnFindFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFindFiles.Name = "btnFindFiles"
        Me.btnFindFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnFindFiles.Size = New System.Drawing.Size(92, 25)
        Me.btnFindFiles.TabIndex = 26
        Me.btnFindFiles.Text = "Find Files"
        Me.btnFindFiles.UseVisualStyleBackColor = False
        '
        'btnSwapArtistAndTitle
        '
        Me.btnSwapArtistAndTitle.BackColor = System.Drawing.SystemColors.Control
        Me.btnSwapArtistAndTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSwapArtistAndTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSwapArtistAndTitle.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnSwapArtistAndTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSwapArtistAndTitle.Location = New System.Drawing.Point(8, 288)
        Me.btnSwapArtistAndTitle.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSwapArtistAndTitle.Name = "btnSwapArtistAndTitle"
        Me.btnSwapArtistAndTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSwapArtistAndTitle.Size = New System.Drawing.Size(109, 25)
        Me.btnSwapArtistAndTitle.TabIndex = 27
        Me.btnSwapArtistAndTitle.Text = "Artist <> Title"
        Me.btnSwapArtistAndTitle.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(570, 288)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(81, 25)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'txtArtist
        '
        Me.txtArtist.AcceptsReturn = True
        Me.txtArtist.BackColor = System.Drawing.SystemColors.Window
        Me.txtArtist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtArtist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtArtist.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtArtist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArtist.Location = New System.Drawing.Point(60, 14)
        Me.txtArtist.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArtist.MaxLength = 80
        Me.txtArtist.Name = "txtArtist"
        Me.txtArtist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtArtist.Size = New System.Drawing.Size(258, 21)
        Me.txtArtist.TabIndex = 0
        Me.txtArtist.WordWrap = False
        '
        'txtAlbum
        '
        Me.txtAlbum.AcceptsReturn = True
        Me.txtAlbum.BackColor = System.Drawing.SystemColors.Window
        Me.txtAlbum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAlbum.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAlbum.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtAlbum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlbum.Location = New System.Drawing.Point(60, 38)
        Me.txtAlbum.MaxLength = 80
        Me.txtAlbum.Name = "txtAlbum"
        Me.txtAlbum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAlbum.Size = New System.Drawing.Size(283, 21)
        Me.txtAlbum.TabIndex = 2
        '
        'txtYear
        '
        Me.txtYear.AsciiOnly = True
        Me.txtYear.BackColor = System.Drawing.SystemColors.Window
        Me.txtYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtYear.Culture = New System.Globalization.CultureInfo("")
        Me.txtYear.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtYear.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtYear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtYear.Location = New System.Drawing.Point(60, 62)
        Me.txtYear.Mask = "####"
        Me.txtYear.Name = "txtYear"
        Me.txtYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtYear.Size = New System.Drawing.Size(41, 21)
        Me.txtYear.TabIndex = 3
        Me.txtYear.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnChangeCase
        '
        Me.btnChangeCase.BackColor = System.Drawing.SystemColors.Control
        Me.btnChangeCase.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnChangeCase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeCase.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnChangeCase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnChangeCase.Location = New System.Drawing.Point(559, 58)
        Me.btnChangeCase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnChangeCase.Name = "btnChangeCase"
        Me.btnChangeCase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnChangeCase.Size = New System.Drawing.Size(89, 25)
        Me.btnChangeCase.TabIndex = 6
        Me.btnChangeCase.Text = "Change case"
        Me.btnChangeCase.UseVisualStyleBackColor = False
        '
        'chkUpdateAllColumns
        '
        Me.chkUpdateAllColumns.BackColor = System.Drawing.SystemColors.Control
        Me.chkUpdateAllColumns.Checked = True
        Me.chkUpdateAllColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUpdateAllColumns.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUpdateAllColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUpdateAllColumns.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkUpdateAllColumns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUpdateAllColumns.Location = New System.Drawing.Point(547, 43)
        Me.chkUpdateAllColumns.Name = "chkUpdateAllColumns"
        Me.chkUpdateAllColumns.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUpdateAllColumns.Size = New System.Drawing.Size(99, 16)
        Me.chkUpdateAllColumns.TabIndex = 5
        Me.chkUpdateAllColumns.Text = "All columns"
        Me.chkUpdateAllColumns.UseVisualStyleBackColor = False
        '
        'optFirstLetterCaps
        '
        Me.optFirstLetterCaps.BackColor = System.Drawing.SystemColors.Control
        Me.optFirstLetterCaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.optFirstLetterCaps.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFirstLetterCaps.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optFirstLetterCaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFirstLetterCaps.Location = New System.Drawing.Point(364, 38)
        Me.optFirstLetterCaps.Name = "optFirstLetterCaps"
        Me.optFirstLetterCaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optFirstLetterCaps.Size = New System.Drawing.Size(177, 21)
        Me.optFirstLetterCaps.TabIndex = 3
        Me.optFirstLetterCaps.TabStop = True
        Me.optFirstLetterCaps.Text = "First letter only"
        Me.optFirstLetterCaps.UseVisualStyleBackColor = False
        '
        'optAllFirstLettersCaps
        '
        Me.optAllFirstLettersCaps.BackColor = System.Drawing.SystemColors.Control
        Me.optAllFirstLettersCaps.Checked = True
        Me.optAllFirstLettersCaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAllFirstLettersCaps.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAllFirstLettersCaps.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.optAllFirstLettersCaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAllFirstLettersCaps.Location = New System.Drawing.Point(364, 62)
        Me.optAllFirstLettersCaps.Name = "optAllFirstLettersCaps"
        Me.optAllFirstLettersCaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAllFirstLettersCaps.Size = New System.Drawing.Size(186, 21)
        Me.optAllFirstLettersCaps.TabIndex = 4
        Me.optAllFirstLettersCaps.TabStop = True
        Me.optAllFirstLettersCaps.Text = "First letter of any word"
        Me.optAllFirstLettersCaps.UseVisualStyleBackColor = False
        '
        'lblYear
        '
        Me.lblYear.BackColor = System.Drawing.Color.Transparent
        Me.lblYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYear.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblYear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYear.Location = New System.Drawing.Point(20, 64)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblYear.Size = New System.Drawing.Size(34, 19)
        Me.lblYear.TabIndex = 15
        Me.lblYear.Text = "Year"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'imgLB
        '
        Me.imgLB.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLB.Location = New System.Drawing.Point(704, 194)
        Me.imgLB.Name = "imgLB"
        Me.imgLB.Size = New System.Drawing.Size(20, 85)
        Me.imgLB.TabIndex = 16
        Me.imgLB.TabStop = False
        Me.imgLB.Visible = False
        '
        'imgRB
        '
        Me.imgRB.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgRB.Location = New System.Drawing.Point(784, 194)
        Me.imgRB.Name = "imgRB"
        Me.imgRB.Size = New System.Drawing.Size(25, 85)
        Me.imgRB.TabIndex = 17
        Me.imgRB.TabStop = False
        Me.imgRB.Visible = False
        '
        'imgRT
        '
        Me.imgRT.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgRT.Location = New System.Drawing.Point(784, 10)
        Me.imgRT.Name = "imgRT"
        Me.imgRT.Size = New System.Drawing.Size(25, 115)
        Me.imgRT.TabIndex = 18
        Me.imgRT.TabStop = False
        Me.imgRT.Visible = False
        '
        'imgTF
        '
        Me.imgTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgTF.Location = New System.Drawing.Point(728, 10)
        Me.imgTF.Name = "imgTF"
        Me.imgTF.Size = New System.Drawing.Size(50, 115)
        Me.imgTF.TabIndex = 19
        Me.imgTF.TabStop = False
        Me.imgTF.Visible = False
        '
        'imgLF
        '
        Me.imgLF.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLF.Location = New System.Drawing.Point(704, 134)
        Me.imgLF.Name = "imgLF"
        Me.imgLF.Size = New System.Drawing.Size(20, 50)
        Me.imgLF.TabIndex = 20
        Me.imgLF.TabStop = False
        Me.imgLF.Visible = False
        '
        'imgRF
        '
        Me.imgRF.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgRF.Location = New System.Drawing.Point(784, 134)
        Me.imgRF.Name = "imgRF"
        Me.imgRF.Size = New System.Drawing.Size(25, 50)
        Me.imgRF.TabIndex = 21
        Me.imgRF.TabStop = False
        Me.imgRF.Visible = False
        '
        'imgBF
        '
        Me.imgBF.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgBF.Location = New System.Drawing.Point(730, 194)
        Me.imgBF.Name = "imgBF"
        Me.imgBF.Size = New System.Drawing.Size(50, 85)
        Me.imgBF.TabIndex = 22
        Me.imgBF.TabStop = False
        Me.imgBF.Visible = False
        '
        'lblChangeCase
        '
        Me.lblChangeCase.BackColor = System.Drawing.Color.Transparent
        Me.lblChangeCase.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblChangeCase.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblChangeCase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblChangeCase.Location = New System.Drawing.Point(362, 10)
        Me.lblChangeCase.Name = "lblChangeCase"
        Me.lblChangeCase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblChangeCase.Size = New System.Drawing.Size(286, 15)
        Me.lblChangeCase.TabIndex = 12
        Me.lblChangeCase.Text = " Change case "
        '
        'lblArtist
        '
        Me.lblArtist.BackColor = System.Drawing.Color.Transparent
        Me.lblArtist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArtist.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblArtist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArtist.Location = New System.Drawing.Point(10, 16)
        Me.lblArtist.Name = "lblArtist"
        Me.lblArtist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArtist.Size = New System.Drawing.Size(47, 19)
        Me.lblArtist.TabIndex = 10
        Me.lblArtist.Text = "Artist"
        Me.lblArtist.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAlbum
        '
        Me.lblAlbum.BackColor = System.Drawing.Color.Transparent
        Me.lblAlbum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlbum.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblAlbum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlbum.Location = New System.Drawing.Point(10, 40)
        Me.lblAlbum.Name = "lblAlbum"
        Me.lblAlbum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlbum.Size = New System.Drawing.Size(47, 19)
        Me.lblAlbum.TabIndex = 9
        Me.lblAlbum.Text = "Album"
        Me.lblAlbum.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ssLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 442)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(826, 22)
        Me.StatusStrip1.TabIndex = 23
        '
        'ssLabel
        '
        Me.ssLabel.Name = "ssLabel"
        Me.ssLabel.Size = New System.Drawing.Size(811, 17)
        Me.ssLabel.Spring = True
        Me.ssLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rcList
        '
        Me.rcList.Location = New System.Drawing.Point(8, 98)
        Me.rcList.Name = "rcList"
        Me.rcList.OcxState = CType(resources.GetObject("rcList.OcxState"), System.Windows.Forms.AxHost.State)
        Me.rcList.Size = New System.Drawing.Size(655, 181)
        Me.rcList.TabIndex = 7
        '
        'btnSetArtist
        '
        Me.btnSetArtist.CausesValidation = False
        Me.btnSetArtist.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSetArtist.Font = New System.Drawing.Font("Tahoma", 6.0!)
        Me.btnSetArtist.Location = New System.Drawing.Point(319, 14)
        Me.btnSetArtist.Name = "btnSetArtist"
        Me.btnSetArtist.Size = New System.Drawing.Size(25, 21)
        Me.btnSetArtist.TabIndex = 1
        Me.btnSetArtist.Text = ">>"
        Me.btnSetArtist.UseVisualStyleBackColor = True
        '
        'cmbGenre
        '
        Me.cmbGenre.BackColor = System.Drawing.SystemColors.Window
        Me.cmbGenre.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbGenre.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbGenre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbGenre.Location = New System.Drawing.Point(206, 62)
        Me.cmbGenre.Name = "cmbGenre"
        Me.cmbGenre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbGenre.Size = New System.Drawing.Size(137, 21)
        Me.cmbGenre.Sorted = True
        Me.cmbGenre.TabIndex = 4
        '
        'lblGenre
        '
        Me.lblGenre.BackColor = System.Drawing.Color.Transparent
        Me.lblGenre.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGenre.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGenre.Location = New System.Drawing.Point(158, 64)
        Me.lblGenre.Name = "lblGenre"
        Me.lblGenre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGenre.Size = New System.Drawing.Size(47, 17)
        Me.lblGenre.TabIndex = 25
        Me.lblGenre.Text = "Genre"
        Me.lblGenre.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmCUEEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = My.Resources.Img_EditCUE
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(826, 464)
        Me.Controls.Add(Me.btnSwapArtistAndTitle)
        Me.Controls.Add(Me.btnFindFiles)
        Me.Controls.Add(Me.cmbGenre)
        Me.Controls.Add(Me.lblGenre)
        Me.Controls.Add(Me.btnSetArtist)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.rcList)
        Me.Controls.Add(Me.txtYear)
        Me.Controls.Add(Me.txtArtist)
        Me.Controls.Add(Me.txtAlbum)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnChangeCase)
        Me.Controls.Add(Me.chkUpdateAllColumns)
        Me.Controls.Add(Me.optFirstLetterCaps)
        Me.Controls.Add(Me.optAllFirstLettersCaps)
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me.imgLB)
        Me.Controls.Add(Me.imgRB)
        Me.Controls.Add(Me.imgRT)
        Me.Controls.Add(Me.imgTF)
        Me.Controls.Add(Me.imgLF)
        Me.Controls.Add(Me.imgRF)
        Me.Controls.Add(Me.imgBF)
        Me.Controls.Add(Me.lblChangeCase)
        Me.Controls.Add(Me.lblArtist)
        Me.Controls.Add(Me.lblAlbum)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.HelpButton = True
        Me.HelpProvider1.SetHelpKeyword(Me, "1018")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(49, 493)
        Me.MinimumSize = New System.Drawing.Size(775, 450)
        Me.Name = "frmCUEEditor"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Edit CUE file"
        CType(Me.imgLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgTF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgLF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgBF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.rcList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetArtist As System.Windows.Forms.Button
    Public WithEvents cmbGenre As System.Windows.Forms.ComboBox
    Public WithEvents lblGenre As System.Windows.Forms.Label
    Public WithEvents btnFindFiles As System.Windows.Forms.Button
    Public WithEvents btnSwapArtistAndTitle As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region 
End Class
End Namespace
