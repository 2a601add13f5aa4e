Partial Class fmAP309
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmAP309))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.lblMsg = New System.Windows.Forms.Label
        Me.lblMode = New System.Windows.Forms.Label
        Me.cmdExit = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblProgID = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.TabPage = New C1.Win.C1Command.C1DockingTab
        Me.pag1 = New C1.Win.C1Command.C1DockingTabPage
        Me.cmdSaleOutRpt = New System.Windows.Forms.Button
        Me.chkNoCancelItem = New System.Windows.Forms.CheckBox
        Me.cmdPrint_TM88 = New System.Windows.Forms.Button
        Me.cmdItemMenuTypeCheck = New System.Windows.Forms.Button
        Me.fglist = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fgType = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.chkAmtNo0 = New System.Windows.Forms.CheckBox
        Me.chkPriceType = New System.Windows.Forms.CheckBox
        Me.chkPrintSelect = New System.Windows.Forms.CheckBox
        Me.cmdTypeOrder2 = New System.Windows.Forms.Button
        Me.cmdTypeRpt_2Col = New System.Windows.Forms.Button
        Me.cmdExec = New System.Windows.Forms.Button
        Me.pag2 = New C1.Win.C1Command.C1DockingTabPage
        Me.chkTblSelect = New System.Windows.Forms.CheckBox
        Me.cmdTblTypeSum = New System.Windows.Forms.Button
        Me.cmdTblTypeReport = New System.Windows.Forms.Button
        Me.cmdPrintList = New System.Windows.Forms.Button
        Me.fgTblType = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fgArea = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fgTblShiftSum = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fgTBL = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.pag3 = New C1.Win.C1Command.C1DockingTabPage
        Me.cmdItemDiscountCheck = New System.Windows.Forms.Button
        Me.fgTemp = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.cmdDiscountCheck = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdPrintSItem = New System.Windows.Forms.Button
        Me.chkSItemSelect = New System.Windows.Forms.CheckBox
        Me.fgSItem = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.pag4 = New C1.Win.C1Command.C1DockingTabPage
        Me.fgSumReturnCode = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.chkSelectFRitem = New System.Windows.Forms.CheckBox
        Me.txtCheckTime = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdProdIOlist = New System.Windows.Forms.Button
        Me.cmdPrintReturn1 = New System.Windows.Forms.Button
        Me.cmdPrintFree1 = New System.Windows.Forms.Button
        Me.cmdPrintReturn = New System.Windows.Forms.Button
        Me.cmdPrintFree = New System.Windows.Forms.Button
        Me.cmdChangeItemRpt = New System.Windows.Forms.Button
        Me.cmdDelMarkList = New System.Windows.Forms.Button
        Me.cmdNoGoodByKPType = New System.Windows.Forms.Button
        Me.cmdNoGoodByMenuType = New System.Windows.Forms.Button
        Me.cmdSiaGiaByKPType = New System.Windows.Forms.Button
        Me.cmdSiaGiaByMenuType = New System.Windows.Forms.Button
        Me.cmdProdOutByMenuType = New System.Windows.Forms.Button
        Me.cmdProdInByMenuType = New System.Windows.Forms.Button
        Me.cmdFreeTypeByMenuType = New System.Windows.Forms.Button
        Me.cmdReturnList = New System.Windows.Forms.Button
        Me.cmdCheckReturn = New System.Windows.Forms.Button
        Me.cmdItemReturn3 = New System.Windows.Forms.Button
        Me.cmdItemReturn_2Col = New System.Windows.Forms.Button
        Me.cmdItemReturn = New System.Windows.Forms.Button
        Me.cmdReturnRptUserID = New System.Windows.Forms.Button
        Me.cmdFreeRptUserID = New System.Windows.Forms.Button
        Me.cmdFreeItemSum = New System.Windows.Forms.Button
        Me.cmdKPortFree = New System.Windows.Forms.Button
        Me.cmdFreeTypeList = New System.Windows.Forms.Button
        Me.cmdFreeTypeSum = New System.Windows.Forms.Button
        Me.pag5 = New C1.Win.C1Command.C1DockingTabPage
        Me.cmdGroupByRemark = New System.Windows.Forms.Button
        Me.cmdSelectItem = New System.Windows.Forms.Button
        Me.cmdDeleteFgMenuItem = New System.Windows.Forms.Button
        Me.cmdClearFgMenuItem = New System.Windows.Forms.Button
        Me.chkSelectItemOnly = New System.Windows.Forms.CheckBox
        Me.fg4 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.cmdPrintByItemName3 = New System.Windows.Forms.Button
        Me.cmdItemDaySum = New System.Windows.Forms.Button
        Me.cmdPrintItemMonth = New System.Windows.Forms.Button
        Me.fgMenuItem = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.pag6 = New C1.Win.C1Command.C1DockingTabPage
        Me.chkSelectServIDOnly = New System.Windows.Forms.CheckBox
        Me.chkSelectItem = New System.Windows.Forms.CheckBox
        Me.cmdOrderUserR1 = New System.Windows.Forms.Button
        Me.C1FlexGridClassic1 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.pag7 = New C1.Win.C1Command.C1DockingTabPage
        Me.cmdItemTimeRpt = New System.Windows.Forms.Button
        Me.fgTemp6 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.C1FlexGridClassic2 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fg6 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.pag8 = New C1.Win.C1Command.C1DockingTabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdTM88PrintKPType = New System.Windows.Forms.Button
        Me.cmdPrintKPType = New System.Windows.Forms.Button
        Me.fgKPtype = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.fg2 = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.lbl91 = New C1.Win.C1Command.C1DockingTabPage
        Me.cmdItemCodeRpt = New System.Windows.Forms.Button
        Me.chkItemCodeTblType = New System.Windows.Forms.CheckBox
        Me.txtItemCodeTblType = New System.Windows.Forms.TextBox
        Me.lbl93 = New System.Windows.Forms.Label
        Me.lbl92 = New System.Windows.Forms.Label
        Me.txtCodeE = New System.Windows.Forms.TextBox
        Me.txtCodeB = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.pnl01 = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPrinter = New System.Windows.Forms.TextBox
        Me.cmdRight = New System.Windows.Forms.Button
        Me.cmdLeft = New System.Windows.Forms.Button
        Me.txtDateE = New System.Windows.Forms.TextBox
        Me.txtDateB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.TabPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage.SuspendLayout()
        Me.pag1.SuspendLayout()
        CType(Me.fglist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag2.SuspendLayout()
        CType(Me.fgTblType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgTblShiftSum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgTBL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag3.SuspendLayout()
        CType(Me.fgTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.fgSItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag4.SuspendLayout()
        CType(Me.fgSumReturnCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag5.SuspendLayout()
        CType(Me.fg4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgMenuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag6.SuspendLayout()
        CType(Me.C1FlexGridClassic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag7.SuspendLayout()
        CType(Me.fgTemp6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FlexGridClassic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag8.SuspendLayout()
        CType(Me.fgKPtype, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lbl91.SuspendLayout()
        Me.pnl01.SuspendLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.lblMsg)
        Me.pnlBottom.Controls.Add(Me.lblMode)
        Me.pnlBottom.Controls.Add(Me.cmdExit)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 657)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1016, 41)
        Me.pnlBottom.TabIndex = 1
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsg.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMsg.Location = New System.Drawing.Point(207, 2)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(587, 35)
        Me.lblMsg.TabIndex = 12
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMode
        '
        Me.lblMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblMode.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.Location = New System.Drawing.Point(3, 8)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(146, 26)
        Me.lblMode.TabIndex = 11
        Me.lblMode.Text = "lblMode"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(903, 3)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(108, 35)
        Me.cmdExit.TabIndex = 10
        Me.cmdExit.Text = "結束"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.lblDate)
        Me.pnlTop.Controls.Add(Me.lblProgID)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1016, 40)
        Me.pnlTop.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblDate.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.Location = New System.Drawing.Point(864, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(146, 26)
        Me.lblDate.TabIndex = 2
        Me.lblDate.Text = "2014-09-11"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgID
        '
        Me.lblProgID.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblProgID.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgID.Location = New System.Drawing.Point(12, 9)
        Me.lblProgID.Name = "lblProgID"
        Me.lblProgID.Size = New System.Drawing.Size(110, 26)
        Me.lblProgID.TabIndex = 1
        Me.lblProgID.Text = "AP309"
        Me.lblProgID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(362, 2)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(291, 35)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "銷售分類統計"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.TabPage)
        Me.pnlMain.Controls.Add(Me.pnl01)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 40)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1016, 658)
        Me.pnlMain.TabIndex = 3
        '
        'TabPage
        '
        Me.TabPage.Controls.Add(Me.pag1)
        Me.TabPage.Controls.Add(Me.pag2)
        Me.TabPage.Controls.Add(Me.pag3)
        Me.TabPage.Controls.Add(Me.pag4)
        Me.TabPage.Controls.Add(Me.pag5)
        Me.TabPage.Controls.Add(Me.pag6)
        Me.TabPage.Controls.Add(Me.pag7)
        Me.TabPage.Controls.Add(Me.pag8)
        Me.TabPage.Controls.Add(Me.lbl91)
        Me.TabPage.Font = New System.Drawing.Font("Tahoma", 12.25!)
        Me.TabPage.ItemSize = New System.Drawing.Size(0, 36)
        Me.TabPage.Location = New System.Drawing.Point(3, 87)
        Me.TabPage.Name = "TabPage"
        Me.TabPage.SelectedIndex = 8
        Me.TabPage.Size = New System.Drawing.Size(1010, 560)
        Me.TabPage.TabIndex = 5
        Me.TabPage.TabsSpacing = 1
        Me.TabPage.TabStyle = CType(4, C1.Win.C1Command.TabStyleEnum)
        Me.TabPage.VisualStyleBase = CType(11, C1.Win.C1Command.VisualStyle)
        '
        'pag1
        '
        Me.pag1.CaptionText = "TabPage1"
        Me.pag1.Controls.Add(Me.cmdSaleOutRpt)
        Me.pag1.Controls.Add(Me.chkNoCancelItem)
        Me.pag1.Controls.Add(Me.cmdPrint_TM88)
        Me.pag1.Controls.Add(Me.cmdItemMenuTypeCheck)
        Me.pag1.Controls.Add(Me.fglist)
        Me.pag1.Controls.Add(Me.fgType)
        Me.pag1.Controls.Add(Me.chkAmtNo0)
        Me.pag1.Controls.Add(Me.chkPriceType)
        Me.pag1.Controls.Add(Me.chkPrintSelect)
        Me.pag1.Controls.Add(Me.cmdTypeOrder2)
        Me.pag1.Controls.Add(Me.cmdTypeRpt_2Col)
        Me.pag1.Controls.Add(Me.cmdExec)
        Me.pag1.Location = New System.Drawing.Point(1, 39)
        Me.pag1.Name = "pag1"
        Me.pag1.Size = New System.Drawing.Size(1008, 520)
        Me.pag1.TabIndex = 0
        Me.pag1.Text = "Menu類別"
        '
        'cmdSaleOutRpt
        '
        Me.cmdSaleOutRpt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdSaleOutRpt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdSaleOutRpt.Location = New System.Drawing.Point(25, 240)
        Me.cmdSaleOutRpt.Name = "cmdSaleOutRpt"
        Me.cmdSaleOutRpt.Size = New System.Drawing.Size(152, 58)
        Me.cmdSaleOutRpt.TabIndex = 70
        Me.cmdSaleOutRpt.Text = "內用外帶統計表"
        Me.cmdSaleOutRpt.UseVisualStyleBackColor = False
        '
        'chkNoCancelItem
        '
        Me.chkNoCancelItem.AutoSize = True
        Me.chkNoCancelItem.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkNoCancelItem.Location = New System.Drawing.Point(299, 361)
        Me.chkNoCancelItem.Name = "chkNoCancelItem"
        Me.chkNoCancelItem.Size = New System.Drawing.Size(139, 20)
        Me.chkNoCancelItem.TabIndex = 69
        Me.chkNoCancelItem.Text = "不顯示刪除項目"
        Me.chkNoCancelItem.UseVisualStyleBackColor = True
        '
        'cmdPrint_TM88
        '
        Me.cmdPrint_TM88.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrint_TM88.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdPrint_TM88.Location = New System.Drawing.Point(286, 240)
        Me.cmdPrint_TM88.Name = "cmdPrint_TM88"
        Me.cmdPrint_TM88.Size = New System.Drawing.Size(152, 58)
        Me.cmdPrint_TM88.TabIndex = 68
        Me.cmdPrint_TM88.Text = "類別銷售統計表 (8cm)"
        Me.cmdPrint_TM88.UseVisualStyleBackColor = False
        '
        'cmdItemMenuTypeCheck
        '
        Me.cmdItemMenuTypeCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdItemMenuTypeCheck.Font = New System.Drawing.Font("新細明體", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdItemMenuTypeCheck.Location = New System.Drawing.Point(12, 415)
        Me.cmdItemMenuTypeCheck.Name = "cmdItemMenuTypeCheck"
        Me.cmdItemMenuTypeCheck.Size = New System.Drawing.Size(138, 53)
        Me.cmdItemMenuTypeCheck.TabIndex = 67
        Me.cmdItemMenuTypeCheck.Text = "期間品項類別檢查"
        Me.cmdItemMenuTypeCheck.UseVisualStyleBackColor = False
        '
        'fglist
        '
        Me.fglist.Cols = 20
        Me.fglist.ColumnInfo = "20,0,0,0,0,130,Columns:"
        Me.fglist.ExtendLastCol = True
        Me.fglist.FixedCols = 0
        Me.fglist.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fglist.Location = New System.Drawing.Point(885, 4)
        Me.fglist.Name = "fglist"
        Me.fglist.NodeClosedPicture = Nothing
        Me.fglist.NodeOpenPicture = Nothing
        Me.fglist.OutlineCol = -1
        Me.fglist.RowHeightMin = 30
        Me.fglist.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fglist.Size = New System.Drawing.Size(124, 66)
        Me.fglist.StyleInfo = resources.GetString("fglist.StyleInfo")
        Me.fglist.TabIndex = 35
        Me.fglist.TreeColor = System.Drawing.Color.DarkGray
        Me.fglist.Visible = False
        Me.fglist.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgType
        '
        Me.fgType.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgType.ExtendLastCol = True
        Me.fgType.FixedCols = 0
        Me.fgType.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgType.Location = New System.Drawing.Point(494, 29)
        Me.fgType.Name = "fgType"
        Me.fgType.NodeClosedPicture = Nothing
        Me.fgType.NodeOpenPicture = Nothing
        Me.fgType.OutlineCol = -1
        Me.fgType.RowHeightMin = 30
        Me.fgType.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgType.Size = New System.Drawing.Size(494, 439)
        Me.fgType.StyleInfo = resources.GetString("fgType.StyleInfo")
        Me.fgType.TabIndex = 34
        Me.fgType.TreeColor = System.Drawing.Color.DarkGray
        Me.fgType.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkAmtNo0
        '
        Me.chkAmtNo0.AutoSize = True
        Me.chkAmtNo0.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkAmtNo0.Location = New System.Drawing.Point(25, 130)
        Me.chkAmtNo0.Name = "chkAmtNo0"
        Me.chkAmtNo0.Size = New System.Drawing.Size(195, 20)
        Me.chkAmtNo0.TabIndex = 33
        Me.chkAmtNo0.Text = "不要統計金額為0的菜式"
        Me.chkAmtNo0.UseVisualStyleBackColor = True
        '
        'chkPriceType
        '
        Me.chkPriceType.AutoSize = True
        Me.chkPriceType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkPriceType.Location = New System.Drawing.Point(240, 130)
        Me.chkPriceType.Name = "chkPriceType"
        Me.chkPriceType.Size = New System.Drawing.Size(91, 20)
        Me.chkPriceType.TabIndex = 32
        Me.chkPriceType.Text = "區分價別"
        Me.chkPriceType.UseVisualStyleBackColor = True
        '
        'chkPrintSelect
        '
        Me.chkPrintSelect.AutoSize = True
        Me.chkPrintSelect.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkPrintSelect.Location = New System.Drawing.Point(299, 322)
        Me.chkPrintSelect.Name = "chkPrintSelect"
        Me.chkPrintSelect.Size = New System.Drawing.Size(139, 20)
        Me.chkPrintSelect.TabIndex = 31
        Me.chkPrintSelect.Text = "只列印選擇類別"
        Me.chkPrintSelect.UseVisualStyleBackColor = True
        '
        'cmdTypeOrder2
        '
        Me.cmdTypeOrder2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdTypeOrder2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdTypeOrder2.Location = New System.Drawing.Point(204, 51)
        Me.cmdTypeOrder2.Name = "cmdTypeOrder2"
        Me.cmdTypeOrder2.Size = New System.Drawing.Size(152, 58)
        Me.cmdTypeOrder2.TabIndex = 30
        Me.cmdTypeOrder2.Text = "類別銷售盤點  (8cm)"
        Me.cmdTypeOrder2.UseVisualStyleBackColor = False
        '
        'cmdTypeRpt_2Col
        '
        Me.cmdTypeRpt_2Col.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdTypeRpt_2Col.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdTypeRpt_2Col.Location = New System.Drawing.Point(25, 51)
        Me.cmdTypeRpt_2Col.Name = "cmdTypeRpt_2Col"
        Me.cmdTypeRpt_2Col.Size = New System.Drawing.Size(152, 58)
        Me.cmdTypeRpt_2Col.TabIndex = 29
        Me.cmdTypeRpt_2Col.Text = "2欄式銷售統計表"
        Me.cmdTypeRpt_2Col.UseVisualStyleBackColor = False
        '
        'cmdExec
        '
        Me.cmdExec.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExec.Font = New System.Drawing.Font("新細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.cmdExec.Location = New System.Drawing.Point(812, 559)
        Me.cmdExec.Name = "cmdExec"
        Me.cmdExec.Size = New System.Drawing.Size(93, 36)
        Me.cmdExec.TabIndex = 25
        Me.cmdExec.Text = "Exec"
        Me.cmdExec.UseVisualStyleBackColor = False
        '
        'pag2
        '
        Me.pag2.Controls.Add(Me.chkTblSelect)
        Me.pag2.Controls.Add(Me.cmdTblTypeSum)
        Me.pag2.Controls.Add(Me.cmdTblTypeReport)
        Me.pag2.Controls.Add(Me.cmdPrintList)
        Me.pag2.Controls.Add(Me.fgTblType)
        Me.pag2.Controls.Add(Me.fgArea)
        Me.pag2.Controls.Add(Me.fgTblShiftSum)
        Me.pag2.Controls.Add(Me.fgTBL)
        Me.pag2.Location = New System.Drawing.Point(1, 39)
        Me.pag2.Name = "pag2"
        Me.pag2.Size = New System.Drawing.Size(1008, 520)
        Me.pag2.TabIndex = 1
        Me.pag2.Text = "桌  別"
        '
        'chkTblSelect
        '
        Me.chkTblSelect.AutoSize = True
        Me.chkTblSelect.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkTblSelect.Location = New System.Drawing.Point(391, 420)
        Me.chkTblSelect.Name = "chkTblSelect"
        Me.chkTblSelect.Size = New System.Drawing.Size(139, 20)
        Me.chkTblSelect.TabIndex = 46
        Me.chkTblSelect.Text = "只列印選擇桌次"
        Me.chkTblSelect.UseVisualStyleBackColor = True
        '
        'cmdTblTypeSum
        '
        Me.cmdTblTypeSum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdTblTypeSum.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTblTypeSum.Location = New System.Drawing.Point(691, 391)
        Me.cmdTblTypeSum.Name = "cmdTblTypeSum"
        Me.cmdTblTypeSum.Size = New System.Drawing.Size(111, 49)
        Me.cmdTblTypeSum.TabIndex = 45
        Me.cmdTblTypeSum.Text = "桌別部門銷售統計"
        Me.cmdTblTypeSum.UseVisualStyleBackColor = False
        '
        'cmdTblTypeReport
        '
        Me.cmdTblTypeReport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdTblTypeReport.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTblTypeReport.Location = New System.Drawing.Point(574, 391)
        Me.cmdTblTypeReport.Name = "cmdTblTypeReport"
        Me.cmdTblTypeReport.Size = New System.Drawing.Size(111, 49)
        Me.cmdTblTypeReport.TabIndex = 44
        Me.cmdTblTypeReport.Text = "桌別銷售統計"
        Me.cmdTblTypeReport.UseVisualStyleBackColor = False
        '
        'cmdPrintList
        '
        Me.cmdPrintList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintList.Font = New System.Drawing.Font("新細明體", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrintList.Location = New System.Drawing.Point(226, 391)
        Me.cmdPrintList.Name = "cmdPrintList"
        Me.cmdPrintList.Size = New System.Drawing.Size(111, 49)
        Me.cmdPrintList.TabIndex = 43
        Me.cmdPrintList.Text = "桌別單品統計"
        Me.cmdPrintList.UseVisualStyleBackColor = False
        '
        'fgTblType
        '
        Me.fgTblType.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgTblType.ExtendLastCol = True
        Me.fgTblType.FixedCols = 0
        Me.fgTblType.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTblType.Location = New System.Drawing.Point(581, 158)
        Me.fgTblType.Name = "fgTblType"
        Me.fgTblType.NodeClosedPicture = Nothing
        Me.fgTblType.NodeOpenPicture = Nothing
        Me.fgTblType.OutlineCol = -1
        Me.fgTblType.RowHeightMin = 30
        Me.fgTblType.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTblType.Size = New System.Drawing.Size(259, 198)
        Me.fgTblType.StyleInfo = resources.GetString("fgTblType.StyleInfo")
        Me.fgTblType.TabIndex = 42
        Me.fgTblType.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTblType.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgArea
        '
        Me.fgArea.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgArea.ExtendLastCol = True
        Me.fgArea.FixedCols = 0
        Me.fgArea.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgArea.Location = New System.Drawing.Point(581, 123)
        Me.fgArea.Name = "fgArea"
        Me.fgArea.NodeClosedPicture = Nothing
        Me.fgArea.NodeOpenPicture = Nothing
        Me.fgArea.OutlineCol = -1
        Me.fgArea.RowHeightMin = 30
        Me.fgArea.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgArea.Size = New System.Drawing.Size(259, 198)
        Me.fgArea.StyleInfo = resources.GetString("fgArea.StyleInfo")
        Me.fgArea.TabIndex = 41
        Me.fgArea.TreeColor = System.Drawing.Color.DarkGray
        Me.fgArea.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgTblShiftSum
        '
        Me.fgTblShiftSum.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgTblShiftSum.ExtendLastCol = True
        Me.fgTblShiftSum.FixedCols = 0
        Me.fgTblShiftSum.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTblShiftSum.Location = New System.Drawing.Point(581, 87)
        Me.fgTblShiftSum.Name = "fgTblShiftSum"
        Me.fgTblShiftSum.NodeClosedPicture = Nothing
        Me.fgTblShiftSum.NodeOpenPicture = Nothing
        Me.fgTblShiftSum.OutlineCol = -1
        Me.fgTblShiftSum.RowHeightMin = 30
        Me.fgTblShiftSum.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTblShiftSum.Size = New System.Drawing.Size(259, 191)
        Me.fgTblShiftSum.StyleInfo = resources.GetString("fgTblShiftSum.StyleInfo")
        Me.fgTblShiftSum.TabIndex = 40
        Me.fgTblShiftSum.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTblShiftSum.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fgTBL
        '
        Me.fgTBL.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgTBL.ExtendLastCol = True
        Me.fgTBL.FixedCols = 0
        Me.fgTBL.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTBL.Location = New System.Drawing.Point(168, 92)
        Me.fgTBL.Name = "fgTBL"
        Me.fgTBL.NodeClosedPicture = Nothing
        Me.fgTBL.NodeOpenPicture = Nothing
        Me.fgTBL.OutlineCol = -1
        Me.fgTBL.RowHeightMin = 30
        Me.fgTBL.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTBL.Size = New System.Drawing.Size(407, 273)
        Me.fgTBL.StyleInfo = resources.GetString("fgTBL.StyleInfo")
        Me.fgTBL.TabIndex = 39
        Me.fgTBL.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTBL.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag3
        '
        Me.pag3.Controls.Add(Me.cmdItemDiscountCheck)
        Me.pag3.Controls.Add(Me.fgTemp)
        Me.pag3.Controls.Add(Me.cmdDiscountCheck)
        Me.pag3.Controls.Add(Me.Panel2)
        Me.pag3.Controls.Add(Me.fgSItem)
        Me.pag3.Location = New System.Drawing.Point(1, 39)
        Me.pag3.Name = "pag3"
        Me.pag3.Size = New System.Drawing.Size(1008, 520)
        Me.pag3.TabIndex = 2
        Me.pag3.Text = "折價/支出"
        '
        'cmdItemDiscountCheck
        '
        Me.cmdItemDiscountCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemDiscountCheck.Location = New System.Drawing.Point(837, 80)
        Me.cmdItemDiscountCheck.Name = "cmdItemDiscountCheck"
        Me.cmdItemDiscountCheck.Size = New System.Drawing.Size(129, 52)
        Me.cmdItemDiscountCheck.TabIndex = 39
        Me.cmdItemDiscountCheck.Text = "單品折扣分析"
        Me.cmdItemDiscountCheck.UseVisualStyleBackColor = False
        '
        'fgTemp
        '
        Me.fgTemp.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgTemp.ExtendLastCol = True
        Me.fgTemp.FixedCols = 0
        Me.fgTemp.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTemp.Location = New System.Drawing.Point(814, 366)
        Me.fgTemp.Name = "fgTemp"
        Me.fgTemp.NodeClosedPicture = Nothing
        Me.fgTemp.NodeOpenPicture = Nothing
        Me.fgTemp.OutlineCol = -1
        Me.fgTemp.RowHeightMin = 30
        Me.fgTemp.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTemp.Size = New System.Drawing.Size(145, 109)
        Me.fgTemp.StyleInfo = resources.GetString("fgTemp.StyleInfo")
        Me.fgTemp.TabIndex = 38
        Me.fgTemp.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTemp.Visible = False
        Me.fgTemp.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmdDiscountCheck
        '
        Me.cmdDiscountCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdDiscountCheck.Location = New System.Drawing.Point(837, 13)
        Me.cmdDiscountCheck.Name = "cmdDiscountCheck"
        Me.cmdDiscountCheck.Size = New System.Drawing.Size(129, 52)
        Me.cmdDiscountCheck.TabIndex = 35
        Me.cmdDiscountCheck.Text = "帳單折扣分析"
        Me.cmdDiscountCheck.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmdPrintSItem)
        Me.Panel2.Controls.Add(Me.chkSItemSelect)
        Me.Panel2.Location = New System.Drawing.Point(14, 366)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(353, 109)
        Me.Panel2.TabIndex = 37
        '
        'cmdPrintSItem
        '
        Me.cmdPrintSItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintSItem.Location = New System.Drawing.Point(193, 32)
        Me.cmdPrintSItem.Name = "cmdPrintSItem"
        Me.cmdPrintSItem.Size = New System.Drawing.Size(139, 52)
        Me.cmdPrintSItem.TabIndex = 1
        Me.cmdPrintSItem.Text = "折價抵用統計表"
        Me.cmdPrintSItem.UseVisualStyleBackColor = False
        '
        'chkSItemSelect
        '
        Me.chkSItemSelect.AutoSize = True
        Me.chkSItemSelect.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkSItemSelect.Location = New System.Drawing.Point(13, 18)
        Me.chkSItemSelect.Name = "chkSItemSelect"
        Me.chkSItemSelect.Size = New System.Drawing.Size(139, 20)
        Me.chkSItemSelect.TabIndex = 0
        Me.chkSItemSelect.Text = "只列印選擇項目"
        Me.chkSItemSelect.UseVisualStyleBackColor = True
        '
        'fgSItem
        '
        Me.fgSItem.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgSItem.ExtendLastCol = True
        Me.fgSItem.FixedCols = 0
        Me.fgSItem.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgSItem.Location = New System.Drawing.Point(8, 13)
        Me.fgSItem.Name = "fgSItem"
        Me.fgSItem.NodeClosedPicture = Nothing
        Me.fgSItem.NodeOpenPicture = Nothing
        Me.fgSItem.OutlineCol = -1
        Me.fgSItem.RowHeightMin = 35
        Me.fgSItem.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgSItem.Size = New System.Drawing.Size(807, 338)
        Me.fgSItem.StyleInfo = resources.GetString("fgSItem.StyleInfo")
        Me.fgSItem.TabIndex = 36
        Me.fgSItem.TreeColor = System.Drawing.Color.DarkGray
        Me.fgSItem.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag4
        '
        Me.pag4.Controls.Add(Me.fgSumReturnCode)
        Me.pag4.Controls.Add(Me.chkSelectFRitem)
        Me.pag4.Controls.Add(Me.txtCheckTime)
        Me.pag4.Controls.Add(Me.Label3)
        Me.pag4.Controls.Add(Me.Label1)
        Me.pag4.Controls.Add(Me.cmdProdIOlist)
        Me.pag4.Controls.Add(Me.cmdPrintReturn1)
        Me.pag4.Controls.Add(Me.cmdPrintFree1)
        Me.pag4.Controls.Add(Me.cmdPrintReturn)
        Me.pag4.Controls.Add(Me.cmdPrintFree)
        Me.pag4.Controls.Add(Me.cmdChangeItemRpt)
        Me.pag4.Controls.Add(Me.cmdDelMarkList)
        Me.pag4.Controls.Add(Me.cmdNoGoodByKPType)
        Me.pag4.Controls.Add(Me.cmdNoGoodByMenuType)
        Me.pag4.Controls.Add(Me.cmdSiaGiaByKPType)
        Me.pag4.Controls.Add(Me.cmdSiaGiaByMenuType)
        Me.pag4.Controls.Add(Me.cmdProdOutByMenuType)
        Me.pag4.Controls.Add(Me.cmdProdInByMenuType)
        Me.pag4.Controls.Add(Me.cmdFreeTypeByMenuType)
        Me.pag4.Controls.Add(Me.cmdReturnList)
        Me.pag4.Controls.Add(Me.cmdCheckReturn)
        Me.pag4.Controls.Add(Me.cmdItemReturn3)
        Me.pag4.Controls.Add(Me.cmdItemReturn_2Col)
        Me.pag4.Controls.Add(Me.cmdItemReturn)
        Me.pag4.Controls.Add(Me.cmdReturnRptUserID)
        Me.pag4.Controls.Add(Me.cmdFreeRptUserID)
        Me.pag4.Controls.Add(Me.cmdFreeItemSum)
        Me.pag4.Controls.Add(Me.cmdKPortFree)
        Me.pag4.Controls.Add(Me.cmdFreeTypeList)
        Me.pag4.Controls.Add(Me.cmdFreeTypeSum)
        Me.pag4.Location = New System.Drawing.Point(1, 39)
        Me.pag4.Name = "pag4"
        Me.pag4.Size = New System.Drawing.Size(1008, 520)
        Me.pag4.TabIndex = 3
        Me.pag4.Text = "招待退菜"
        '
        'fgSumReturnCode
        '
        Me.fgSumReturnCode.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgSumReturnCode.ExtendLastCol = True
        Me.fgSumReturnCode.FixedCols = 0
        Me.fgSumReturnCode.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgSumReturnCode.Location = New System.Drawing.Point(622, 391)
        Me.fgSumReturnCode.Name = "fgSumReturnCode"
        Me.fgSumReturnCode.NodeClosedPicture = Nothing
        Me.fgSumReturnCode.NodeOpenPicture = Nothing
        Me.fgSumReturnCode.OutlineCol = -1
        Me.fgSumReturnCode.RowHeightMin = 30
        Me.fgSumReturnCode.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgSumReturnCode.Size = New System.Drawing.Size(197, 83)
        Me.fgSumReturnCode.StyleInfo = resources.GetString("fgSumReturnCode.StyleInfo")
        Me.fgSumReturnCode.TabIndex = 77
        Me.fgSumReturnCode.TreeColor = System.Drawing.Color.DarkGray
        Me.fgSumReturnCode.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkSelectFRitem
        '
        Me.chkSelectFRitem.AutoSize = True
        Me.chkSelectFRitem.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkSelectFRitem.Location = New System.Drawing.Point(664, 365)
        Me.chkSelectFRitem.Name = "chkSelectFRitem"
        Me.chkSelectFRitem.Size = New System.Drawing.Size(123, 20)
        Me.chkSelectFRitem.TabIndex = 76
        Me.chkSelectFRitem.Text = "選擇單品列印"
        Me.chkSelectFRitem.UseVisualStyleBackColor = True
        '
        'txtCheckTime
        '
        Me.txtCheckTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCheckTime.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtCheckTime.Location = New System.Drawing.Point(300, 424)
        Me.txtCheckTime.Name = "txtCheckTime"
        Me.txtCheckTime.Size = New System.Drawing.Size(41, 27)
        Me.txtCheckTime.TabIndex = 75
        Me.txtCheckTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.Label3.Location = New System.Drawing.Point(347, 426)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 17)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "分鐘"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.Label1.Location = New System.Drawing.Point(291, 402)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.TabIndex = 73
        Me.Label1.Text = "退菜時間間隔"
        '
        'cmdProdIOlist
        '
        Me.cmdProdIOlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdProdIOlist.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdProdIOlist.Location = New System.Drawing.Point(428, 390)
        Me.cmdProdIOlist.Name = "cmdProdIOlist"
        Me.cmdProdIOlist.Size = New System.Drawing.Size(149, 46)
        Me.cmdProdIOlist.TabIndex = 72
        Me.cmdProdIOlist.Text = "轉出/轉入明細表"
        Me.cmdProdIOlist.UseVisualStyleBackColor = False
        '
        'cmdPrintReturn1
        '
        Me.cmdPrintReturn1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintReturn1.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdPrintReturn1.Location = New System.Drawing.Point(731, 286)
        Me.cmdPrintReturn1.Name = "cmdPrintReturn1"
        Me.cmdPrintReturn1.Size = New System.Drawing.Size(129, 53)
        Me.cmdPrintReturn1.TabIndex = 71
        Me.cmdPrintReturn1.Text = "單品退菜明細表"
        Me.cmdPrintReturn1.UseVisualStyleBackColor = False
        '
        'cmdPrintFree1
        '
        Me.cmdPrintFree1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintFree1.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdPrintFree1.Location = New System.Drawing.Point(603, 286)
        Me.cmdPrintFree1.Name = "cmdPrintFree1"
        Me.cmdPrintFree1.Size = New System.Drawing.Size(129, 53)
        Me.cmdPrintFree1.TabIndex = 70
        Me.cmdPrintFree1.Text = "招待明細表"
        Me.cmdPrintFree1.UseVisualStyleBackColor = False
        '
        'cmdPrintReturn
        '
        Me.cmdPrintReturn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintReturn.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdPrintReturn.Location = New System.Drawing.Point(731, 189)
        Me.cmdPrintReturn.Name = "cmdPrintReturn"
        Me.cmdPrintReturn.Size = New System.Drawing.Size(129, 53)
        Me.cmdPrintReturn.TabIndex = 69
        Me.cmdPrintReturn.Text = "單品退菜統計表"
        Me.cmdPrintReturn.UseVisualStyleBackColor = False
        '
        'cmdPrintFree
        '
        Me.cmdPrintFree.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintFree.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdPrintFree.Location = New System.Drawing.Point(603, 189)
        Me.cmdPrintFree.Name = "cmdPrintFree"
        Me.cmdPrintFree.Size = New System.Drawing.Size(129, 53)
        Me.cmdPrintFree.TabIndex = 68
        Me.cmdPrintFree.Text = "招待統計表"
        Me.cmdPrintFree.UseVisualStyleBackColor = False
        '
        'cmdChangeItemRpt
        '
        Me.cmdChangeItemRpt.BackColor = System.Drawing.Color.Gray
        Me.cmdChangeItemRpt.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdChangeItemRpt.Location = New System.Drawing.Point(825, 409)
        Me.cmdChangeItemRpt.Name = "cmdChangeItemRpt"
        Me.cmdChangeItemRpt.Size = New System.Drawing.Size(138, 53)
        Me.cmdChangeItemRpt.TabIndex = 67
        Me.cmdChangeItemRpt.Text = "套餐換菜明細表"
        Me.cmdChangeItemRpt.UseVisualStyleBackColor = False
        Me.cmdChangeItemRpt.Visible = False
        '
        'cmdDelMarkList
        '
        Me.cmdDelMarkList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdDelMarkList.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdDelMarkList.Location = New System.Drawing.Point(594, 55)
        Me.cmdDelMarkList.Name = "cmdDelMarkList"
        Me.cmdDelMarkList.Size = New System.Drawing.Size(138, 53)
        Me.cmdDelMarkList.TabIndex = 66
        Me.cmdDelMarkList.Text = "招待退菜明細表"
        Me.cmdDelMarkList.UseVisualStyleBackColor = False
        '
        'cmdNoGoodByKPType
        '
        Me.cmdNoGoodByKPType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdNoGoodByKPType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdNoGoodByKPType.Location = New System.Drawing.Point(428, 329)
        Me.cmdNoGoodByKPType.Name = "cmdNoGoodByKPType"
        Me.cmdNoGoodByKPType.Size = New System.Drawing.Size(149, 46)
        Me.cmdNoGoodByKPType.TabIndex = 65
        Me.cmdNoGoodByKPType.Text = "部門不良統計表"
        Me.cmdNoGoodByKPType.UseVisualStyleBackColor = False
        '
        'cmdNoGoodByMenuType
        '
        Me.cmdNoGoodByMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdNoGoodByMenuType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdNoGoodByMenuType.Location = New System.Drawing.Point(428, 283)
        Me.cmdNoGoodByMenuType.Name = "cmdNoGoodByMenuType"
        Me.cmdNoGoodByMenuType.Size = New System.Drawing.Size(149, 46)
        Me.cmdNoGoodByMenuType.TabIndex = 64
        Me.cmdNoGoodByMenuType.Text = "類別不良統計表"
        Me.cmdNoGoodByMenuType.UseVisualStyleBackColor = False
        '
        'cmdSiaGiaByKPType
        '
        Me.cmdSiaGiaByKPType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdSiaGiaByKPType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdSiaGiaByKPType.Location = New System.Drawing.Point(428, 238)
        Me.cmdSiaGiaByKPType.Name = "cmdSiaGiaByKPType"
        Me.cmdSiaGiaByKPType.Size = New System.Drawing.Size(149, 46)
        Me.cmdSiaGiaByKPType.TabIndex = 63
        Me.cmdSiaGiaByKPType.Text = "部門下架統計表"
        Me.cmdSiaGiaByKPType.UseVisualStyleBackColor = False
        '
        'cmdSiaGiaByMenuType
        '
        Me.cmdSiaGiaByMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdSiaGiaByMenuType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdSiaGiaByMenuType.Location = New System.Drawing.Point(428, 192)
        Me.cmdSiaGiaByMenuType.Name = "cmdSiaGiaByMenuType"
        Me.cmdSiaGiaByMenuType.Size = New System.Drawing.Size(149, 46)
        Me.cmdSiaGiaByMenuType.TabIndex = 62
        Me.cmdSiaGiaByMenuType.Text = "類別下架統計表"
        Me.cmdSiaGiaByMenuType.UseVisualStyleBackColor = False
        '
        'cmdProdOutByMenuType
        '
        Me.cmdProdOutByMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdProdOutByMenuType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdProdOutByMenuType.Location = New System.Drawing.Point(428, 146)
        Me.cmdProdOutByMenuType.Name = "cmdProdOutByMenuType"
        Me.cmdProdOutByMenuType.Size = New System.Drawing.Size(149, 46)
        Me.cmdProdOutByMenuType.TabIndex = 61
        Me.cmdProdOutByMenuType.Text = "類別轉出統計表"
        Me.cmdProdOutByMenuType.UseVisualStyleBackColor = False
        '
        'cmdProdInByMenuType
        '
        Me.cmdProdInByMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdProdInByMenuType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdProdInByMenuType.Location = New System.Drawing.Point(428, 101)
        Me.cmdProdInByMenuType.Name = "cmdProdInByMenuType"
        Me.cmdProdInByMenuType.Size = New System.Drawing.Size(149, 46)
        Me.cmdProdInByMenuType.TabIndex = 60
        Me.cmdProdInByMenuType.Text = "類別轉入統計表"
        Me.cmdProdInByMenuType.UseVisualStyleBackColor = False
        '
        'cmdFreeTypeByMenuType
        '
        Me.cmdFreeTypeByMenuType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdFreeTypeByMenuType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdFreeTypeByMenuType.Location = New System.Drawing.Point(428, 55)
        Me.cmdFreeTypeByMenuType.Name = "cmdFreeTypeByMenuType"
        Me.cmdFreeTypeByMenuType.Size = New System.Drawing.Size(149, 46)
        Me.cmdFreeTypeByMenuType.TabIndex = 59
        Me.cmdFreeTypeByMenuType.Text = "類別試吃統計表"
        Me.cmdFreeTypeByMenuType.UseVisualStyleBackColor = False
        '
        'cmdReturnList
        '
        Me.cmdReturnList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdReturnList.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdReturnList.Location = New System.Drawing.Point(157, 407)
        Me.cmdReturnList.Name = "cmdReturnList"
        Me.cmdReturnList.Size = New System.Drawing.Size(128, 53)
        Me.cmdReturnList.TabIndex = 58
        Me.cmdReturnList.Text = "退菜檢查表(2)"
        Me.cmdReturnList.UseVisualStyleBackColor = False
        Me.cmdReturnList.Visible = False
        '
        'cmdCheckReturn
        '
        Me.cmdCheckReturn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdCheckReturn.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdCheckReturn.Location = New System.Drawing.Point(282, 346)
        Me.cmdCheckReturn.Name = "cmdCheckReturn"
        Me.cmdCheckReturn.Size = New System.Drawing.Size(128, 53)
        Me.cmdCheckReturn.TabIndex = 57
        Me.cmdCheckReturn.Text = "退菜檢查表"
        Me.cmdCheckReturn.UseVisualStyleBackColor = False
        '
        'cmdItemReturn3
        '
        Me.cmdItemReturn3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemReturn3.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdItemReturn3.Location = New System.Drawing.Point(282, 171)
        Me.cmdItemReturn3.Name = "cmdItemReturn3"
        Me.cmdItemReturn3.Size = New System.Drawing.Size(128, 53)
        Me.cmdItemReturn3.TabIndex = 56
        Me.cmdItemReturn3.Text = "退單明細表 (8cm)"
        Me.cmdItemReturn3.UseVisualStyleBackColor = False
        '
        'cmdItemReturn_2Col
        '
        Me.cmdItemReturn_2Col.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemReturn_2Col.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdItemReturn_2Col.Location = New System.Drawing.Point(282, 112)
        Me.cmdItemReturn_2Col.Name = "cmdItemReturn_2Col"
        Me.cmdItemReturn_2Col.Size = New System.Drawing.Size(128, 53)
        Me.cmdItemReturn_2Col.TabIndex = 55
        Me.cmdItemReturn_2Col.Text = "單品退菜統計表(8cm)"
        Me.cmdItemReturn_2Col.UseVisualStyleBackColor = False
        '
        'cmdItemReturn
        '
        Me.cmdItemReturn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemReturn.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdItemReturn.Location = New System.Drawing.Point(282, 53)
        Me.cmdItemReturn.Name = "cmdItemReturn"
        Me.cmdItemReturn.Size = New System.Drawing.Size(128, 53)
        Me.cmdItemReturn.TabIndex = 54
        Me.cmdItemReturn.Text = "退菜分項統計表 (8cm)"
        Me.cmdItemReturn.UseVisualStyleBackColor = False
        '
        'cmdReturnRptUserID
        '
        Me.cmdReturnRptUserID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdReturnRptUserID.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdReturnRptUserID.Location = New System.Drawing.Point(138, 348)
        Me.cmdReturnRptUserID.Name = "cmdReturnRptUserID"
        Me.cmdReturnRptUserID.Size = New System.Drawing.Size(128, 53)
        Me.cmdReturnRptUserID.TabIndex = 53
        Me.cmdReturnRptUserID.Text = "人員退菜統計表  (8cm)"
        Me.cmdReturnRptUserID.UseVisualStyleBackColor = False
        '
        'cmdFreeRptUserID
        '
        Me.cmdFreeRptUserID.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdFreeRptUserID.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdFreeRptUserID.Location = New System.Drawing.Point(138, 289)
        Me.cmdFreeRptUserID.Name = "cmdFreeRptUserID"
        Me.cmdFreeRptUserID.Size = New System.Drawing.Size(128, 53)
        Me.cmdFreeRptUserID.TabIndex = 52
        Me.cmdFreeRptUserID.Text = "人員招待統計表  (8cm)"
        Me.cmdFreeRptUserID.UseVisualStyleBackColor = False
        '
        'cmdFreeItemSum
        '
        Me.cmdFreeItemSum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdFreeItemSum.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdFreeItemSum.Location = New System.Drawing.Point(138, 230)
        Me.cmdFreeItemSum.Name = "cmdFreeItemSum"
        Me.cmdFreeItemSum.Size = New System.Drawing.Size(128, 53)
        Me.cmdFreeItemSum.TabIndex = 51
        Me.cmdFreeItemSum.Text = "單品招待統計表  (8cm)"
        Me.cmdFreeItemSum.UseVisualStyleBackColor = False
        '
        'cmdKPortFree
        '
        Me.cmdKPortFree.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdKPortFree.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdKPortFree.Location = New System.Drawing.Point(138, 171)
        Me.cmdKPortFree.Name = "cmdKPortFree"
        Me.cmdKPortFree.Size = New System.Drawing.Size(128, 53)
        Me.cmdKPortFree.TabIndex = 50
        Me.cmdKPortFree.Text = "部門招待統計表  (8cm)"
        Me.cmdKPortFree.UseVisualStyleBackColor = False
        '
        'cmdFreeTypeList
        '
        Me.cmdFreeTypeList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdFreeTypeList.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdFreeTypeList.Location = New System.Drawing.Point(138, 112)
        Me.cmdFreeTypeList.Name = "cmdFreeTypeList"
        Me.cmdFreeTypeList.Size = New System.Drawing.Size(128, 53)
        Me.cmdFreeTypeList.TabIndex = 49
        Me.cmdFreeTypeList.Text = "招待分項統計表  (8cm)"
        Me.cmdFreeTypeList.UseVisualStyleBackColor = False
        '
        'cmdFreeTypeSum
        '
        Me.cmdFreeTypeSum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdFreeTypeSum.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdFreeTypeSum.Location = New System.Drawing.Point(138, 53)
        Me.cmdFreeTypeSum.Name = "cmdFreeTypeSum"
        Me.cmdFreeTypeSum.Size = New System.Drawing.Size(128, 53)
        Me.cmdFreeTypeSum.TabIndex = 48
        Me.cmdFreeTypeSum.Text = "招待分項彙總表  (8cm)"
        Me.cmdFreeTypeSum.UseVisualStyleBackColor = False
        '
        'pag5
        '
        Me.pag5.Controls.Add(Me.cmdGroupByRemark)
        Me.pag5.Controls.Add(Me.cmdSelectItem)
        Me.pag5.Controls.Add(Me.cmdDeleteFgMenuItem)
        Me.pag5.Controls.Add(Me.cmdClearFgMenuItem)
        Me.pag5.Controls.Add(Me.chkSelectItemOnly)
        Me.pag5.Controls.Add(Me.fg4)
        Me.pag5.Controls.Add(Me.cmdPrintByItemName3)
        Me.pag5.Controls.Add(Me.cmdItemDaySum)
        Me.pag5.Controls.Add(Me.cmdPrintItemMonth)
        Me.pag5.Controls.Add(Me.fgMenuItem)
        Me.pag5.Location = New System.Drawing.Point(1, 39)
        Me.pag5.Name = "pag5"
        Me.pag5.Size = New System.Drawing.Size(1008, 520)
        Me.pag5.TabIndex = 4
        Me.pag5.Text = "單品統計"
        '
        'cmdGroupByRemark
        '
        Me.cmdGroupByRemark.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdGroupByRemark.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdGroupByRemark.Location = New System.Drawing.Point(708, 192)
        Me.cmdGroupByRemark.Name = "cmdGroupByRemark"
        Me.cmdGroupByRemark.Size = New System.Drawing.Size(153, 53)
        Me.cmdGroupByRemark.TabIndex = 72
        Me.cmdGroupByRemark.Text = "單品備註分析表"
        Me.cmdGroupByRemark.UseVisualStyleBackColor = False
        '
        'cmdSelectItem
        '
        Me.cmdSelectItem.BackColor = System.Drawing.Color.Cyan
        Me.cmdSelectItem.Location = New System.Drawing.Point(286, 439)
        Me.cmdSelectItem.Name = "cmdSelectItem"
        Me.cmdSelectItem.Size = New System.Drawing.Size(91, 40)
        Me.cmdSelectItem.TabIndex = 47
        Me.cmdSelectItem.Text = "加入項目"
        Me.cmdSelectItem.UseVisualStyleBackColor = False
        '
        'cmdDeleteFgMenuItem
        '
        Me.cmdDeleteFgMenuItem.Location = New System.Drawing.Point(102, 439)
        Me.cmdDeleteFgMenuItem.Name = "cmdDeleteFgMenuItem"
        Me.cmdDeleteFgMenuItem.Size = New System.Drawing.Size(74, 39)
        Me.cmdDeleteFgMenuItem.TabIndex = 46
        Me.cmdDeleteFgMenuItem.Text = "刪除"
        Me.cmdDeleteFgMenuItem.UseVisualStyleBackColor = True
        '
        'cmdClearFgMenuItem
        '
        Me.cmdClearFgMenuItem.Location = New System.Drawing.Point(9, 439)
        Me.cmdClearFgMenuItem.Name = "cmdClearFgMenuItem"
        Me.cmdClearFgMenuItem.Size = New System.Drawing.Size(74, 39)
        Me.cmdClearFgMenuItem.TabIndex = 45
        Me.cmdClearFgMenuItem.Text = "清除"
        Me.cmdClearFgMenuItem.UseVisualStyleBackColor = True
        '
        'chkSelectItemOnly
        '
        Me.chkSelectItemOnly.AutoSize = True
        Me.chkSelectItemOnly.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkSelectItemOnly.Location = New System.Drawing.Point(397, 209)
        Me.chkSelectItemOnly.Name = "chkSelectItemOnly"
        Me.chkSelectItemOnly.Size = New System.Drawing.Size(139, 20)
        Me.chkSelectItemOnly.TabIndex = 44
        Me.chkSelectItemOnly.Text = "只列印選擇菜式"
        Me.chkSelectItemOnly.UseVisualStyleBackColor = True
        Me.chkSelectItemOnly.Visible = False
        '
        'fg4
        '
        Me.fg4.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fg4.ExtendLastCol = True
        Me.fg4.FixedCols = 0
        Me.fg4.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fg4.Location = New System.Drawing.Point(551, 310)
        Me.fg4.Name = "fg4"
        Me.fg4.NodeClosedPicture = Nothing
        Me.fg4.NodeOpenPicture = Nothing
        Me.fg4.OutlineCol = -1
        Me.fg4.RowHeightMin = 30
        Me.fg4.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fg4.Size = New System.Drawing.Size(299, 146)
        Me.fg4.StyleInfo = resources.GetString("fg4.StyleInfo")
        Me.fg4.TabIndex = 43
        Me.fg4.TreeColor = System.Drawing.Color.DarkGray
        Me.fg4.Visible = False
        Me.fg4.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'cmdPrintByItemName3
        '
        Me.cmdPrintByItemName3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintByItemName3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdPrintByItemName3.Location = New System.Drawing.Point(708, 119)
        Me.cmdPrintByItemName3.Name = "cmdPrintByItemName3"
        Me.cmdPrintByItemName3.Size = New System.Drawing.Size(153, 58)
        Me.cmdPrintByItemName3.TabIndex = 42
        Me.cmdPrintByItemName3.Text = "月單品日統計(全)"
        Me.cmdPrintByItemName3.UseVisualStyleBackColor = False
        '
        'cmdItemDaySum
        '
        Me.cmdItemDaySum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemDaySum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdItemDaySum.Location = New System.Drawing.Point(393, 119)
        Me.cmdItemDaySum.Name = "cmdItemDaySum"
        Me.cmdItemDaySum.Size = New System.Drawing.Size(137, 58)
        Me.cmdItemDaySum.TabIndex = 41
        Me.cmdItemDaySum.Text = "單品日統計  (8cm)"
        Me.cmdItemDaySum.UseVisualStyleBackColor = False
        '
        'cmdPrintItemMonth
        '
        Me.cmdPrintItemMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintItemMonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdPrintItemMonth.Location = New System.Drawing.Point(393, 55)
        Me.cmdPrintItemMonth.Name = "cmdPrintItemMonth"
        Me.cmdPrintItemMonth.Size = New System.Drawing.Size(137, 58)
        Me.cmdPrintItemMonth.TabIndex = 40
        Me.cmdPrintItemMonth.Text = "單品日統計(A4)"
        Me.cmdPrintItemMonth.UseVisualStyleBackColor = False
        '
        'fgMenuItem
        '
        Me.fgMenuItem.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgMenuItem.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.fgMenuItem.ExtendLastCol = True
        Me.fgMenuItem.FixedCols = 0
        Me.fgMenuItem.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgMenuItem.Location = New System.Drawing.Point(10, 12)
        Me.fgMenuItem.Name = "fgMenuItem"
        Me.fgMenuItem.NodeClosedPicture = Nothing
        Me.fgMenuItem.NodeOpenPicture = Nothing
        Me.fgMenuItem.OutlineCol = -1
        Me.fgMenuItem.RowHeightMin = 30
        Me.fgMenuItem.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        Me.fgMenuItem.Size = New System.Drawing.Size(367, 417)
        Me.fgMenuItem.StyleInfo = resources.GetString("fgMenuItem.StyleInfo")
        Me.fgMenuItem.TabIndex = 39
        Me.fgMenuItem.TreeColor = System.Drawing.Color.DarkGray
        Me.fgMenuItem.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag6
        '
        Me.pag6.Controls.Add(Me.chkSelectServIDOnly)
        Me.pag6.Controls.Add(Me.chkSelectItem)
        Me.pag6.Controls.Add(Me.cmdOrderUserR1)
        Me.pag6.Controls.Add(Me.C1FlexGridClassic1)
        Me.pag6.Location = New System.Drawing.Point(1, 39)
        Me.pag6.Name = "pag6"
        Me.pag6.Size = New System.Drawing.Size(1008, 520)
        Me.pag6.TabIndex = 5
        Me.pag6.Text = "人  員"
        '
        'chkSelectServIDOnly
        '
        Me.chkSelectServIDOnly.AutoSize = True
        Me.chkSelectServIDOnly.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkSelectServIDOnly.Location = New System.Drawing.Point(626, 92)
        Me.chkSelectServIDOnly.Name = "chkSelectServIDOnly"
        Me.chkSelectServIDOnly.Size = New System.Drawing.Size(139, 20)
        Me.chkSelectServIDOnly.TabIndex = 44
        Me.chkSelectServIDOnly.Text = "只列印選擇人員"
        Me.chkSelectServIDOnly.UseVisualStyleBackColor = True
        '
        'chkSelectItem
        '
        Me.chkSelectItem.AutoSize = True
        Me.chkSelectItem.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.chkSelectItem.Location = New System.Drawing.Point(624, 233)
        Me.chkSelectItem.Name = "chkSelectItem"
        Me.chkSelectItem.Size = New System.Drawing.Size(91, 20)
        Me.chkSelectItem.TabIndex = 43
        Me.chkSelectItem.Text = "選擇項目"
        Me.chkSelectItem.UseVisualStyleBackColor = True
        '
        'cmdOrderUserR1
        '
        Me.cmdOrderUserR1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdOrderUserR1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdOrderUserR1.Location = New System.Drawing.Point(624, 145)
        Me.cmdOrderUserR1.Name = "cmdOrderUserR1"
        Me.cmdOrderUserR1.Size = New System.Drawing.Size(137, 58)
        Me.cmdOrderUserR1.TabIndex = 42
        Me.cmdOrderUserR1.Text = "人員點單統計表"
        Me.cmdOrderUserR1.UseVisualStyleBackColor = False
        '
        'C1FlexGridClassic1
        '
        Me.C1FlexGridClassic1.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.C1FlexGridClassic1.ExtendLastCol = True
        Me.C1FlexGridClassic1.FixedCols = 0
        Me.C1FlexGridClassic1.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassic1.Location = New System.Drawing.Point(243, 56)
        Me.C1FlexGridClassic1.Name = "C1FlexGridClassic1"
        Me.C1FlexGridClassic1.NodeClosedPicture = Nothing
        Me.C1FlexGridClassic1.NodeOpenPicture = Nothing
        Me.C1FlexGridClassic1.OutlineCol = -1
        Me.C1FlexGridClassic1.RowHeightMin = 30
        Me.C1FlexGridClassic1.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.C1FlexGridClassic1.Size = New System.Drawing.Size(348, 414)
        Me.C1FlexGridClassic1.StyleInfo = resources.GetString("C1FlexGridClassic1.StyleInfo")
        Me.C1FlexGridClassic1.TabIndex = 41
        Me.C1FlexGridClassic1.TreeColor = System.Drawing.Color.DarkGray
        Me.C1FlexGridClassic1.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag7
        '
        Me.pag7.Controls.Add(Me.cmdItemTimeRpt)
        Me.pag7.Controls.Add(Me.fgTemp6)
        Me.pag7.Controls.Add(Me.C1FlexGridClassic2)
        Me.pag7.Controls.Add(Me.fg6)
        Me.pag7.Location = New System.Drawing.Point(1, 39)
        Me.pag7.Name = "pag7"
        Me.pag7.Size = New System.Drawing.Size(1008, 520)
        Me.pag7.TabIndex = 6
        Me.pag7.Text = "時段別"
        '
        'cmdItemTimeRpt
        '
        Me.cmdItemTimeRpt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdItemTimeRpt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdItemTimeRpt.Location = New System.Drawing.Point(389, 113)
        Me.cmdItemTimeRpt.Name = "cmdItemTimeRpt"
        Me.cmdItemTimeRpt.Size = New System.Drawing.Size(137, 58)
        Me.cmdItemTimeRpt.TabIndex = 42
        Me.cmdItemTimeRpt.Text = " 單品時段分析"
        Me.cmdItemTimeRpt.UseVisualStyleBackColor = False
        '
        'fgTemp6
        '
        Me.fgTemp6.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgTemp6.ExtendLastCol = True
        Me.fgTemp6.FixedCols = 0
        Me.fgTemp6.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgTemp6.Location = New System.Drawing.Point(612, 271)
        Me.fgTemp6.Name = "fgTemp6"
        Me.fgTemp6.NodeClosedPicture = Nothing
        Me.fgTemp6.NodeOpenPicture = Nothing
        Me.fgTemp6.OutlineCol = -1
        Me.fgTemp6.RowHeightMin = 30
        Me.fgTemp6.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgTemp6.Size = New System.Drawing.Size(255, 176)
        Me.fgTemp6.StyleInfo = resources.GetString("fgTemp6.StyleInfo")
        Me.fgTemp6.TabIndex = 41
        Me.fgTemp6.TreeColor = System.Drawing.Color.DarkGray
        Me.fgTemp6.Visible = False
        Me.fgTemp6.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'C1FlexGridClassic2
        '
        Me.C1FlexGridClassic2.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.C1FlexGridClassic2.ExtendLastCol = True
        Me.C1FlexGridClassic2.FixedCols = 0
        Me.C1FlexGridClassic2.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.C1FlexGridClassic2.Location = New System.Drawing.Point(612, 79)
        Me.C1FlexGridClassic2.Name = "C1FlexGridClassic2"
        Me.C1FlexGridClassic2.NodeClosedPicture = Nothing
        Me.C1FlexGridClassic2.NodeOpenPicture = Nothing
        Me.C1FlexGridClassic2.OutlineCol = -1
        Me.C1FlexGridClassic2.RowHeightMin = 30
        Me.C1FlexGridClassic2.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.C1FlexGridClassic2.Size = New System.Drawing.Size(255, 171)
        Me.C1FlexGridClassic2.StyleInfo = resources.GetString("C1FlexGridClassic2.StyleInfo")
        Me.C1FlexGridClassic2.TabIndex = 40
        Me.C1FlexGridClassic2.TreeColor = System.Drawing.Color.DarkGray
        Me.C1FlexGridClassic2.Visible = False
        Me.C1FlexGridClassic2.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fg6
        '
        Me.fg6.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fg6.ExtendLastCol = True
        Me.fg6.FixedCols = 0
        Me.fg6.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fg6.Location = New System.Drawing.Point(12, 20)
        Me.fg6.Name = "fg6"
        Me.fg6.NodeClosedPicture = Nothing
        Me.fg6.NodeOpenPicture = Nothing
        Me.fg6.OutlineCol = -1
        Me.fg6.RowHeightMin = 30
        Me.fg6.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fg6.Size = New System.Drawing.Size(364, 427)
        Me.fg6.StyleInfo = resources.GetString("fg6.StyleInfo")
        Me.fg6.TabIndex = 39
        Me.fg6.TreeColor = System.Drawing.Color.DarkGray
        Me.fg6.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag8
        '
        Me.pag8.Controls.Add(Me.Label4)
        Me.pag8.Controls.Add(Me.cmdTM88PrintKPType)
        Me.pag8.Controls.Add(Me.cmdPrintKPType)
        Me.pag8.Controls.Add(Me.fgKPtype)
        Me.pag8.Controls.Add(Me.fg2)
        Me.pag8.Location = New System.Drawing.Point(1, 39)
        Me.pag8.Name = "pag8"
        Me.pag8.Size = New System.Drawing.Size(1008, 520)
        Me.pag8.TabIndex = 7
        Me.pag8.Text = "廚房部門"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("新細明體", 12.75!)
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(173, 300)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(228, 27)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "* 沒有點選時段就以全天計算 "
        '
        'cmdTM88PrintKPType
        '
        Me.cmdTM88PrintKPType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdTM88PrintKPType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdTM88PrintKPType.Location = New System.Drawing.Point(697, 372)
        Me.cmdTM88PrintKPType.Name = "cmdTM88PrintKPType"
        Me.cmdTM88PrintKPType.Size = New System.Drawing.Size(137, 58)
        Me.cmdTM88PrintKPType.TabIndex = 46
        Me.cmdTM88PrintKPType.Text = "廚房部門彙總(TM88)"
        Me.cmdTM88PrintKPType.UseVisualStyleBackColor = False
        '
        'cmdPrintKPType
        '
        Me.cmdPrintKPType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdPrintKPType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdPrintKPType.Location = New System.Drawing.Point(560, 372)
        Me.cmdPrintKPType.Name = "cmdPrintKPType"
        Me.cmdPrintKPType.Size = New System.Drawing.Size(137, 58)
        Me.cmdPrintKPType.TabIndex = 45
        Me.cmdPrintKPType.Text = "廚房部門彙總"
        Me.cmdPrintKPType.UseVisualStyleBackColor = False
        '
        'fgKPtype
        '
        Me.fgKPtype.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgKPtype.ExtendLastCol = True
        Me.fgKPtype.FixedCols = 0
        Me.fgKPtype.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgKPtype.Location = New System.Drawing.Point(625, 97)
        Me.fgKPtype.Name = "fgKPtype"
        Me.fgKPtype.NodeClosedPicture = Nothing
        Me.fgKPtype.NodeOpenPicture = Nothing
        Me.fgKPtype.OutlineCol = -1
        Me.fgKPtype.RowHeightMin = 30
        Me.fgKPtype.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fgKPtype.Size = New System.Drawing.Size(211, 205)
        Me.fgKPtype.StyleInfo = resources.GetString("fgKPtype.StyleInfo")
        Me.fgKPtype.TabIndex = 44
        Me.fgKPtype.TreeColor = System.Drawing.Color.DarkGray
        Me.fgKPtype.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'fg2
        '
        Me.fg2.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fg2.ExtendLastCol = True
        Me.fg2.FixedCols = 0
        Me.fg2.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fg2.Location = New System.Drawing.Point(176, 97)
        Me.fg2.Name = "fg2"
        Me.fg2.NodeClosedPicture = Nothing
        Me.fg2.NodeOpenPicture = Nothing
        Me.fg2.OutlineCol = -1
        Me.fg2.RowHeightMin = 30
        Me.fg2.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionByRow
        Me.fg2.Size = New System.Drawing.Size(392, 191)
        Me.fg2.StyleInfo = resources.GetString("fg2.StyleInfo")
        Me.fg2.TabIndex = 43
        Me.fg2.TreeColor = System.Drawing.Color.DarkGray
        Me.fg2.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'lbl91
        '
        Me.lbl91.CaptionText = "代碼統計"
        Me.lbl91.Controls.Add(Me.cmdItemCodeRpt)
        Me.lbl91.Controls.Add(Me.chkItemCodeTblType)
        Me.lbl91.Controls.Add(Me.txtItemCodeTblType)
        Me.lbl91.Controls.Add(Me.lbl93)
        Me.lbl91.Controls.Add(Me.lbl92)
        Me.lbl91.Controls.Add(Me.txtCodeE)
        Me.lbl91.Controls.Add(Me.txtCodeB)
        Me.lbl91.Controls.Add(Me.Label6)
        Me.lbl91.Location = New System.Drawing.Point(1, 39)
        Me.lbl91.Name = "lbl91"
        Me.lbl91.Size = New System.Drawing.Size(1008, 520)
        Me.lbl91.TabIndex = 8
        Me.lbl91.Text = "代碼統計"
        '
        'cmdItemCodeRpt
        '
        Me.cmdItemCodeRpt.Location = New System.Drawing.Point(109, 108)
        Me.cmdItemCodeRpt.Name = "cmdItemCodeRpt"
        Me.cmdItemCodeRpt.Size = New System.Drawing.Size(156, 60)
        Me.cmdItemCodeRpt.TabIndex = 56
        Me.cmdItemCodeRpt.Text = "代碼期間統計表"
        Me.cmdItemCodeRpt.UseVisualStyleBackColor = True
        '
        'chkItemCodeTblType
        '
        Me.chkItemCodeTblType.AutoSize = True
        Me.chkItemCodeTblType.BackColor = System.Drawing.Color.Gold
        Me.chkItemCodeTblType.Location = New System.Drawing.Point(166, 180)
        Me.chkItemCodeTblType.Name = "chkItemCodeTblType"
        Me.chkItemCodeTblType.Size = New System.Drawing.Size(97, 25)
        Me.chkItemCodeTblType.TabIndex = 55
        Me.chkItemCodeTblType.Text = "列印代碼"
        Me.chkItemCodeTblType.UseVisualStyleBackColor = False
        '
        'txtItemCodeTblType
        '
        Me.txtItemCodeTblType.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtItemCodeTblType.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtItemCodeTblType.Location = New System.Drawing.Point(151, 72)
        Me.txtItemCodeTblType.Name = "txtItemCodeTblType"
        Me.txtItemCodeTblType.ReadOnly = True
        Me.txtItemCodeTblType.Size = New System.Drawing.Size(114, 27)
        Me.txtItemCodeTblType.TabIndex = 54
        Me.txtItemCodeTblType.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl93
        '
        Me.lbl93.BackColor = System.Drawing.Color.Gainsboro
        Me.lbl93.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.lbl93.Location = New System.Drawing.Point(34, 74)
        Me.lbl93.Name = "lbl93"
        Me.lbl93.Size = New System.Drawing.Size(113, 19)
        Me.lbl93.TabIndex = 53
        Me.lbl93.Text = "選擇桌號類別˙"
        '
        'lbl92
        '
        Me.lbl92.BackColor = System.Drawing.Color.Gainsboro
        Me.lbl92.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.lbl92.Location = New System.Drawing.Point(270, 46)
        Me.lbl92.Name = "lbl92"
        Me.lbl92.Size = New System.Drawing.Size(35, 19)
        Me.lbl92.TabIndex = 52
        Me.lbl92.Text = "-至-"
        '
        'txtCodeE
        '
        Me.txtCodeE.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCodeE.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtCodeE.Location = New System.Drawing.Point(309, 43)
        Me.txtCodeE.Name = "txtCodeE"
        Me.txtCodeE.ReadOnly = True
        Me.txtCodeE.Size = New System.Drawing.Size(114, 27)
        Me.txtCodeE.TabIndex = 51
        Me.txtCodeE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCodeB
        '
        Me.txtCodeB.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCodeB.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtCodeB.Location = New System.Drawing.Point(151, 42)
        Me.txtCodeB.Name = "txtCodeB"
        Me.txtCodeB.ReadOnly = True
        Me.txtCodeB.Size = New System.Drawing.Size(114, 27)
        Me.txtCodeB.TabIndex = 50
        Me.txtCodeB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Gainsboro
        Me.Label6.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.Label6.Location = New System.Drawing.Point(66, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 19)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "統計代碼"
        '
        'pnl01
        '
        Me.pnl01.BackColor = System.Drawing.SystemColors.Control
        Me.pnl01.Controls.Add(Me.Label5)
        Me.pnl01.Controls.Add(Me.txtPrinter)
        Me.pnl01.Controls.Add(Me.cmdRight)
        Me.pnl01.Controls.Add(Me.cmdLeft)
        Me.pnl01.Controls.Add(Me.txtDateE)
        Me.pnl01.Controls.Add(Me.txtDateB)
        Me.pnl01.Controls.Add(Me.Label2)
        Me.pnl01.Controls.Add(Me.lbl1)
        Me.pnl01.Location = New System.Drawing.Point(2, 3)
        Me.pnl01.Name = "pnl01"
        Me.pnl01.Size = New System.Drawing.Size(1014, 78)
        Me.pnl01.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.Label5.Location = New System.Drawing.Point(743, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 19)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "指定印表機:"
        Me.Label5.Visible = False
        '
        'txtPrinter
        '
        Me.txtPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrinter.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtPrinter.Location = New System.Drawing.Point(847, 31)
        Me.txtPrinter.Name = "txtPrinter"
        Me.txtPrinter.Size = New System.Drawing.Size(114, 27)
        Me.txtPrinter.TabIndex = 51
        Me.txtPrinter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPrinter.Visible = False
        '
        'cmdRight
        '
        Me.cmdRight.Image = CType(resources.GetObject("cmdRight.Image"), System.Drawing.Image)
        Me.cmdRight.Location = New System.Drawing.Point(638, 24)
        Me.cmdRight.Name = "cmdRight"
        Me.cmdRight.Size = New System.Drawing.Size(38, 37)
        Me.cmdRight.TabIndex = 50
        Me.cmdRight.UseVisualStyleBackColor = True
        '
        'cmdLeft
        '
        Me.cmdLeft.Image = CType(resources.GetObject("cmdLeft.Image"), System.Drawing.Image)
        Me.cmdLeft.Location = New System.Drawing.Point(338, 21)
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.Size = New System.Drawing.Size(38, 37)
        Me.cmdLeft.TabIndex = 49
        Me.cmdLeft.UseVisualStyleBackColor = True
        '
        'txtDateE
        '
        Me.txtDateE.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtDateE.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtDateE.Location = New System.Drawing.Point(524, 31)
        Me.txtDateE.Name = "txtDateE"
        Me.txtDateE.ReadOnly = True
        Me.txtDateE.Size = New System.Drawing.Size(114, 27)
        Me.txtDateE.TabIndex = 48
        Me.txtDateE.Text = "105/3/8"
        Me.txtDateE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDateB
        '
        Me.txtDateB.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtDateB.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.txtDateB.Location = New System.Drawing.Point(377, 31)
        Me.txtDateB.Name = "txtDateB"
        Me.txtDateB.ReadOnly = True
        Me.txtDateB.Size = New System.Drawing.Size(114, 27)
        Me.txtDateB.TabIndex = 47
        Me.txtDateB.Text = "105/3/8"
        Me.txtDateB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.Label2.Location = New System.Drawing.Point(492, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 19)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "-至-"
        '
        'lbl1
        '
        Me.lbl1.Font = New System.Drawing.Font("新細明體", 12.5!)
        Me.lbl1.Location = New System.Drawing.Point(251, 33)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(81, 19)
        Me.lbl1.TabIndex = 45
        Me.lbl1.Text = "統計日期:"
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.ResizeFonts = False
        Me.C1SizerLight1.SetAutoResize(Me, True)
        '
        'fmAP309
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1016, 698)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "fmAP309"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fmMain"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        CType(Me.TabPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage.ResumeLayout(False)
        Me.pag1.ResumeLayout(False)
        Me.pag1.PerformLayout()
        CType(Me.fglist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag2.ResumeLayout(False)
        Me.pag2.PerformLayout()
        CType(Me.fgTblType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgTblShiftSum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgTBL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag3.ResumeLayout(False)
        CType(Me.fgTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.fgSItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag4.ResumeLayout(False)
        Me.pag4.PerformLayout()
        CType(Me.fgSumReturnCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag5.ResumeLayout(False)
        Me.pag5.PerformLayout()
        CType(Me.fg4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgMenuItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag6.ResumeLayout(False)
        Me.pag6.PerformLayout()
        CType(Me.C1FlexGridClassic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag7.ResumeLayout(False)
        CType(Me.fgTemp6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FlexGridClassic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag8.ResumeLayout(False)
        CType(Me.fgKPtype, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lbl91.ResumeLayout(False)
        Me.lbl91.PerformLayout()
        Me.pnl01.ResumeLayout(False)
        Me.pnl01.PerformLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
