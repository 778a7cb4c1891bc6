Namespace App.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainEN
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainEN))
        Me.chkSize = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnAddImage = New System.Windows.Forms.ToolStripButton()
        Me.btnAddFolder = New System.Windows.Forms.ToolStripButton()
        Me.btnClearAll = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnRemoveSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemoveFinished = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnHomepage = New System.Windows.Forms.ToolStripButton()
        Me.btnHelp = New System.Windows.Forms.ToolStripButton()
        Me.btnRegister = New System.Windows.Forms.ToolStripButton()
        Me.lblSaveLocation = New System.Windows.Forms.Label()
        Me.btnBrowser = New System.Windows.Forms.Button()
        Me.txtSaveLocation = New System.Windows.Forms.TextBox()
        Me.cboUnit = New System.Windows.Forms.ComboBox()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.chkWidth = New System.Windows.Forms.CheckBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.chkHeight = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.dvImages = New App.Controls.DoubleBufferedGrid()
        Me.fileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fileSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.imageSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.state = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RootPathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dvImages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkSize
        '
        Me.chkSize.AutoSize = True
        Me.chkSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSize.Location = New System.Drawing.Point(9, 301)
        Me.chkSize.Name = "chkSize"
        Me.chkSize.Size = New System.Drawing.Size(284, 19)
        Me.chkSize.TabIndex = 1
        Me.chkSize.Text = "减少图像文件大小小于或等于"
        Me.chkSize.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAddImage, Me.btnAddFolder, Me.btnClearAll, Me.ToolStripSeparator1, Me.btnHomepage, Me.btnHelp, Me.btnRegister})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(714, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnAddImage
        '
        Me.btnAddImage.Image = CType(resources.GetObject("btnAddImage.Image"), System.Drawing.Image)
        Me.btnAddImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddImage.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnAddImage.Name = "btnAddImage"
        Me.btnAddImage.Size = New System.Drawing.Size(75, 21)
        Me.btnAddImage.Text = "添加文件"
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Image = CType(resources.GetObject("btnAddFolder.Image"), System.Drawing.Image)
        Me.btnAddFolder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddFolder.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(85, 21)
        Me.btnAddFolder.Text = "添加文件夹"
        '
        'btnClearAll
        '
        Me.btnClearAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRemoveSelected, Me.btnRemoveFinished})
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClearAll.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(115, 21)
        Me.btnClearAll.Text = "清除所有项目"
        '
        'btnRemoveSelected
        '
        Me.btnRemoveSelected.Name = "btnRemoveSelected"
        Me.btnRemoveSelected.Size = New System.Drawing.Size(195, 22)
        Me.btnRemoveSelected.Text = "清除所选项目"
        '
        'btnRemoveFinished
        '
        Me.btnRemoveFinished.Name = "btnRemoveFinished"
        Me.btnRemoveFinished.Size = New System.Drawing.Size(195, 22)
        Me.btnRemoveFinished.Text = "清除完成项目"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnHomepage
        '
        Me.btnHomepage.Image = CType(resources.GetObject("btnHomepage.Image"), System.Drawing.Image)
        Me.btnHomepage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHomepage.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnHomepage.Name = "btnHomepage"
        Me.btnHomepage.Size = New System.Drawing.Size(89, 21)
        Me.btnHomepage.Text = "主页"
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHelp.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(90, 21)
        Me.btnHelp.Text = "在线帮助"
        '
        'btnRegister
        '
        Me.btnRegister.Image = CType(resources.GetObject("btnRegister.Image"), System.Drawing.Image)
        Me.btnRegister.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRegister.Margin = New System.Windows.Forms.Padding(0, 2, 5, 2)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(114, 21)
        Me.btnRegister.Text = "注册软件"
        '
        'lblSaveLocation
        '
        Me.lblSaveLocation.AutoSize = True
        Me.lblSaveLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveLocation.Location = New System.Drawing.Point(5, 272)
        Me.lblSaveLocation.Name = "lblSaveLocation"
        Me.lblSaveLocation.Size = New System.Drawing.Size(59, 15)
        Me.lblSaveLocation.TabIndex = 6
        Me.lblSaveLocation.Text = "Save to："
        '
        'btnBrowser
        '
        Me.btnBrowser.Location = New System.Drawing.Point(604, 268)
        Me.btnBrowser.Name = "btnBrowser"
        Me.btnBrowser.Size = New System.Drawing.Size(99, 25)
        Me.btnBrowser.TabIndex = 7
        Me.btnBrowser.Text = "浏览..."
        Me.btnBrowser.UseVisualStyleBackColor = True
        '
        'txtSaveLocation
        '
        Me.txtSaveLocation.Location = New System.Drawing.Point(74, 270)
        Me.txtSaveLocation.Name = "txtSaveLocation"
        Me.txtSaveLocation.ReadOnly = True
        Me.txtSaveLocation.Size = New System.Drawing.Size(519, 20)
        Me.txtSaveLocation.TabIndex = 8
        '
        'cboUnit
        '
        Me.cboUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUnit.Enabled = False
        Me.cboUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUnit.FormattingEnabled = True
        Me.cboUnit.Items.AddRange(New Object() {"KB", "MB"})
        Me.cboUnit.Location = New System.Drawing.Point(385, 300)
        Me.cboUnit.Name = "cboUnit"
        Me.cboUnit.Size = New System.Drawing.Size(51, 21)
        Me.cboUnit.TabIndex = 9
        '
        'txtSize
        '
        Me.txtSize.Enabled = False
        Me.txtSize.Location = New System.Drawing.Point(299, 300)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(79, 20)
        Me.txtSize.TabIndex = 10
        '
        'chkWidth
        '
        Me.chkWidth.AutoSize = True
        Me.chkWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWidth.Location = New System.Drawing.Point(9, 330)
        Me.chkWidth.Name = "chkWidth"
        Me.chkWidth.Size = New System.Drawing.Size(275, 19)
        Me.chkWidth.TabIndex = 11
        Me.chkWidth.Text = "减少图像宽度小于或等于"
        Me.chkWidth.UseVisualStyleBackColor = True
        '
        'txtWidth
        '
        Me.txtWidth.Enabled = False
        Me.txtWidth.Location = New System.Drawing.Point(299, 329)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(79, 20)
        Me.txtWidth.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(385, 332)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 15)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "像素"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(385, 361)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 15)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "像素"
        '
        'txtHeight
        '
        Me.txtHeight.Enabled = False
        Me.txtHeight.Location = New System.Drawing.Point(299, 358)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(79, 20)
        Me.txtHeight.TabIndex = 15
        '
        'chkHeight
        '
        Me.chkHeight.AutoSize = True
        Me.chkHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHeight.Location = New System.Drawing.Point(9, 359)
        Me.chkHeight.Name = "chkHeight"
        Me.chkHeight.Size = New System.Drawing.Size(277, 19)
        Me.chkHeight.TabIndex = 14
        Me.chkHeight.Text = "减少图像高度小于或等于"
        Me.chkHeight.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-20, 386)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(769, 7)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(499, 404)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(99, 28)
        Me.btnStart.TabIndex = 18
        Me.btnStart.Text = "开始"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(604, 404)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(99, 28)
        Me.btnExit.TabIndex = 19
        Me.btnExit.Text = "退出"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "ok")
        Me.ImageList1.Images.SetKeyName(1, "error")
        '
        'dvImages
        '
        Me.dvImages.AllowUserToAddRows = False
        Me.dvImages.AllowUserToDeleteRows = False
        Me.dvImages.AllowUserToResizeRows = False
        Me.dvImages.BackgroundColor = System.Drawing.Color.White
        Me.dvImages.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dvImages.ColumnHeadersHeight = 22
        Me.dvImages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dvImages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fileName, Me.fileSize, Me.imageSize, Me.state, Me.RootPathColumn})
        Me.dvImages.GridColor = System.Drawing.SystemColors.Window
        Me.dvImages.Location = New System.Drawing.Point(0, 25)
        Me.dvImages.Name = "dvImages"
        Me.dvImages.ReadOnly = True
        Me.dvImages.RowHeadersVisible = False
        Me.dvImages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dvImages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dvImages.Size = New System.Drawing.Size(714, 233)
        Me.dvImages.TabIndex = 20
        '
        'fileName
        '
        Me.fileName.HeaderText = "文件名"
        Me.fileName.Name = "fileName"
        Me.fileName.ReadOnly = True
        Me.fileName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fileName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.fileName.Width = 440
        '
        'fileSize
        '
        Me.fileSize.HeaderText = "文件大小"
        Me.fileSize.Name = "fileSize"
        Me.fileSize.ReadOnly = True
        Me.fileSize.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fileSize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'imageSize
        '
        Me.imageSize.HeaderText = "图片大小"
        Me.imageSize.Name = "imageSize"
        Me.imageSize.ReadOnly = True
        Me.imageSize.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.imageSize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'state
        '
        Me.state.HeaderText = "状态"
        Me.state.Name = "state"
        Me.state.ReadOnly = True
        Me.state.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.state.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.state.Width = 50
        '
        'RootPathColumn
        '
        Me.RootPathColumn.HeaderText = "Root Path"
        Me.RootPathColumn.Name = "root"
        Me.RootPathColumn.ReadOnly = True
        Me.RootPathColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RootPathColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.RootPathColumn.Visible = False
        '
        'frmMainEN
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(714, 443)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtHeight)
        Me.Controls.Add(Me.chkHeight)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWidth)
        Me.Controls.Add(Me.chkWidth)
        Me.Controls.Add(Me.txtSize)
        Me.Controls.Add(Me.cboUnit)
        Me.Controls.Add(Me.txtSaveLocation)
        Me.Controls.Add(Me.btnBrowser)
        Me.Controls.Add(Me.lblSaveLocation)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.chkSize)
        Me.Controls.Add(Me.dvImages)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMainEN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selsaren Image Resizer"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dvImages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkSize As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAddImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAddFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClearAll As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnRemoveSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemoveFinished As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnHomepage As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRegister As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblSaveLocation As System.Windows.Forms.Label
    Friend WithEvents btnBrowser As System.Windows.Forms.Button
    Friend WithEvents txtSaveLocation As System.Windows.Forms.TextBox
    Friend WithEvents cboUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents chkWidth As System.Windows.Forms.CheckBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents chkHeight As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents dvImages As App.Controls.DoubleBufferedGrid
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents fileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fileSize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents imageSize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents state As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RootPathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
