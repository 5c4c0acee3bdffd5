Partial Class frmCheckout
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckout))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cpnlMode = New Ralvaria.Controls.CustomPanel()
        Me.lblCurrentZone = New System.Windows.Forms.LinkLabel()
        Me.pbConnected = New System.Windows.Forms.PictureBox()
        Me.btnChangeMode = New AutoScaleButton.AutoScaleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picModeLeft = New System.Windows.Forms.PictureBox()
        Me.picModeRight = New System.Windows.Forms.PictureBox()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.pnlCheckInOut = New System.Windows.Forms.Panel()
        Me.cpnlDBView = New Ralvaria.Controls.CustomPanel()
        Me.picReadyToSetZone = New System.Windows.Forms.PictureBox()
        Me.imgSearch = New ImageListControl.ctlImageList()
        Me.btnTryPrint = New System.Windows.Forms.Button()
        Me.dgvResults = New System.Windows.Forms.DataGridView()
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.colTN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSerialNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.picReadyToScanUsers = New System.Windows.Forms.PictureBox()
        Me.dgvItems = New System.Windows.Forms.DataGridView()
        Me.colQty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCatalog = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colItemType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIssuedTo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colItemId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CatalogItemID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblError = New System.Windows.Forms.Label()
        Me.pnlReadyToScanItems = New Ralvaria.Controls.NonFlickerPanel()
        Me.picReadyToScanItems = New System.Windows.Forms.PictureBox()
        Me.cpGridTitle = New Ralvaria.Controls.CustomPanel()
        Me.cbTransactionBack = New Ralvaria.Controls.CustomPanel()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.picEmpOrItemImage = New System.Windows.Forms.PictureBox()
        Me.txtStatusWithPic = New System.Windows.Forms.TextBox()
        Me.cpnlInput = New Ralvaria.Controls.CustomPanel()
        Me.txtInput = New EnhancedTextBox.EnhancedTextBox()
        Me.lblNameTitle = New System.Windows.Forms.Label()
        Me.pnlQuantity = New Ralvaria.Controls.NonFlickerPanel()
        Me.btnQtySubtract = New System.Windows.Forms.Button()
        Me.txtQuantity = New EnhancedTextBox.EnhancedTextBox()
        Me.btnQtyReset = New System.Windows.Forms.Button()
        Me.btnQtyAdd = New System.Windows.Forms.Button()
        Me.lblQuantity = New System.Windows.Forms.Label()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.btnCancelTransaction = New System.Windows.Forms.Button()
        Me.cpnlEmployeeOrWarehouse = New Ralvaria.Controls.CustomPanel()
        Me.btnIncreaseFontSize = New System.Windows.Forms.Button()
        Me.btnDecreaseFontSize = New System.Windows.Forms.Button()
        Me.lblLastCatalogTransaction = New System.Windows.Forms.Label()
        Me.Panel1 = New Ralvaria.Controls.NonFlickerPanel()
        Me.btnCheckInSelectedItems = New System.Windows.Forms.Button()
        Me.btnCheckInAllItems = New System.Windows.Forms.Button()
        Me.btnRemoveItem = New System.Windows.Forms.Button()
        Me.myStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tslblDatabase = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslblRowCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrFadeHeaderTitle = New System.Windows.Forms.Timer(Me.components)
        Me.cmsDatagrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeQuantityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditContainerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.miChangeDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUseImages = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyncNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuModes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuModeCheckIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuModeCheckOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuModeCheckInUniqueItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShortcuts = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompleteUserGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BasicUserGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetHelpFromRalvariaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetLatestXPressToolsVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgList16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrFilterItems = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMaximize = New System.Windows.Forms.Timer(Me.components)
        Me.numOval = New NumberOval()
        Me.cpnlMode.SuspendLayout()
        CType(Me.pbConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picModeLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picModeRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCheckInOut.SuspendLayout()
        Me.cpnlDBView.SuspendLayout()
        CType(Me.picReadyToSetZone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picReadyToScanUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReadyToScanItems.SuspendLayout()
        CType(Me.picReadyToScanItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cpGridTitle.SuspendLayout()
        Me.cbTransactionBack.SuspendLayout()
        CType(Me.picEmpOrItemImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cpnlInput.SuspendLayout()
        Me.pnlQuantity.SuspendLayout()
        Me.cpnlEmployeeOrWarehouse.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.myStatusStrip.SuspendLayout()
        Me.cmsDatagrid.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cpnlMode
        '
        Me.cpnlMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cpnlMode.BackColor2 = System.Drawing.Color.White
        Me.cpnlMode.BorderWidth = 0
        Me.cpnlMode.Controls.Add(Me.numOval)
        Me.cpnlMode.Controls.Add(Me.lblCurrentZone)
        Me.cpnlMode.Controls.Add(Me.pbConnected)
        Me.cpnlMode.Controls.Add(Me.btnChangeMode)
        Me.cpnlMode.Controls.Add(Me.Label1)
        Me.cpnlMode.Controls.Add(Me.picModeLeft)
        Me.cpnlMode.Controls.Add(Me.picModeRight)
        Me.cpnlMode.Controls.Add(Me.lblMode)
        Me.cpnlMode.Curvature = 5
        Me.cpnlMode.CurveMode = Ralvaria.Controls.CornerCurveMode.Curve2_4
        Me.cpnlMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.cpnlMode.GradientMode = Ralvaria.Controls.LinearGradientMode.Horizontal
        Me.cpnlMode.Location = New System.Drawing.Point(0, 24)
        Me.cpnlMode.Margin = New System.Windows.Forms.Padding(2)
        Me.cpnlMode.Name = "cpnlMode"
        Me.cpnlMode.Size = New System.Drawing.Size(797, 50)
        Me.cpnlMode.TabIndex = 237
        Me.cpnlMode.Tag = "ChangeColorDark"
        '
        'lblCurrentZone
        '
        Me.lblCurrentZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentZone.AutoSize = True
        Me.lblCurrentZone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCurrentZone.Location = New System.Drawing.Point(624, 23)
        Me.lblCurrentZone.Name = "lblCurrentZone"
        Me.lblCurrentZone.Size = New System.Drawing.Size(82, 16)
        Me.lblCurrentZone.TabIndex = 237
        Me.lblCurrentZone.TabStop = True
        Me.lblCurrentZone.Text = "SET ZONE"
        '
        'pbConnected
        '
        Me.pbConnected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbConnected.Image = Global.XPTrackClient.My.Resources.Resources.ic_server_connected
        Me.pbConnected.Location = New System.Drawing.Point(747, 4)
        Me.pbConnected.Name = "pbConnected"
        Me.pbConnected.Size = New System.Drawing.Size(45, 43)
        Me.pbConnected.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbConnected.TabIndex = 235
        Me.pbConnected.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbConnected, "Green indicates the client is connected.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red indicate" &
        "s the client is disconnected from the server. ")
        '
        'btnChangeMode
        '
        Me.btnChangeMode.AutoScaleBorder = 5
        Me.btnChangeMode.AutoScaleImage = Global.XPTrackClient.My.Resources.Resources.CHANGE_MODE_NEW
        Me.btnChangeMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeMode.Location = New System.Drawing.Point(1, 2)
        Me.btnChangeMode.Name = "btnChangeMode"
        Me.btnChangeMode.Size = New System.Drawing.Size(150, 47)
        Me.btnChangeMode.TabIndex = 234
        Me.btnChangeMode.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(624, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(109, 17)
        Me.Label1.TabIndex = 235
        Me.Label1.Tag = ""
        Me.Label1.Text = "Current Zone:"
        '
        'picModeLeft
        '
        Me.picModeLeft.BackColor = System.Drawing.Color.Transparent
        Me.picModeLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.picModeLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picModeLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picModeLeft.Image = CType(resources.GetObject("picModeLeft.Image"), System.Drawing.Image)
        Me.picModeLeft.Location = New System.Drawing.Point(216, 5)
        Me.picModeLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.picModeLeft.Name = "picModeLeft"
        Me.picModeLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picModeLeft.Size = New System.Drawing.Size(38, 42)
        Me.picModeLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picModeLeft.TabIndex = 230
        Me.picModeLeft.TabStop = False
        Me.picModeLeft.Tag = ""
        '
        'picModeRight
        '
        Me.picModeRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picModeRight.BackColor = System.Drawing.Color.Transparent
        Me.picModeRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.picModeRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picModeRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picModeRight.Image = CType(resources.GetObject("picModeRight.Image"), System.Drawing.Image)
        Me.picModeRight.Location = New System.Drawing.Point(535, 4)
        Me.picModeRight.Margin = New System.Windows.Forms.Padding(2)
        Me.picModeRight.Name = "picModeRight"
        Me.picModeRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picModeRight.Size = New System.Drawing.Size(38, 42)
        Me.picModeRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picModeRight.TabIndex = 47
        Me.picModeRight.TabStop = False
        Me.picModeRight.Tag = ""
        '
        'lblMode
        '
        Me.lblMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!)
        Me.lblMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMode.Location = New System.Drawing.Point(255, 7)
        Me.lblMode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(279, 39)
        Me.lblMode.TabIndex = 50
        Me.lblMode.Tag = "ChangeTextColor"
        Me.lblMode.Text = "Check In"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlCheckInOut
        '
        Me.pnlCheckInOut.Controls.Add(Me.cpnlDBView)
        Me.pnlCheckInOut.Controls.Add(Me.cpGridTitle)
        Me.pnlCheckInOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCheckInOut.Location = New System.Drawing.Point(0, 74)
        Me.pnlCheckInOut.Name = "pnlCheckInOut"
        Me.pnlCheckInOut.Size = New System.Drawing.Size(797, 510)
        Me.pnlCheckInOut.TabIndex = 248
        '
        'cpnlDBView
        '
        Me.cpnlDBView.BackColor = System.Drawing.Color.DimGray
        Me.cpnlDBView.BackColor2 = System.Drawing.Color.White
        Me.cpnlDBView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpnlDBView.BorderWidth = 2
        Me.cpnlDBView.Controls.Add(Me.picReadyToSetZone)
        Me.cpnlDBView.Controls.Add(Me.imgSearch)
        Me.cpnlDBView.Controls.Add(Me.btnTryPrint)
        Me.cpnlDBView.Controls.Add(Me.dgvResults)
        Me.cpnlDBView.Controls.Add(Me.dgvList)
        Me.cpnlDBView.Controls.Add(Me.Label4)
        Me.cpnlDBView.Controls.Add(Me.picReadyToScanUsers)
        Me.cpnlDBView.Controls.Add(Me.dgvItems)
        Me.cpnlDBView.Controls.Add(Me.lblError)
        Me.cpnlDBView.Controls.Add(Me.pnlReadyToScanItems)
        Me.cpnlDBView.Curvature = 5
        Me.cpnlDBView.CurveMode = Ralvaria.Controls.CornerCurveMode.Curve3_4
        Me.cpnlDBView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cpnlDBView.Location = New System.Drawing.Point(0, 151)
        Me.cpnlDBView.Margin = New System.Windows.Forms.Padding(2)
        Me.cpnlDBView.Name = "cpnlDBView"
        Me.cpnlDBView.Size = New System.Drawing.Size(797, 359)
        Me.cpnlDBView.TabIndex = 239
        Me.cpnlDBView.Tag = ""
        '
        'picReadyToSetZone
        '
        Me.picReadyToSetZone.BackColor = System.Drawing.Color.DimGray
        Me.picReadyToSetZone.Image = Global.XPTrackClient.My.Resources.Resources.SetZone
        Me.picReadyToSetZone.Location = New System.Drawing.Point(538, 159)
        Me.picReadyToSetZone.Name = "picReadyToSetZone"
        Me.picReadyToSetZone.Size = New System.Drawing.Size(144, 66)
        Me.picReadyToSetZone.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picReadyToSetZone.TabIndex = 274
        Me.picReadyToSetZone.TabStop = False
        Me.picReadyToSetZone.Visible = False
        '
        'imgSearch
        '
        Me.imgSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgSearch.AutoScroll = True
        Me.imgSearch.BackColor = System.Drawing.Color.DimGray
        Me.imgSearch.BorderColor = System.Drawing.Color.Black
        Me.imgSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgSearch.BorderThickness = 2.0!
        Me.imgSearch.Columns = 4
        Me.imgSearch.Filter = ""
        Me.imgSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.imgSearch.ForeColor = System.Drawing.Color.DarkBlue
        Me.imgSearch.GenerateThumbs = True
        Me.imgSearch.Location = New System.Drawing.Point(547, 265)
        Me.imgSearch.Name = "imgSearch"
        Me.imgSearch.Rows = 3
        Me.imgSearch.Size = New System.Drawing.Size(117, 0)
        Me.imgSearch.TabIndex = 273
        Me.imgSearch.TextHeight = 20
        Me.imgSearch.TextOnTop = False
        Me.imgSearch.TileSize = New System.Drawing.Size(0, 0)
        '
        'btnTryPrint
        '
        Me.btnTryPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTryPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnTryPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTryPrint.Image = CType(resources.GetObject("btnTryPrint.Image"), System.Drawing.Image)
        Me.btnTryPrint.Location = New System.Drawing.Point(451, 36)
        Me.btnTryPrint.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTryPrint.Name = "btnTryPrint"
        Me.btnTryPrint.Size = New System.Drawing.Size(29, 35)
        Me.btnTryPrint.TabIndex = 76
        Me.btnTryPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnTryPrint.UseVisualStyleBackColor = False
        Me.btnTryPrint.Visible = False
        '
        'dgvResults
        '
        Me.dgvResults.AllowUserToAddRows = False
        Me.dgvResults.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.PapayaWhip
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvResults.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvResults.BackgroundColor = System.Drawing.Color.DimGray
        Me.dgvResults.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvResults.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvResults.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvResults.Location = New System.Drawing.Point(346, 38)
        Me.dgvResults.MultiSelect = False
        Me.dgvResults.Name = "dgvResults"
        Me.dgvResults.ReadOnly = True
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ControlDarkDark
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.NullValue = """"""
        Me.dgvResults.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvResults.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvResults.RowTemplate.Height = 24
        Me.dgvResults.Size = New System.Drawing.Size(84, 126)
        Me.dgvResults.TabIndex = 272
        Me.dgvResults.TabStop = False
        Me.dgvResults.Visible = False
        '
        'dgvList
        '
        Me.dgvList.BackgroundColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTN, Me.colSerialNumber, Me.colDesc, Me.colType})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvList.Location = New System.Drawing.Point(10, 35)
        Me.dgvList.Name = "dgvList"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvList.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvList.RowTemplate.Height = 24
        Me.dgvList.Size = New System.Drawing.Size(252, 141)
        Me.dgvList.TabIndex = 87
        '
        'colTN
        '
        Me.colTN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colTN.DataPropertyName = "Tag"
        Me.colTN.FillWeight = 80.0!
        Me.colTN.HeaderText = "Tag Number"
        Me.colTN.Name = "colTN"
        '
        'colSerialNumber
        '
        Me.colSerialNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colSerialNumber.DataPropertyName = "SN"
        Me.colSerialNumber.FillWeight = 80.0!
        Me.colSerialNumber.HeaderText = "Serial Number"
        Me.colSerialNumber.Name = "colSerialNumber"
        '
        'colDesc
        '
        Me.colDesc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDesc.DataPropertyName = "Description"
        Me.colDesc.FillWeight = 200.0!
        Me.colDesc.HeaderText = "Description"
        Me.colDesc.Name = "colDesc"
        '
        'colType
        '
        Me.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colType.DataPropertyName = "Item Type"
        Me.colType.FillWeight = 70.0!
        Me.colType.HeaderText = "Item Type"
        Me.colType.Name = "colType"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Franklin Gothic Medium", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(268, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 17)
        Me.Label4.TabIndex = 271
        Me.Label4.Text = "dgvResults"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'picReadyToScanUsers
        '
        Me.picReadyToScanUsers.BackColor = System.Drawing.Color.DimGray
        Me.picReadyToScanUsers.Image = Global.XPTrackClient.My.Resources.Resources.TypeNameOrScanBadge1
        Me.picReadyToScanUsers.Location = New System.Drawing.Point(504, 67)
        Me.picReadyToScanUsers.Name = "picReadyToScanUsers"
        Me.picReadyToScanUsers.Size = New System.Drawing.Size(144, 66)
        Me.picReadyToScanUsers.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picReadyToScanUsers.TabIndex = 78
        Me.picReadyToScanUsers.TabStop = False
        Me.picReadyToScanUsers.Visible = False
        '
        'dgvItems
        '
        Me.dgvItems.AllowUserToAddRows = False
        Me.dgvItems.AllowUserToDeleteRows = False
        Me.dgvItems.AllowUserToResizeRows = False
        Me.dgvItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvItems.ContextMenuStrip = Me.cmsDatagrid
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvItems.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colQty, Me.colTag, Me.colSN, Me.colDescription, Me.colCatalog, Me.colItemType, Me.StatusName, Me.colIssuedTo, Me.StatusID, Me.colItemId, Me.CatalogItemID})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvItems.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgvItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvItems.Location = New System.Drawing.Point(0, 0)
        Me.dgvItems.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvItems.Name = "dgvItems"
        Me.dgvItems.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvItems.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvItems.RowHeadersWidth = 25
        Me.dgvItems.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvItems.RowTemplate.Height = 24
        Me.dgvItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvItems.Size = New System.Drawing.Size(797, 214)
        Me.dgvItems.TabIndex = 76
        Me.dgvItems.Visible = False
        '
        'colQty
        '
        Me.colQty.DataPropertyName = "qty"
        Me.colQty.HeaderText = "Qty"
        Me.colQty.MinimumWidth = 35
        Me.colQty.Name = "colQty"
        Me.colQty.ReadOnly = True
        '
        'colTag
        '
        Me.colTag.DataPropertyName = "stock_number"
        Me.colTag.HeaderText = "Stock #"
        Me.colTag.MinimumWidth = 35
        Me.colTag.Name = "colTag"
        Me.colTag.ReadOnly = True
        '
        'colSN
        '
        Me.colSN.DataPropertyName = "serial_number"
        Me.colSN.HeaderText = "Serial #"
        Me.colSN.MinimumWidth = 35
        Me.colSN.Name = "colSN"
        Me.colSN.ReadOnly = True
        '
        'colDescription
        '
        Me.colDescription.DataPropertyName = "item_description"
        Me.colDescription.FillWeight = 150.0!
        Me.colDescription.HeaderText = "Item Description"
        Me.colDescription.MinimumWidth = 35
        Me.colDescription.Name = "colDescription"
        Me.colDescription.ReadOnly = True
        '
        'colCatalog
        '
        Me.colCatalog.DataPropertyName = "catalog_description"
        Me.colCatalog.FillWeight = 150.0!
        Me.colCatalog.HeaderText = "Catalog"
        Me.colCatalog.MinimumWidth = 35
        Me.colCatalog.Name = "colCatalog"
        Me.colCatalog.ReadOnly = True
        '
        'colItemType
        '
        Me.colItemType.DataPropertyName = "item_type"
        Me.colItemType.FillWeight = 60.0!
        Me.colItemType.HeaderText = "Type"
        Me.colItemType.MinimumWidth = 35
        Me.colItemType.Name = "colItemType"
        Me.colItemType.ReadOnly = True
        '
        'StatusName
        '
        Me.StatusName.DataPropertyName = "status_name"
        Me.StatusName.FillWeight = 60.0!
        Me.StatusName.HeaderText = "Status"
        Me.StatusName.MinimumWidth = 35
        Me.StatusName.Name = "StatusName"
        Me.StatusName.ReadOnly = True
        Me.StatusName.Visible = False
        '
        'colIssuedTo
        '
        Me.colIssuedTo.DataPropertyName = "issued_to"
        Me.colIssuedTo.HeaderText = "Issued To"
        Me.colIssuedTo.MinimumWidth = 35
        Me.colIssuedTo.Name = "colIssuedTo"
        Me.colIssuedTo.ReadOnly = True
        '
        'StatusID
        '
        Me.StatusID.DataPropertyName = "status_id"
        Me.StatusID.HeaderText = "StatusID"
        Me.StatusID.MinimumWidth = 35
        Me.StatusID.Name = "StatusID"
        Me.StatusID.ReadOnly = True
        Me.StatusID.Visible = False
        '
        'colItemId
        '
        Me.colItemId.DataPropertyName = "item_id"
        Me.colItemId.HeaderText = "ItemId"
        Me.colItemId.MinimumWidth = 35
        Me.colItemId.Name = "colItemId"
        Me.colItemId.ReadOnly = True
        Me.colItemId.Visible = False
        '
        'CatalogItemID
        '
        Me.CatalogItemID.DataPropertyName = "catalog_item_id"
        Me.CatalogItemID.HeaderText = "CatalogItemID"
        Me.CatalogItemID.MinimumWidth = 35
        Me.CatalogItemID.Name = "CatalogItemID"
        Me.CatalogItemID.ReadOnly = True
        Me.CatalogItemID.Visible = False
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(0, 214)
        Me.lblError.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(797, 47)
        Me.lblError.TabIndex = 80
        Me.lblError.Text = "Error" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Text"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblError.Visible = False
        '
        'pnlReadyToScanItems
        '
        Me.pnlReadyToScanItems.BackColor = System.Drawing.Color.DimGray
        Me.pnlReadyToScanItems.Controls.Add(Me.picReadyToScanItems)
        Me.pnlReadyToScanItems.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlReadyToScanItems.Location = New System.Drawing.Point(0, 261)
        Me.pnlReadyToScanItems.Name = "pnlReadyToScanItems"
        Me.pnlReadyToScanItems.Size = New System.Drawing.Size(797, 98)
        Me.pnlReadyToScanItems.TabIndex = 81
        Me.pnlReadyToScanItems.Visible = False
        '
        'picReadyToScanItems
        '
        Me.picReadyToScanItems.BackColor = System.Drawing.Color.DimGray
        Me.picReadyToScanItems.Image = Global.XPTrackClient.My.Resources.Resources.ReadyToScanItems21
        Me.picReadyToScanItems.Location = New System.Drawing.Point(299, 7)
        Me.picReadyToScanItems.Name = "picReadyToScanItems"
        Me.picReadyToScanItems.Size = New System.Drawing.Size(274, 88)
        Me.picReadyToScanItems.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picReadyToScanItems.TabIndex = 79
        Me.picReadyToScanItems.TabStop = False
        Me.picReadyToScanItems.Visible = False
        '
        'cpGridTitle
        '
        Me.cpGridTitle.BackColor = System.Drawing.Color.Transparent
        Me.cpGridTitle.BackColor2 = System.Drawing.Color.Transparent
        Me.cpGridTitle.BorderWidth = 2
        Me.cpGridTitle.Controls.Add(Me.cbTransactionBack)
        Me.cpGridTitle.Controls.Add(Me.cpnlInput)
        Me.cpGridTitle.Controls.Add(Me.cpnlEmployeeOrWarehouse)
        Me.cpGridTitle.Curvature = 5
        Me.cpGridTitle.CurveMode = Ralvaria.Controls.CornerCurveMode.Curve1
        Me.cpGridTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.cpGridTitle.Location = New System.Drawing.Point(0, 0)
        Me.cpGridTitle.Margin = New System.Windows.Forms.Padding(2)
        Me.cpGridTitle.Name = "cpGridTitle"
        Me.cpGridTitle.Size = New System.Drawing.Size(797, 151)
        Me.cpGridTitle.TabIndex = 246
        Me.cpGridTitle.Tag = "ChangeColorDark"
        '
        'cbTransactionBack
        '
        Me.cbTransactionBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbTransactionBack.BackColor = System.Drawing.Color.White
        Me.cbTransactionBack.BackColor2 = System.Drawing.Color.White
        Me.cbTransactionBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cbTransactionBack.BorderWidth = 2
        Me.cbTransactionBack.Controls.Add(Me.txtStatus)
        Me.cbTransactionBack.Controls.Add(Me.picEmpOrItemImage)
        Me.cbTransactionBack.Controls.Add(Me.txtStatusWithPic)
        Me.cbTransactionBack.Curvature = 5
        Me.cbTransactionBack.CurveMode = Ralvaria.Controls.CornerCurveMode.Curve1_2
        Me.cbTransactionBack.Location = New System.Drawing.Point(556, 2)
        Me.cbTransactionBack.Margin = New System.Windows.Forms.Padding(2)
        Me.cbTransactionBack.Name = "cbTransactionBack"
        Me.cbTransactionBack.Size = New System.Drawing.Size(242, 102)
        Me.cbTransactionBack.TabIndex = 244
        Me.cbTransactionBack.Tag = ""
        '
        'txtStatus
        '
        Me.txtStatus.AcceptsReturn = True
        Me.txtStatus.BackColor = System.Drawing.Color.White
        Me.txtStatus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtStatus.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStatus.Font = New System.Drawing.Font("Courier New", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatus.ForeColor = System.Drawing.Color.Black
        Me.txtStatus.Location = New System.Drawing.Point(4, 4)
        Me.txtStatus.Margin = New System.Windows.Forms.Padding(2)
        Me.txtStatus.MaxLength = 0
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStatus.Size = New System.Drawing.Size(235, 42)
        Me.txtStatus.TabIndex = 236
        Me.txtStatus.TabStop = False
        Me.txtStatus.Visible = False
        '
        'picEmpOrItemImage
        '
        Me.picEmpOrItemImage.BackColor = System.Drawing.Color.White
        Me.picEmpOrItemImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picEmpOrItemImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.picEmpOrItemImage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picEmpOrItemImage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picEmpOrItemImage.Location = New System.Drawing.Point(140, 6)
        Me.picEmpOrItemImage.Margin = New System.Windows.Forms.Padding(2)
        Me.picEmpOrItemImage.Name = "picEmpOrItemImage"
        Me.picEmpOrItemImage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picEmpOrItemImage.Size = New System.Drawing.Size(99, 92)
        Me.picEmpOrItemImage.TabIndex = 234
        Me.picEmpOrItemImage.TabStop = False
        Me.picEmpOrItemImage.Visible = False
        '
        'txtStatusWithPic
        '
        Me.txtStatusWithPic.AcceptsReturn = True
        Me.txtStatusWithPic.BackColor = System.Drawing.Color.White
        Me.txtStatusWithPic.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtStatusWithPic.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStatusWithPic.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatusWithPic.ForeColor = System.Drawing.Color.Black
        Me.txtStatusWithPic.Location = New System.Drawing.Point(7, 6)
        Me.txtStatusWithPic.Margin = New System.Windows.Forms.Padding(2)
        Me.txtStatusWithPic.MaxLength = 0
        Me.txtStatusWithPic.Multiline = True
        Me.txtStatusWithPic.Name = "txtStatusWithPic"
        Me.txtStatusWithPic.ReadOnly = True
        Me.txtStatusWithPic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStatusWithPic.Size = New System.Drawing.Size(128, 91)
        Me.txtStatusWithPic.TabIndex = 235
        Me.txtStatusWithPic.TabStop = False
        Me.txtStatusWithPic.Visible = False
        '
        'cpnlInput
        '
        Me.cpnlInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cpnlInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cpnlInput.BackColor2 = System.Drawing.Color.White
        Me.cpnlInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpnlInput.BorderWidth = 2
        Me.cpnlInput.Controls.Add(Me.txtInput)
        Me.cpnlInput.Controls.Add(Me.lblNameTitle)
        Me.cpnlInput.Controls.Add(Me.pnlQuantity)
        Me.cpnlInput.Controls.Add(Me.btnFinish)
        Me.cpnlInput.Controls.Add(Me.btnCancelTransaction)
        Me.cpnlInput.Curvature = 5
        Me.cpnlInput.Location = New System.Drawing.Point(2, 2)
        Me.cpnlInput.Margin = New System.Windows.Forms.Padding(2)
        Me.cpnlInput.Name = "cpnlInput"
        Me.cpnlInput.Size = New System.Drawing.Size(553, 102)
        Me.cpnlInput.TabIndex = 243
        Me.cpnlInput.Tag = "ChangeColorDark"
        '
        'txtInput
        '
        Me.txtInput.AcceptsReturn = True
        Me.txtInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.BackColor = System.Drawing.Color.White
        Me.txtInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInput.DisablePaste = False
        Me.txtInput.EnforceCasing = EnhancedTextBox.Cases.Mixed
        Me.txtInput.FilterType = EnhancedTextBox.FilterTypes.None
        Me.txtInput.Font = New System.Drawing.Font("Verdana", 16.0!)
        Me.txtInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInput.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.txtInput.HighlightColor2 = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.txtInput.HighlightColor3 = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.txtInput.HighlightOnFocus = True
        Me.txtInput.Location = New System.Drawing.Point(8, 5)
        Me.txtInput.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput.MaxLength = 100
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Precision = EnhancedTextBox.Precisions.None
        Me.txtInput.RegularExpression = Nothing
        Me.txtInput.RegularExpressionErrorMessage = Nothing
        Me.txtInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInput.SearchColor = System.Drawing.SystemColors.WindowText
        Me.txtInput.SearchFont = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInput.SearchText = "Enter Employee"
        Me.txtInput.SearchTextShowAlwaysIfEmpty = True
        Me.txtInput.Size = New System.Drawing.Size(456, 33)
        Me.txtInput.TabIndex = 0
        '
        'lblNameTitle
        '
        Me.lblNameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblNameTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblNameTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNameTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNameTitle.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblNameTitle.Location = New System.Drawing.Point(99, 44)
        Me.lblNameTitle.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblNameTitle.Name = "lblNameTitle"
        Me.lblNameTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNameTitle.Size = New System.Drawing.Size(285, 50)
        Me.lblNameTitle.TabIndex = 65
        Me.lblNameTitle.Tag = ""
        Me.lblNameTitle.Text = "Employee:"
        '
        'pnlQuantity
        '
        Me.pnlQuantity.BackColor = System.Drawing.Color.Transparent
        Me.pnlQuantity.Controls.Add(Me.btnQtySubtract)
        Me.pnlQuantity.Controls.Add(Me.txtQuantity)
        Me.pnlQuantity.Controls.Add(Me.btnQtyReset)
        Me.pnlQuantity.Controls.Add(Me.btnQtyAdd)
        Me.pnlQuantity.Controls.Add(Me.lblQuantity)
        Me.pnlQuantity.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlQuantity.Font = New System.Drawing.Font("Verdana", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlQuantity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlQuantity.Location = New System.Drawing.Point(4, 42)
        Me.pnlQuantity.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlQuantity.Name = "pnlQuantity"
        Me.pnlQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlQuantity.Size = New System.Drawing.Size(91, 54)
        Me.pnlQuantity.TabIndex = 78
        '
        'btnQtySubtract
        '
        Me.btnQtySubtract.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnQtySubtract.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQtySubtract.Image = Global.XPTrackClient.My.Resources.Resources.DELETE16
        Me.btnQtySubtract.Location = New System.Drawing.Point(32, 25)
        Me.btnQtySubtract.Margin = New System.Windows.Forms.Padding(2)
        Me.btnQtySubtract.Name = "btnQtySubtract"
        Me.btnQtySubtract.Size = New System.Drawing.Size(28, 27)
        Me.btnQtySubtract.TabIndex = 72
        Me.btnQtySubtract.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnQtySubtract, "Decrement Quantity")
        Me.btnQtySubtract.UseVisualStyleBackColor = False
        '
        'txtQuantity
        '
        Me.txtQuantity.AcceptsReturn = True
        Me.txtQuantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuantity.BackColor = System.Drawing.Color.White
        Me.txtQuantity.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQuantity.DisablePaste = True
        Me.txtQuantity.EnforceCasing = EnhancedTextBox.Cases.Mixed
        Me.txtQuantity.FilterType = EnhancedTextBox.FilterTypes.IntegerNumeric
        Me.txtQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtQuantity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQuantity.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.txtQuantity.HighlightColor2 = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.txtQuantity.HighlightColor3 = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.txtQuantity.HighlightOnFocus = False
        Me.txtQuantity.Location = New System.Drawing.Point(39, 2)
        Me.txtQuantity.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQuantity.MaxLength = 30
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Precision = EnhancedTextBox.Precisions.None
        Me.txtQuantity.RegularExpression = Nothing
        Me.txtQuantity.RegularExpressionErrorMessage = Nothing
        Me.txtQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQuantity.SearchColor = System.Drawing.SystemColors.WindowText
        Me.txtQuantity.SearchFont = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuantity.SearchText = ""
        Me.txtQuantity.SearchTextShowAlwaysIfEmpty = False
        Me.txtQuantity.Size = New System.Drawing.Size(49, 22)
        Me.txtQuantity.TabIndex = 0
        Me.txtQuantity.Text = "1"
        Me.txtQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnQtyReset
        '
        Me.btnQtyReset.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnQtyReset.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQtyReset.Image = Global.XPTrackClient.My.Resources.Resources.asterisk
        Me.btnQtyReset.Location = New System.Drawing.Point(60, 25)
        Me.btnQtyReset.Margin = New System.Windows.Forms.Padding(2)
        Me.btnQtyReset.Name = "btnQtyReset"
        Me.btnQtyReset.Size = New System.Drawing.Size(28, 27)
        Me.btnQtyReset.TabIndex = 71
        Me.btnQtyReset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnQtyReset, "Reset Quantity")
        Me.btnQtyReset.UseVisualStyleBackColor = False
        '
        'btnQtyAdd
        '
        Me.btnQtyAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnQtyAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQtyAdd.Image = Global.XPTrackClient.My.Resources.Resources.add_16
        Me.btnQtyAdd.Location = New System.Drawing.Point(4, 25)
        Me.btnQtyAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnQtyAdd.Name = "btnQtyAdd"
        Me.btnQtyAdd.Size = New System.Drawing.Size(28, 27)
        Me.btnQtyAdd.TabIndex = 69
        Me.btnQtyAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnQtyAdd, "Increment Quantity")
        Me.btnQtyAdd.UseVisualStyleBackColor = False
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.BackColor = System.Drawing.Color.Transparent
        Me.lblQuantity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuantity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQuantity.Location = New System.Drawing.Point(4, 4)
        Me.lblQuantity.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQuantity.Size = New System.Drawing.Size(30, 16)
        Me.lblQuantity.TabIndex = 42
        Me.lblQuantity.Tag = "ChangeColorDark"
        Me.lblQuantity.Text = "Qty"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFinish.Image = CType(resources.GetObject("btnFinish.Image"), System.Drawing.Image)
        Me.btnFinish.Location = New System.Drawing.Point(391, 42)
        Me.btnFinish.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(154, 56)
        Me.btnFinish.TabIndex = 4
        '
        'btnCancelTransaction
        '
        Me.btnCancelTransaction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelTransaction.Image = CType(resources.GetObject("btnCancelTransaction.Image"), System.Drawing.Image)
        Me.btnCancelTransaction.Location = New System.Drawing.Point(471, 2)
        Me.btnCancelTransaction.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancelTransaction.Name = "btnCancelTransaction"
        Me.btnCancelTransaction.Size = New System.Drawing.Size(74, 39)
        Me.btnCancelTransaction.TabIndex = 5
        '
        'cpnlEmployeeOrWarehouse
        '
        Me.cpnlEmployeeOrWarehouse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cpnlEmployeeOrWarehouse.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cpnlEmployeeOrWarehouse.BackColor2 = System.Drawing.Color.White
        Me.cpnlEmployeeOrWarehouse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cpnlEmployeeOrWarehouse.BorderWidth = 2
        Me.cpnlEmployeeOrWarehouse.Controls.Add(Me.btnIncreaseFontSize)
        Me.cpnlEmployeeOrWarehouse.Controls.Add(Me.btnDecreaseFontSize)
        Me.cpnlEmployeeOrWarehouse.Controls.Add(Me.lblLastCatalogTransaction)
        Me.cpnlEmployeeOrWarehouse.Controls.Add(Me.Panel1)
        Me.cpnlEmployeeOrWarehouse.Curvature = 5
        Me.cpnlEmployeeOrWarehouse.CurveMode = Ralvaria.Controls.CornerCurveMode.Curve1
        Me.cpnlEmployeeOrWarehouse.Location = New System.Drawing.Point(1, 104)
        Me.cpnlEmployeeOrWarehouse.Margin = New System.Windows.Forms.Padding(2)
        Me.cpnlEmployeeOrWarehouse.Name = "cpnlEmployeeOrWarehouse"
        Me.cpnlEmployeeOrWarehouse.Size = New System.Drawing.Size(797, 46)
        Me.cpnlEmployeeOrWarehouse.TabIndex = 245
        Me.cpnlEmployeeOrWarehouse.Tag = "ChangeColorDark"
        '
        'btnIncreaseFontSize
        '
        Me.btnIncreaseFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.btnIncreaseFontSize.Image = Global.XPTrackClient.My.Resources.Resources.icons8_increase_font_24
        Me.btnIncreaseFontSize.Location = New System.Drawing.Point(8, 5)
        Me.btnIncreaseFontSize.Name = "btnIncreaseFontSize"
        Me.btnIncreaseFontSize.Size = New System.Drawing.Size(36, 36)
        Me.btnIncreaseFontSize.TabIndex = 275
        Me.ToolTip1.SetToolTip(Me.btnIncreaseFontSize, "Increase Grid Font Size")
        Me.btnIncreaseFontSize.UseVisualStyleBackColor = False
        Me.btnIncreaseFontSize.Visible = False
        '
        'btnDecreaseFontSize
        '
        Me.btnDecreaseFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.btnDecreaseFontSize.Image = Global.XPTrackClient.My.Resources.Resources.icons8_decrease_font_24
        Me.btnDecreaseFontSize.Location = New System.Drawing.Point(50, 5)
        Me.btnDecreaseFontSize.Name = "btnDecreaseFontSize"
        Me.btnDecreaseFontSize.Size = New System.Drawing.Size(36, 36)
        Me.btnDecreaseFontSize.TabIndex = 276
        Me.ToolTip1.SetToolTip(Me.btnDecreaseFontSize, "Decrease Grid Font Size")
        Me.btnDecreaseFontSize.UseVisualStyleBackColor = False
        Me.btnDecreaseFontSize.Visible = False
        '
        'lblLastCatalogTransaction
        '
        Me.lblLastCatalogTransaction.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastCatalogTransaction.BackColor = System.Drawing.Color.Transparent
        Me.lblLastCatalogTransaction.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblLastCatalogTransaction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblLastCatalogTransaction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastCatalogTransaction.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLastCatalogTransaction.Location = New System.Drawing.Point(5, 5)
        Me.lblLastCatalogTransaction.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLastCatalogTransaction.Name = "lblLastCatalogTransaction"
        Me.lblLastCatalogTransaction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastCatalogTransaction.Size = New System.Drawing.Size(474, 35)
        Me.lblLastCatalogTransaction.TabIndex = 66
        Me.lblLastCatalogTransaction.Tag = ""
        Me.lblLastCatalogTransaction.Text = "Last Trans"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCheckInSelectedItems)
        Me.Panel1.Controls.Add(Me.btnCheckInAllItems)
        Me.Panel1.Controls.Add(Me.btnRemoveItem)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(503, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 46)
        Me.Panel1.TabIndex = 74
        '
        'btnCheckInSelectedItems
        '
        Me.btnCheckInSelectedItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckInSelectedItems.BackColor = System.Drawing.SystemColors.Control
        Me.btnCheckInSelectedItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCheckInSelectedItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckInSelectedItems.Location = New System.Drawing.Point(123, 6)
        Me.btnCheckInSelectedItems.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCheckInSelectedItems.Name = "btnCheckInSelectedItems"
        Me.btnCheckInSelectedItems.Size = New System.Drawing.Size(96, 35)
        Me.btnCheckInSelectedItems.TabIndex = 75
        Me.btnCheckInSelectedItems.Text = "Check In Selected Items"
        Me.ToolTip1.SetToolTip(Me.btnCheckInSelectedItems, "Complete transaction by checking" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the selected items only")
        Me.btnCheckInSelectedItems.UseVisualStyleBackColor = False
        '
        'btnCheckInAllItems
        '
        Me.btnCheckInAllItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckInAllItems.BackColor = System.Drawing.SystemColors.Control
        Me.btnCheckInAllItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCheckInAllItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheckInAllItems.Location = New System.Drawing.Point(48, 6)
        Me.btnCheckInAllItems.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCheckInAllItems.Name = "btnCheckInAllItems"
        Me.btnCheckInAllItems.Size = New System.Drawing.Size(74, 35)
        Me.btnCheckInAllItems.TabIndex = 73
        Me.btnCheckInAllItems.Tag = "Show"
        Me.btnCheckInAllItems.Text = "Check In All Items"
        Me.ToolTip1.SetToolTip(Me.btnCheckInAllItems, "Complete the transaction by " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "checking in ALL items")
        Me.btnCheckInAllItems.UseVisualStyleBackColor = False
        Me.btnCheckInAllItems.Visible = False
        '
        'btnRemoveItem
        '
        Me.btnRemoveItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveItem.BackColor = System.Drawing.SystemColors.Control
        Me.btnRemoveItem.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveItem.Location = New System.Drawing.Point(219, 6)
        Me.btnRemoveItem.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveItem.Name = "btnRemoveItem"
        Me.btnRemoveItem.Size = New System.Drawing.Size(69, 35)
        Me.btnRemoveItem.TabIndex = 74
        Me.btnRemoveItem.Text = "Remove Item(s)"
        Me.ToolTip1.SetToolTip(Me.btnRemoveItem, "Remove the selected items " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the grid")
        Me.btnRemoveItem.UseVisualStyleBackColor = False
        '
        'myStatusStrip
        '
        Me.myStatusStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.myStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslblDatabase, Me.tslblRowCount})
        Me.myStatusStrip.Location = New System.Drawing.Point(0, 584)
        Me.myStatusStrip.Name = "myStatusStrip"
        Me.myStatusStrip.Size = New System.Drawing.Size(797, 22)
        Me.myStatusStrip.TabIndex = 249
        Me.myStatusStrip.Text = "StatusStrip1"
        '
        'tslblDatabase
        '
        Me.tslblDatabase.BackColor = System.Drawing.Color.Transparent
        Me.tslblDatabase.Name = "tslblDatabase"
        Me.tslblDatabase.Size = New System.Drawing.Size(69, 17)
        Me.tslblDatabase.Text = "txtDatabase"
        '
        'tslblRowCount
        '
        Me.tslblRowCount.BackColor = System.Drawing.Color.Transparent
        Me.tslblRowCount.Name = "tslblRowCount"
        Me.tslblRowCount.Size = New System.Drawing.Size(713, 17)
        Me.tslblRowCount.Spring = True
        Me.tslblRowCount.Text = "Items = 0"
        Me.tslblRowCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmsDatagrid
        '
        Me.cmsDatagrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmsDatagrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveItemToolStripMenuItem, Me.ChangeQuantityToolStripMenuItem, Me.AddNoteToolStripMenuItem, Me.EditContainerToolStripMenuItem})
        Me.cmsDatagrid.Name = "cmsDatagrid"
        Me.cmsDatagrid.Size = New System.Drawing.Size(165, 92)
        '
        'RemoveItemToolStripMenuItem
        '
        Me.RemoveItemToolStripMenuItem.Name = "RemoveItemToolStripMenuItem"
        Me.RemoveItemToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.RemoveItemToolStripMenuItem.Text = "Remove Item(s)"
        '
        'ChangeQuantityToolStripMenuItem
        '
        Me.ChangeQuantityToolStripMenuItem.Name = "ChangeQuantityToolStripMenuItem"
        Me.ChangeQuantityToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.ChangeQuantityToolStripMenuItem.Text = "Change Quantity"
        Me.ChangeQuantityToolStripMenuItem.Visible = False
        '
        'AddNoteToolStripMenuItem
        '
        Me.AddNoteToolStripMenuItem.Name = "AddNoteToolStripMenuItem"
        Me.AddNoteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.AddNoteToolStripMenuItem.Text = "Add Note"
        '
        'EditContainerToolStripMenuItem
        '
        Me.EditContainerToolStripMenuItem.Name = "EditContainerToolStripMenuItem"
        Me.EditContainerToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.EditContainerToolStripMenuItem.Text = "Edit Container"
        Me.EditContainerToolStripMenuItem.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuModes, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.ShowItemToolTips = True
        Me.MenuStrip1.Size = New System.Drawing.Size(797, 24)
        Me.MenuStrip1.TabIndex = 250
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings, Me.miChangeDatabase, Me.mnuUseImages, Me.SyncNowToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        Me.mnuFile.ToolTipText = "Program Settings"
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(155, 22)
        Me.mnuSettings.Text = "Sync Setup"
        '
        'miChangeDatabase
        '
        Me.miChangeDatabase.Name = "miChangeDatabase"
        Me.miChangeDatabase.Size = New System.Drawing.Size(155, 22)
        Me.miChangeDatabase.Text = "Database Setup"
        Me.miChangeDatabase.Visible = False
        '
        'mnuUseImages
        '
        Me.mnuUseImages.Checked = True
        Me.mnuUseImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuUseImages.Name = "mnuUseImages"
        Me.mnuUseImages.Size = New System.Drawing.Size(155, 22)
        Me.mnuUseImages.Text = "Use Images"
        Me.mnuUseImages.Visible = False
        '
        'SyncNowToolStripMenuItem
        '
        Me.SyncNowToolStripMenuItem.Name = "SyncNowToolStripMenuItem"
        Me.SyncNowToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.SyncNowToolStripMenuItem.Text = "Sync Now"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'mnuModes
        '
        Me.mnuModes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuModeCheckIn, Me.mnuModeCheckOut, Me.mnuModeCheckInUniqueItems, Me.ToolStripSeparator1})
        Me.mnuModes.Name = "mnuModes"
        Me.mnuModes.Size = New System.Drawing.Size(55, 20)
        Me.mnuModes.Text = "Modes"
        Me.mnuModes.ToolTipText = "Select Mode of Operation"
        '
        'mnuModeCheckIn
        '
        Me.mnuModeCheckIn.Name = "mnuModeCheckIn"
        Me.mnuModeCheckIn.Size = New System.Drawing.Size(193, 22)
        Me.mnuModeCheckIn.Text = "Check In"
        '
        'mnuModeCheckOut
        '
        Me.mnuModeCheckOut.Name = "mnuModeCheckOut"
        Me.mnuModeCheckOut.Size = New System.Drawing.Size(193, 22)
        Me.mnuModeCheckOut.Text = "Check Out"
        '
        'mnuModeCheckInUniqueItems
        '
        Me.mnuModeCheckInUniqueItems.Name = "mnuModeCheckInUniqueItems"
        Me.mnuModeCheckInUniqueItems.Size = New System.Drawing.Size(193, 22)
        Me.mnuModeCheckInUniqueItems.Text = "Check In Unique Items"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(190, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'mnuHelp
        '
        Me.mnuHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShortcuts, Me.CompleteUserGuideToolStripMenuItem, Me.BasicUserGuideToolStripMenuItem, Me.GetHelpFromRalvariaToolStripMenuItem, Me.GetLatestXPressToolsVersionToolStripMenuItem, Me.AboutToolStripMenuItem1})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(12, 20)
        Me.mnuHelp.ToolTipText = "Help"
        '
        'mnuShortcuts
        '
        Me.mnuShortcuts.Name = "mnuShortcuts"
        Me.mnuShortcuts.Size = New System.Drawing.Size(192, 22)
        Me.mnuShortcuts.Text = "Shortcuts"
        Me.mnuShortcuts.Visible = False
        '
        'CompleteUserGuideToolStripMenuItem
        '
        Me.CompleteUserGuideToolStripMenuItem.Name = "CompleteUserGuideToolStripMenuItem"
        Me.CompleteUserGuideToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.CompleteUserGuideToolStripMenuItem.Text = "Complete User Guide"
        Me.CompleteUserGuideToolStripMenuItem.Visible = False
        '
        'BasicUserGuideToolStripMenuItem
        '
        Me.BasicUserGuideToolStripMenuItem.Name = "BasicUserGuideToolStripMenuItem"
        Me.BasicUserGuideToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.BasicUserGuideToolStripMenuItem.Text = "Basic User Guide"
        Me.BasicUserGuideToolStripMenuItem.Visible = False
        '
        'GetHelpFromRalvariaToolStripMenuItem
        '
        Me.GetHelpFromRalvariaToolStripMenuItem.Name = "GetHelpFromRalvariaToolStripMenuItem"
        Me.GetHelpFromRalvariaToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.GetHelpFromRalvariaToolStripMenuItem.Text = "Get Help From Ralvaria"
        Me.GetHelpFromRalvariaToolStripMenuItem.Visible = False
        '
        'GetLatestXPressToolsVersionToolStripMenuItem
        '
        Me.GetLatestXPressToolsVersionToolStripMenuItem.Name = "GetLatestXPressToolsVersionToolStripMenuItem"
        Me.GetLatestXPressToolsVersionToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.GetLatestXPressToolsVersionToolStripMenuItem.Text = "Check For Updates"
        Me.GetLatestXPressToolsVersionToolStripMenuItem.Visible = False
        '
        'AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(192, 22)
        Me.AboutToolStripMenuItem1.Text = "About"
        Me.AboutToolStripMenuItem1.Visible = False
        '
        'imgList16x16
        '
        Me.imgList16x16.ImageStream = CType(resources.GetObject("imgList16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList16x16.Images.SetKeyName(0, "add.png")
        Me.imgList16x16.Images.SetKeyName(1, "delete.png")
        Me.imgList16x16.Images.SetKeyName(2, "view.png")
        Me.imgList16x16.Images.SetKeyName(3, "link.png")
        Me.imgList16x16.Images.SetKeyName(4, "edit.ico")
        Me.imgList16x16.Images.SetKeyName(5, "asterisk_orange.ico")
        '
        'tmrFilterItems
        '
        Me.tmrFilterItems.Interval = 200
        '
        'numOval
        '
        Me.numOval.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numOval.BackColor = System.Drawing.Color.Transparent
        Me.numOval.Location = New System.Drawing.Point(777, 31)
        Me.numOval.Name = "numOval"
        Me.numOval.Number = 0
        Me.numOval.Size = New System.Drawing.Size(17, 17)
        Me.numOval.TabIndex = 238
        Me.numOval.Visible = False
        '
        'frmCheckout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(797, 606)
        Me.Controls.Add(Me.pnlCheckInOut)
        Me.Controls.Add(Me.myStatusStrip)
        Me.Controls.Add(Me.cpnlMode)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCheckout"
        Me.Text = "Checkout Client"
        Me.cpnlMode.ResumeLayout(False)
        Me.cpnlMode.PerformLayout()
        CType(Me.pbConnected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picModeLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picModeRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCheckInOut.ResumeLayout(False)
        Me.cpnlDBView.ResumeLayout(False)
        Me.cpnlDBView.PerformLayout()
        CType(Me.picReadyToSetZone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picReadyToScanUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReadyToScanItems.ResumeLayout(False)
        CType(Me.picReadyToScanItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cpGridTitle.ResumeLayout(False)
        Me.cbTransactionBack.ResumeLayout(False)
        Me.cbTransactionBack.PerformLayout()
        CType(Me.picEmpOrItemImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cpnlInput.ResumeLayout(False)
        Me.cpnlInput.PerformLayout()
        Me.pnlQuantity.ResumeLayout(False)
        Me.pnlQuantity.PerformLayout()
        Me.cpnlEmployeeOrWarehouse.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.myStatusStrip.ResumeLayout(False)
        Me.myStatusStrip.PerformLayout()
        Me.cmsDatagrid.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
