Partial Class frmH0322MT
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        Me.lbl処理区分 = New System.Windows.Forms.Label()
        Me.pnlKey = New System.Windows.Forms.Panel()
        Me.txtBiko = New WelvolorTextBox.WelvolorTextBox()
        Me.txtKaiseiDummy = New System.Windows.Forms.TextBox()
        Me.txtH_Denp = New WelvolorTextBox.WelvolorTextBox()
        Me.lblH_Denp = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPanel = New System.Windows.Forms.Label()
        Me.cboTanto = New System.Windows.Forms.ComboBox()
        Me.cboSiire = New System.Windows.Forms.ComboBox()
        Me.cboTenpo = New System.Windows.Forms.ComboBox()
        Me.cboKUBUN = New System.Windows.Forms.ComboBox()
        Me.chkPrint = New System.Windows.Forms.CheckBox()
        Me.chkItaku = New System.Windows.Forms.CheckBox()
        Me.txtTanto = New WelvolorTextBox.WelvolorTextBox()
        Me.txtSiire = New WelvolorTextBox.WelvolorTextBox()
        Me.txtTenpo = New WelvolorTextBox.WelvolorTextBox()
        Me.lbl区分 = New System.Windows.Forms.Label()
        Me.lblSOUGAKU = New System.Windows.Forms.Label()
        Me.txtDenp = New WelvolorTextBox.WelvolorTextBox()
        Me.txtDDate = New WelvolorTextBox.WelvolorTextBox()
        Me.txtSDate = New WelvolorTextBox.WelvolorTextBox()
        Me.lblDenp = New System.Windows.Forms.Label()
        Me.lblDDate = New System.Windows.Forms.Label()
        Me.lblSDate = New System.Windows.Forms.Label()
        Me.lblBiko = New System.Windows.Forms.Label()
        Me.lblTantoNM = New System.Windows.Forms.Label()
        Me.lblSiireNM = New System.Windows.Forms.Label()
        Me.lblTenpoNM = New System.Windows.Forms.Label()
        Me.lblTantoCD = New System.Windows.Forms.Label()
        Me.lblSiireCD = New System.Windows.Forms.Label()
        Me.lblTenpoCD = New System.Windows.Forms.Label()
        Me.lblKOSU = New System.Windows.Forms.Label()
        Me.lblDKEI = New System.Windows.Forms.Label()
        Me.lblUKEI = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblTAX = New System.Windows.Forms.Label()
        Me.pnlTAIL = New System.Windows.Forms.Panel()
        Me.lbl全行Guid = New System.Windows.Forms.Label()
        Me.btn全取消 = New System.Windows.Forms.Button()
        Me.btn全解除 = New System.Windows.Forms.Button()
        Me.lblUNSOU = New System.Windows.Forms.Label()
        Me.txtUnsou = New WelvolorTextBox.WelvolorTextBox()
        Me.txtGoukei = New WelvolorTextBox.WelvolorTextBox()
        Me.lblTUkei = New System.Windows.Forms.Label()
        Me.lblTDkei = New System.Windows.Forms.Label()
        Me.lblTkosu = New System.Windows.Forms.Label()
        Me.txtTAX = New WelvolorTextBox.WelvolorTextBox()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.lblPrnTitle = New System.Windows.Forms.Label()
        Me.txtDummy = New System.Windows.Forms.TextBox()
        Me.mrsMeisai = New GrapeCity.Win.MultiRow.GcMultiRow()
        Me.Template_MT03221 = New Template_F0322MT()
        Me.lbl消費税２ = New System.Windows.Forms.Label()
        Me.lbl消費税１ = New System.Windows.Forms.Label()
        Me.lbl税率２ = New System.Windows.Forms.Label()
        Me.lbl税率１ = New System.Windows.Forms.Label()
        Me.lblTitle消費税２ = New System.Windows.Forms.Label()
        Me.lblTitle消費税１ = New System.Windows.Forms.Label()
        Me.pnlKey.SuspendLayout()
        Me.pnlTAIL.SuspendLayout()
        CType(Me.mrsMeisai, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 4
        Me.CntFP.TabStop = False
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 0
        Me.CntHP.TabStop = False
        '
        'lbl処理区分
        '
        Me.lbl処理区分.BackColor = System.Drawing.Color.LightGreen
        Me.lbl処理区分.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl処理区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl処理区分.Location = New System.Drawing.Point(4, 62)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(256, 28)
        Me.lbl処理区分.TabIndex = 0
        Me.lbl処理区分.Text = "処理区分"
        '
        'pnlKey
        '
        Me.pnlKey.BackColor = System.Drawing.SystemColors.Control
        Me.pnlKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlKey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlKey.Controls.Add(Me.txtBiko)
        Me.pnlKey.Controls.Add(Me.txtKaiseiDummy)
        Me.pnlKey.Controls.Add(Me.txtH_Denp)
        Me.pnlKey.Controls.Add(Me.lblH_Denp)
        Me.pnlKey.Controls.Add(Me.Label1)
        Me.pnlKey.Controls.Add(Me.lblPanel)
        Me.pnlKey.Controls.Add(Me.cboTanto)
        Me.pnlKey.Controls.Add(Me.cboSiire)
        Me.pnlKey.Controls.Add(Me.cboTenpo)
        Me.pnlKey.Controls.Add(Me.cboKUBUN)
        Me.pnlKey.Controls.Add(Me.chkPrint)
        Me.pnlKey.Controls.Add(Me.chkItaku)
        Me.pnlKey.Controls.Add(Me.txtTanto)
        Me.pnlKey.Controls.Add(Me.txtSiire)
        Me.pnlKey.Controls.Add(Me.txtTenpo)
        Me.pnlKey.Controls.Add(Me.lbl区分)
        Me.pnlKey.Controls.Add(Me.lblSOUGAKU)
        Me.pnlKey.Controls.Add(Me.txtDenp)
        Me.pnlKey.Controls.Add(Me.txtDDate)
        Me.pnlKey.Controls.Add(Me.txtSDate)
        Me.pnlKey.Controls.Add(Me.lblDenp)
        Me.pnlKey.Controls.Add(Me.lblDDate)
        Me.pnlKey.Controls.Add(Me.lblSDate)
        Me.pnlKey.Controls.Add(Me.lblBiko)
        Me.pnlKey.Controls.Add(Me.lblTantoNM)
        Me.pnlKey.Controls.Add(Me.lblSiireNM)
        Me.pnlKey.Controls.Add(Me.lblTenpoNM)
        Me.pnlKey.Controls.Add(Me.lblTantoCD)
        Me.pnlKey.Controls.Add(Me.lblSiireCD)
        Me.pnlKey.Controls.Add(Me.lblTenpoCD)
        Me.pnlKey.Enabled = False
        Me.pnlKey.Location = New System.Drawing.Point(0, 96)
        Me.pnlKey.Name = "pnlKey"
        Me.pnlKey.Size = New System.Drawing.Size(1012, 108)
        Me.pnlKey.TabIndex = 1
        Me.pnlKey.TabStop = True
        '
        'txtBiko
        '
        Me.txtBiko.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBiko.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBiko.Location = New System.Drawing.Point(288, 76)
        Me.txtBiko.MaxLength = 50
        Me.txtBiko.Name = "txtBiko"
        Me.txtBiko.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtBiko.WelvolorDecimal = 0
        Me.txtBiko.WelvolorDefault = ""
        Me.txtBiko.WelvolorErrValue = False
        Me.txtBiko.WelvolorExitCheck = True
        Me.txtBiko.WelvolorFormat = ""
        Me.txtBiko.WelvolorMaxByte = 50
        Me.txtBiko.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtBiko.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtBiko.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.All
        Me.txtBiko.WelvolorMsg = ""
        Me.txtBiko.WelvolorNextFocus = True
        Me.txtBiko.WelvolorOnlyChar = ""
        Me.txtBiko.WelvolorSelAll = True
        Me.txtBiko.Nnsﾏｲﾅｽ = False
        Me.txtBiko.Size = New System.Drawing.Size(412, 22)
        Me.txtBiko.TabIndex = 5
        Me.txtBiko.Tag = "7"
        Me.txtBiko.Text = "1234567890"
        '
        'txtKaiseiDummy
        '
        Me.txtKaiseiDummy.Location = New System.Drawing.Point(652, 76)
        Me.txtKaiseiDummy.Name = "txtKaiseiDummy"
        Me.txtKaiseiDummy.Size = New System.Drawing.Size(40, 19)
        Me.txtKaiseiDummy.TabIndex = 35
        Me.txtKaiseiDummy.TabStop = False
        '
        'txtH_Denp
        '
        Me.txtH_Denp.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtH_Denp.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtH_Denp.Location = New System.Drawing.Point(40, 76)
        Me.txtH_Denp.MaxLength = 8
        Me.txtH_Denp.Name = "txtH_Denp"
        Me.txtH_Denp.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtH_Denp.WelvolorDecimal = 0
        Me.txtH_Denp.WelvolorDefault = ""
        Me.txtH_Denp.WelvolorErrValue = False
        Me.txtH_Denp.WelvolorExitCheck = True
        Me.txtH_Denp.WelvolorFormat = ""
        Me.txtH_Denp.WelvolorMaxByte = 32767
        Me.txtH_Denp.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtH_Denp.WelvolorMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtH_Denp.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtH_Denp.WelvolorMsg = "伝票番号は １ ～ ９９９９９９９９ です"
        Me.txtH_Denp.WelvolorNextFocus = False
        Me.txtH_Denp.WelvolorOnlyChar = ""
        Me.txtH_Denp.WelvolorSelAll = True
        Me.txtH_Denp.Nnsﾏｲﾅｽ = False
        Me.txtH_Denp.Size = New System.Drawing.Size(124, 22)
        Me.txtH_Denp.TabIndex = 1
        Me.txtH_Denp.Tag = "10"
        Me.txtH_Denp.Text = "12345678"
        Me.txtH_Denp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblH_Denp
        '
        Me.lblH_Denp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblH_Denp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblH_Denp.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblH_Denp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblH_Denp.Location = New System.Drawing.Point(40, 56)
        Me.lblH_Denp.Name = "lblH_Denp"
        Me.lblH_Denp.Size = New System.Drawing.Size(124, 18)
        Me.lblH_Denp.TabIndex = 15
        Me.lblH_Denp.Text = "発注伝票番号:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(5, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = " 発注伝票 読出し"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPanel
        '
        Me.lblPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPanel.Location = New System.Drawing.Point(4, 32)
        Me.lblPanel.Name = "lblPanel"
        Me.lblPanel.Size = New System.Drawing.Size(164, 68)
        Me.lblPanel.TabIndex = 33
        '
        'cboTanto
        '
        Me.cboTanto.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTanto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTanto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTanto.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTanto.FormattingEnabled = True
        Me.cboTanto.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTanto.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTanto.Location = New System.Drawing.Point(360, 52)
        Me.cboTanto.MaxDropDownItems = 10
        Me.cboTanto.Name = "cboTanto"
        Me.cboTanto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTanto.Size = New System.Drawing.Size(20, 21)
        Me.cboTanto.TabIndex = 29
        Me.cboTanto.TabStop = False
        Me.cboTanto.Tag = "1"
        '
        'cboSiire
        '
        Me.cboSiire.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboSiire.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSiire.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboSiire.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboSiire.FormattingEnabled = True
        Me.cboSiire.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboSiire.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboSiire.Location = New System.Drawing.Point(360, 28)
        Me.cboSiire.MaxDropDownItems = 10
        Me.cboSiire.Name = "cboSiire"
        Me.cboSiire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSiire.Size = New System.Drawing.Size(20, 21)
        Me.cboSiire.TabIndex = 27
        Me.cboSiire.TabStop = False
        Me.cboSiire.Tag = "1"
        '
        'cboTenpo
        '
        Me.cboTenpo.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboTenpo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTenpo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTenpo.FormattingEnabled = True
        Me.cboTenpo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboTenpo.Items.AddRange(New Object() {" 01 仕入", " 02 返品", " 03 値引", " 04 現金仕入", " 05 現金返品"})
        Me.cboTenpo.Location = New System.Drawing.Point(360, 4)
        Me.cboTenpo.MaxDropDownItems = 10
        Me.cboTenpo.Name = "cboTenpo"
        Me.cboTenpo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTenpo.Size = New System.Drawing.Size(20, 21)
        Me.cboTenpo.TabIndex = 26
        Me.cboTenpo.TabStop = False
        Me.cboTenpo.Tag = "1"
        '
        'cboKUBUN
        '
        Me.cboKUBUN.AutoCompleteCustomSource.AddRange(New String() {"01(仕入)", "02(返品)", "03(値引)", "04(現金仕入)", "05(現金返品)"})
        Me.cboKUBUN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKUBUN.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboKUBUN.FormattingEnabled = True
        Me.cboKUBUN.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboKUBUN.Items.AddRange(New Object() {"01 仕入", "02 返品", "11 現金仕入", "12 現金返品"})
        Me.cboKUBUN.Location = New System.Drawing.Point(52, 4)
        Me.cboKUBUN.Name = "cboKUBUN"
        Me.cboKUBUN.Size = New System.Drawing.Size(116, 23)
        Me.cboKUBUN.TabIndex = 0
        Me.cboKUBUN.Tag = "1"
        '
        'chkPrint
        '
        Me.chkPrint.AutoSize = True
        Me.chkPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPrint.Location = New System.Drawing.Point(720, 4)
        Me.chkPrint.Name = "chkPrint"
        Me.chkPrint.Size = New System.Drawing.Size(86, 19)
        Me.chkPrint.TabIndex = 7
        Me.chkPrint.Tag = "3"
        Me.chkPrint.Text = "伝票印刷"
        Me.chkPrint.UseVisualStyleBackColor = True
        '
        'chkItaku
        '
        Me.chkItaku.AutoSize = True
        Me.chkItaku.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkItaku.Location = New System.Drawing.Point(604, 4)
        Me.chkItaku.Name = "chkItaku"
        Me.chkItaku.Size = New System.Drawing.Size(86, 19)
        Me.chkItaku.TabIndex = 6
        Me.chkItaku.Tag = "2"
        Me.chkItaku.Text = "委託仕入"
        Me.chkItaku.UseVisualStyleBackColor = True
        '
        'txtTanto
        '
        Me.txtTanto.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTanto.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTanto.Location = New System.Drawing.Point(288, 52)
        Me.txtTanto.MaxLength = 5
        Me.txtTanto.Name = "txtTanto"
        Me.txtTanto.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtTanto.WelvolorDecimal = 0
        Me.txtTanto.WelvolorDefault = "0"
        Me.txtTanto.WelvolorErrValue = False
        Me.txtTanto.WelvolorExitCheck = True
        Me.txtTanto.WelvolorFormat = ""
        Me.txtTanto.WelvolorMaxByte = 32767
        Me.txtTanto.WelvolorMaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtTanto.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTanto.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtTanto.WelvolorMsg = "入力の値が正しくありません"
        Me.txtTanto.WelvolorNextFocus = True
        Me.txtTanto.WelvolorOnlyChar = ""
        Me.txtTanto.WelvolorSelAll = True
        Me.txtTanto.Nnsﾏｲﾅｽ = False
        Me.txtTanto.Size = New System.Drawing.Size(72, 22)
        Me.txtTanto.TabIndex = 4
        Me.txtTanto.Tag = "6"
        Me.txtTanto.Text = "12345"
        Me.txtTanto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSiire
        '
        Me.txtSiire.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSiire.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSiire.Location = New System.Drawing.Point(288, 28)
        Me.txtSiire.MaxLength = 6
        Me.txtSiire.Name = "txtSiire"
        Me.txtSiire.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtSiire.WelvolorDecimal = 0
        Me.txtSiire.WelvolorDefault = "0"
        Me.txtSiire.WelvolorErrValue = False
        Me.txtSiire.WelvolorExitCheck = True
        Me.txtSiire.WelvolorFormat = ""
        Me.txtSiire.WelvolorMaxByte = 32767
        Me.txtSiire.WelvolorMaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.txtSiire.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtSiire.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtSiire.WelvolorMsg = "入力の値が正しくありません"
        Me.txtSiire.WelvolorNextFocus = True
        Me.txtSiire.WelvolorOnlyChar = ""
        Me.txtSiire.WelvolorSelAll = True
        Me.txtSiire.Nnsﾏｲﾅｽ = False
        Me.txtSiire.Size = New System.Drawing.Size(72, 22)
        Me.txtSiire.TabIndex = 3
        Me.txtSiire.Tag = "5"
        Me.txtSiire.Text = "123456"
        Me.txtSiire.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTenpo
        '
        Me.txtTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTenpo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTenpo.Location = New System.Drawing.Point(288, 4)
        Me.txtTenpo.MaxLength = 5
        Me.txtTenpo.Name = "txtTenpo"
        Me.txtTenpo.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtTenpo.WelvolorDecimal = 0
        Me.txtTenpo.WelvolorDefault = "0"
        Me.txtTenpo.WelvolorErrValue = False
        Me.txtTenpo.WelvolorExitCheck = True
        Me.txtTenpo.WelvolorFormat = ""
        Me.txtTenpo.WelvolorMaxByte = 32767
        Me.txtTenpo.WelvolorMaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtTenpo.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTenpo.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtTenpo.WelvolorMsg = "入力の値が正しくありません"
        Me.txtTenpo.WelvolorNextFocus = True
        Me.txtTenpo.WelvolorOnlyChar = ""
        Me.txtTenpo.WelvolorSelAll = True
        Me.txtTenpo.Nnsﾏｲﾅｽ = False
        Me.txtTenpo.Size = New System.Drawing.Size(72, 22)
        Me.txtTenpo.TabIndex = 2
        Me.txtTenpo.Tag = "4"
        Me.txtTenpo.Text = "12345"
        Me.txtTenpo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl区分
        '
        Me.lbl区分.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl区分.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl区分.Location = New System.Drawing.Point(4, 4)
        Me.lbl区分.Name = "lbl区分"
        Me.lbl区分.Size = New System.Drawing.Size(49, 22)
        Me.lbl区分.TabIndex = 13
        Me.lbl区分.Text = "区分:"
        Me.lbl区分.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSOUGAKU
        '
        Me.lblSOUGAKU.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSOUGAKU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSOUGAKU.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSOUGAKU.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSOUGAKU.Location = New System.Drawing.Point(700, 28)
        Me.lblSOUGAKU.Name = "lblSOUGAKU"
        Me.lblSOUGAKU.Size = New System.Drawing.Size(80, 20)
        Me.lblSOUGAKU.TabIndex = 32
        Me.lblSOUGAKU.Text = "123456"
        Me.lblSOUGAKU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSOUGAKU.Visible = False
        '
        'txtDenp
        '
        Me.txtDenp.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDenp.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDenp.Location = New System.Drawing.Point(900, 76)
        Me.txtDenp.MaxLength = 8
        Me.txtDenp.Name = "txtDenp"
        Me.txtDenp.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtDenp.WelvolorDecimal = 0
        Me.txtDenp.WelvolorDefault = ""
        Me.txtDenp.WelvolorErrValue = False
        Me.txtDenp.WelvolorExitCheck = True
        Me.txtDenp.WelvolorFormat = ""
        Me.txtDenp.WelvolorMaxByte = 32767
        Me.txtDenp.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtDenp.WelvolorMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtDenp.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtDenp.WelvolorMsg = "伝票番号は １ ～ ９９９９９９９９ です"
        Me.txtDenp.WelvolorNextFocus = False
        Me.txtDenp.WelvolorOnlyChar = ""
        Me.txtDenp.WelvolorSelAll = True
        Me.txtDenp.Nnsﾏｲﾅｽ = False
        Me.txtDenp.Size = New System.Drawing.Size(100, 22)
        Me.txtDenp.TabIndex = 10
        Me.txtDenp.Tag = "11"
        Me.txtDenp.Text = "12345678"
        Me.txtDenp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDDate
        '
        Me.txtDDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDDate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtDDate.Location = New System.Drawing.Point(900, 52)
        Me.txtDDate.MaxLength = 10
        Me.txtDDate.Name = "txtDDate"
        Me.txtDDate.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtDDate.WelvolorDecimal = 0
        Me.txtDDate.WelvolorDefault = ""
        Me.txtDDate.WelvolorErrValue = False
        Me.txtDDate.WelvolorExitCheck = True
        Me.txtDDate.WelvolorFormat = "0000/00/00"
        Me.txtDDate.WelvolorMaxByte = 32767
        Me.txtDDate.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtDDate.WelvolorMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtDDate.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.DateTime
        Me.txtDDate.WelvolorMsg = "入力の日付が正しくありません"
        Me.txtDDate.WelvolorNextFocus = True
        Me.txtDDate.WelvolorOnlyChar = ""
        Me.txtDDate.WelvolorSelAll = True
        Me.txtDDate.Nnsﾏｲﾅｽ = False
        Me.txtDDate.Size = New System.Drawing.Size(100, 22)
        Me.txtDDate.TabIndex = 9
        Me.txtDDate.Tag = "10"
        Me.txtDDate.Text = "9999/99/99"
        Me.txtDDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSDate
        '
        Me.txtSDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDate.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSDate.Location = New System.Drawing.Point(900, 28)
        Me.txtSDate.MaxLength = 10
        Me.txtSDate.Name = "txtSDate"
        Me.txtSDate.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtSDate.WelvolorDecimal = 0
        Me.txtSDate.WelvolorDefault = ""
        Me.txtSDate.WelvolorErrValue = False
        Me.txtSDate.WelvolorExitCheck = True
        Me.txtSDate.WelvolorFormat = "0000/00/00"
        Me.txtSDate.WelvolorMaxByte = 32767
        Me.txtSDate.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtSDate.WelvolorMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSDate.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.DateTime
        Me.txtSDate.WelvolorMsg = "入力の日付が正しくありません"
        Me.txtSDate.WelvolorNextFocus = False
        Me.txtSDate.WelvolorOnlyChar = ""
        Me.txtSDate.WelvolorSelAll = True
        Me.txtSDate.Nnsﾏｲﾅｽ = False
        Me.txtSDate.Size = New System.Drawing.Size(100, 22)
        Me.txtSDate.TabIndex = 8
        Me.txtSDate.Tag = "9"
        Me.txtSDate.Text = "9999/99/99"
        Me.txtSDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDenp
        '
        Me.lblDenp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDenp.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDenp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDenp.Location = New System.Drawing.Point(808, 76)
        Me.lblDenp.Name = "lblDenp"
        Me.lblDenp.Size = New System.Drawing.Size(92, 22)
        Me.lblDenp.TabIndex = 25
        Me.lblDenp.Text = "伝票番号 :"
        Me.lblDenp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDDate
        '
        Me.lblDDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDDate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDDate.Location = New System.Drawing.Point(808, 52)
        Me.lblDDate.Name = "lblDDate"
        Me.lblDDate.Size = New System.Drawing.Size(92, 22)
        Me.lblDDate.TabIndex = 24
        Me.lblDDate.Text = "伝票日付*:"
        Me.lblDDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSDate
        '
        Me.lblSDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSDate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSDate.Location = New System.Drawing.Point(808, 28)
        Me.lblSDate.Name = "lblSDate"
        Me.lblSDate.Size = New System.Drawing.Size(92, 22)
        Me.lblSDate.TabIndex = 23
        Me.lblSDate.Text = "処理日付*:"
        Me.lblSDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBiko
        '
        Me.lblBiko.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBiko.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBiko.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblBiko.Location = New System.Drawing.Point(176, 76)
        Me.lblBiko.Name = "lblBiko"
        Me.lblBiko.Size = New System.Drawing.Size(112, 22)
        Me.lblBiko.TabIndex = 19
        Me.lblBiko.Text = "備考 :"
        Me.lblBiko.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTantoNM
        '
        Me.lblTantoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTantoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTantoNM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTantoNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTantoNM.Location = New System.Drawing.Point(380, 52)
        Me.lblTantoNM.Name = "lblTantoNM"
        Me.lblTantoNM.Size = New System.Drawing.Size(184, 21)
        Me.lblTantoNM.TabIndex = 34
        Me.lblTantoNM.Text = "123456789A123456789B"
        Me.lblTantoNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSiireNM
        '
        Me.lblSiireNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSiireNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSiireNM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSiireNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSiireNM.Location = New System.Drawing.Point(380, 28)
        Me.lblSiireNM.Name = "lblSiireNM"
        Me.lblSiireNM.Size = New System.Drawing.Size(316, 21)
        Me.lblSiireNM.TabIndex = 31
        Me.lblSiireNM.Text = "123456789A123456789B123456789C123456789D"
        Me.lblSiireNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTenpoNM
        '
        Me.lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTenpoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoNM.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoNM.Location = New System.Drawing.Point(380, 4)
        Me.lblTenpoNM.Name = "lblTenpoNM"
        Me.lblTenpoNM.Size = New System.Drawing.Size(184, 21)
        Me.lblTenpoNM.TabIndex = 30
        Me.lblTenpoNM.Text = "123456789A123456789B"
        Me.lblTenpoNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTantoCD
        '
        Me.lblTantoCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTantoCD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTantoCD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTantoCD.Location = New System.Drawing.Point(176, 52)
        Me.lblTantoCD.Name = "lblTantoCD"
        Me.lblTantoCD.Size = New System.Drawing.Size(112, 22)
        Me.lblTantoCD.TabIndex = 20
        Me.lblTantoCD.Text = "担当者ｺｰﾄﾞ*:"
        Me.lblTantoCD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSiireCD
        '
        Me.lblSiireCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSiireCD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSiireCD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSiireCD.Location = New System.Drawing.Point(176, 28)
        Me.lblSiireCD.Name = "lblSiireCD"
        Me.lblSiireCD.Size = New System.Drawing.Size(112, 22)
        Me.lblSiireCD.TabIndex = 17
        Me.lblSiireCD.Text = "仕入先ｺｰﾄﾞ*:"
        Me.lblSiireCD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTenpoCD
        '
        Me.lblTenpoCD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoCD.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoCD.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpoCD.Location = New System.Drawing.Point(176, 4)
        Me.lblTenpoCD.Name = "lblTenpoCD"
        Me.lblTenpoCD.Size = New System.Drawing.Size(112, 22)
        Me.lblTenpoCD.TabIndex = 16
        Me.lblTenpoCD.Text = "店舗ｺｰﾄﾞ*:"
        Me.lblTenpoCD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKOSU
        '
        Me.lblKOSU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKOSU.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKOSU.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblKOSU.Location = New System.Drawing.Point(236, 4)
        Me.lblKOSU.Name = "lblKOSU"
        Me.lblKOSU.Size = New System.Drawing.Size(100, 22)
        Me.lblKOSU.TabIndex = 9
        Me.lblKOSU.Text = "数量計"
        Me.lblKOSU.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDKEI
        '
        Me.lblDKEI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDKEI.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDKEI.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDKEI.Location = New System.Drawing.Point(528, 4)
        Me.lblDKEI.Name = "lblDKEI"
        Me.lblDKEI.Size = New System.Drawing.Size(100, 22)
        Me.lblDKEI.TabIndex = 10
        Me.lblDKEI.Text = "原価計"
        Me.lblDKEI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUKEI
        '
        Me.lblUKEI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUKEI.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUKEI.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblUKEI.Location = New System.Drawing.Point(760, 4)
        Me.lblUKEI.Name = "lblUKEI"
        Me.lblUKEI.Size = New System.Drawing.Size(100, 22)
        Me.lblUKEI.TabIndex = 13
        Me.lblUKEI.Text = "売価計"
        Me.lblUKEI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotal
        '
        Me.lblTotal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotal.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTotal.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotal.Location = New System.Drawing.Point(528, 52)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(100, 22)
        Me.lblTotal.TabIndex = 12
        Me.lblTotal.Text = "伝票合計"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTAX
        '
        Me.lblTAX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTAX.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTAX.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTAX.Location = New System.Drawing.Point(528, 28)
        Me.lblTAX.Name = "lblTAX"
        Me.lblTAX.Size = New System.Drawing.Size(100, 22)
        Me.lblTAX.TabIndex = 11
        Me.lblTAX.Text = "消費税(外)"
        Me.lblTAX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlTAIL
        '
        Me.pnlTAIL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTAIL.Controls.Add(Me.lbl消費税２)
        Me.pnlTAIL.Controls.Add(Me.lbl消費税１)
        Me.pnlTAIL.Controls.Add(Me.lbl税率２)
        Me.pnlTAIL.Controls.Add(Me.lbl税率１)
        Me.pnlTAIL.Controls.Add(Me.lbl全行Guid)
        Me.pnlTAIL.Controls.Add(Me.btn全取消)
        Me.pnlTAIL.Controls.Add(Me.btn全解除)
        Me.pnlTAIL.Controls.Add(Me.lblUNSOU)
        Me.pnlTAIL.Controls.Add(Me.txtUnsou)
        Me.pnlTAIL.Controls.Add(Me.txtGoukei)
        Me.pnlTAIL.Controls.Add(Me.lblTUkei)
        Me.pnlTAIL.Controls.Add(Me.lblTDkei)
        Me.pnlTAIL.Controls.Add(Me.lblTkosu)
        Me.pnlTAIL.Controls.Add(Me.lblTAX)
        Me.pnlTAIL.Controls.Add(Me.lblTotal)
        Me.pnlTAIL.Controls.Add(Me.lblKOSU)
        Me.pnlTAIL.Controls.Add(Me.txtTAX)
        Me.pnlTAIL.Controls.Add(Me.lblDKEI)
        Me.pnlTAIL.Controls.Add(Me.lblUKEI)
        Me.pnlTAIL.Controls.Add(Me.lblTitle消費税２)
        Me.pnlTAIL.Controls.Add(Me.lblTitle消費税１)
        Me.pnlTAIL.Location = New System.Drawing.Point(0, 532)
        Me.pnlTAIL.Name = "pnlTAIL"
        Me.pnlTAIL.Size = New System.Drawing.Size(1012, 80)
        Me.pnlTAIL.TabIndex = 3
        '
        'lbl全行Guid
        '
        Me.lbl全行Guid.AutoSize = True
        Me.lbl全行Guid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl全行Guid.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl全行Guid.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl全行Guid.Location = New System.Drawing.Point(360, 34)
        Me.lbl全行Guid.Name = "lbl全行Guid"
        Me.lbl全行Guid.Size = New System.Drawing.Size(79, 12)
        Me.lbl全行Guid.TabIndex = 779
        Me.lbl全行Guid.Text = "表の全ての行を"
        '
        'btn全取消
        '
        Me.btn全取消.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btn全取消.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn全取消.ForeColor = System.Drawing.Color.Red
        Me.btn全取消.Location = New System.Drawing.Point(408, 46)
        Me.btn全取消.Name = "btn全取消"
        Me.btn全取消.Size = New System.Drawing.Size(64, 28)
        Me.btn全取消.TabIndex = 778
        Me.btn全取消.TabStop = False
        Me.btn全取消.Text = "全 取消"
        Me.btn全取消.UseVisualStyleBackColor = False
        '
        'btn全解除
        '
        Me.btn全解除.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btn全解除.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn全解除.ForeColor = System.Drawing.Color.Green
        Me.btn全解除.Location = New System.Drawing.Point(336, 46)
        Me.btn全解除.Name = "btn全解除"
        Me.btn全解除.Size = New System.Drawing.Size(64, 28)
        Me.btn全解除.TabIndex = 777
        Me.btn全解除.TabStop = False
        Me.btn全解除.Text = "全 解除"
        Me.btn全解除.UseVisualStyleBackColor = False
        '
        'lblUNSOU
        '
        Me.lblUNSOU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUNSOU.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUNSOU.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblUNSOU.Location = New System.Drawing.Point(84, 52)
        Me.lblUNSOU.Name = "lblUNSOU"
        Me.lblUNSOU.Size = New System.Drawing.Size(60, 22)
        Me.lblUNSOU.TabIndex = 15
        Me.lblUNSOU.Text = "運送費"
        Me.lblUNSOU.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUnsou
        '
        Me.txtUnsou.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUnsou.Location = New System.Drawing.Point(144, 52)
        Me.txtUnsou.MaxLength = 7
        Me.txtUnsou.Name = "txtUnsou"
        Me.txtUnsou.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtUnsou.WelvolorDecimal = 0
        Me.txtUnsou.WelvolorDefault = "0"
        Me.txtUnsou.WelvolorErrValue = False
        Me.txtUnsou.WelvolorExitCheck = True
        Me.txtUnsou.WelvolorFormat = "###,###,##0"
        Me.txtUnsou.WelvolorMaxByte = 32767
        Me.txtUnsou.WelvolorMaxValue = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.txtUnsou.WelvolorMinValue = New Decimal(New Integer() {9999999, 0, 0, -2147483648})
        Me.txtUnsou.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtUnsou.WelvolorMsg = ""
        Me.txtUnsou.WelvolorNextFocus = True
        Me.txtUnsou.WelvolorOnlyChar = ""
        Me.txtUnsou.WelvolorSelAll = True
        Me.txtUnsou.Nnsﾏｲﾅｽ = False
        Me.txtUnsou.Size = New System.Drawing.Size(120, 22)
        Me.txtUnsou.TabIndex = 0
        Me.txtUnsou.Text = "9999,999,999"
        Me.txtUnsou.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGoukei
        '
        Me.txtGoukei.BackColor = System.Drawing.Color.White
        Me.txtGoukei.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGoukei.Location = New System.Drawing.Point(628, 52)
        Me.txtGoukei.MaxLength = 9
        Me.txtGoukei.Name = "txtGoukei"
        Me.txtGoukei.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtGoukei.WelvolorDecimal = 0
        Me.txtGoukei.WelvolorDefault = "0"
        Me.txtGoukei.WelvolorErrValue = False
        Me.txtGoukei.WelvolorExitCheck = True
        Me.txtGoukei.WelvolorFormat = "###,###,##0"
        Me.txtGoukei.WelvolorMaxByte = 32767
        Me.txtGoukei.WelvolorMaxValue = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtGoukei.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtGoukei.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtGoukei.WelvolorMsg = ""
        Me.txtGoukei.WelvolorNextFocus = False
        Me.txtGoukei.WelvolorOnlyChar = ""
        Me.txtGoukei.WelvolorSelAll = True
        Me.txtGoukei.Nnsﾏｲﾅｽ = True
        Me.txtGoukei.ReadOnly = True
        Me.txtGoukei.Size = New System.Drawing.Size(120, 22)
        Me.txtGoukei.TabIndex = 3
        Me.txtGoukei.Text = "9999,999,999"
        Me.txtGoukei.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTUkei
        '
        Me.lblTUkei.BackColor = System.Drawing.Color.White
        Me.lblTUkei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTUkei.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTUkei.Location = New System.Drawing.Point(860, 4)
        Me.lblTUkei.Name = "lblTUkei"
        Me.lblTUkei.Size = New System.Drawing.Size(120, 22)
        Me.lblTUkei.TabIndex = 6
        Me.lblTUkei.Text = "123,456,789"
        Me.lblTUkei.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTDkei
        '
        Me.lblTDkei.BackColor = System.Drawing.Color.White
        Me.lblTDkei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTDkei.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDkei.Location = New System.Drawing.Point(628, 4)
        Me.lblTDkei.Name = "lblTDkei"
        Me.lblTDkei.Size = New System.Drawing.Size(120, 22)
        Me.lblTDkei.TabIndex = 5
        Me.lblTDkei.Text = "123,456,789"
        Me.lblTDkei.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTkosu
        '
        Me.lblTkosu.BackColor = System.Drawing.Color.White
        Me.lblTkosu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTkosu.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTkosu.Location = New System.Drawing.Point(336, 4)
        Me.lblTkosu.Name = "lblTkosu"
        Me.lblTkosu.Size = New System.Drawing.Size(120, 22)
        Me.lblTkosu.TabIndex = 4
        Me.lblTkosu.Text = "123,456,789"
        Me.lblTkosu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTAX
        '
        Me.txtTAX.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTAX.Location = New System.Drawing.Point(628, 28)
        Me.txtTAX.Name = "txtTAX"
        Me.txtTAX.WelvolorCharMode = WelvolorTextBox.WelvolorTextBox.CHAR_MODE.All
        Me.txtTAX.WelvolorDecimal = 0
        Me.txtTAX.WelvolorDefault = ""
        Me.txtTAX.WelvolorErrValue = False
        Me.txtTAX.WelvolorExitCheck = True
        Me.txtTAX.WelvolorFormat = "###,###,##0"
        Me.txtTAX.WelvolorMaxByte = 32767
        Me.txtTAX.WelvolorMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txtTAX.WelvolorMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTAX.WelvolorMode = WelvolorTextBox.WelvolorTextBox.USE_MODE.NumOnly
        Me.txtTAX.WelvolorMsg = ""
        Me.txtTAX.WelvolorNextFocus = True
        Me.txtTAX.WelvolorOnlyChar = ""
        Me.txtTAX.WelvolorSelAll = True
        Me.txtTAX.Nnsﾏｲﾅｽ = False
        Me.txtTAX.Size = New System.Drawing.Size(120, 22)
        Me.txtTAX.TabIndex = 2
        Me.txtTAX.TabStop = False
        Me.txtTAX.Text = "9999,999,999"
        Me.txtTAX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPrinter
        '
        Me.lblPrinter.BackColor = System.Drawing.Color.LightGreen
        Me.lblPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrinter.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(68, 44)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(192, 16)
        Me.lblPrinter.TabIndex = 2
        Me.lblPrinter.Text = "NowPrinterName"
        '
        'lblPrnTitle
        '
        Me.lblPrnTitle.BackColor = System.Drawing.Color.LightGreen
        Me.lblPrnTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrnTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrnTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrnTitle.Location = New System.Drawing.Point(8, 44)
        Me.lblPrnTitle.Name = "lblPrnTitle"
        Me.lblPrnTitle.Size = New System.Drawing.Size(68, 16)
        Me.lblPrnTitle.TabIndex = 1
        Me.lblPrnTitle.Text = "ﾌﾟﾘﾝﾀｰ:"
        '
        'txtDummy
        '
        Me.txtDummy.Location = New System.Drawing.Point(12, 347)
        Me.txtDummy.Name = "txtDummy"
        Me.txtDummy.Size = New System.Drawing.Size(32, 19)
        Me.txtDummy.TabIndex = 55
        Me.txtDummy.TabStop = False
        '
        'mrsMeisai
        '
        Me.mrsMeisai.AllowUserToAddRows = False
        Me.mrsMeisai.AllowUserToDeleteRows = False
        Me.mrsMeisai.AllowUserToResize = False
        Me.mrsMeisai.AllowUserToZoom = False
        Me.mrsMeisai.EditMode = GrapeCity.Win.MultiRow.EditMode.EditOnKeystrokeOrShortcutKey
        Me.mrsMeisai.Location = New System.Drawing.Point(0, 204)
        Me.mrsMeisai.Name = "mrsMeisai"
        Me.mrsMeisai.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mrsMeisai.Size = New System.Drawing.Size(1012, 328)
        Me.mrsMeisai.TabIndex = 56
        Me.mrsMeisai.Template = Me.Template_MT03221
        Me.mrsMeisai.Text = "GcMultiRow1"
        '
        'lbl消費税２
        '
        Me.lbl消費税２.BackColor = System.Drawing.Color.White
        Me.lbl消費税２.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl消費税２.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl消費税２.Location = New System.Drawing.Point(860, 52)
        Me.lbl消費税２.Name = "lbl消費税２"
        Me.lbl消費税２.Size = New System.Drawing.Size(84, 20)
        Me.lbl消費税２.TabIndex = 785
        Me.lbl消費税２.Text = "1,456,789"
        Me.lbl消費税２.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl消費税２.Visible = False
        '
        'lbl消費税１
        '
        Me.lbl消費税１.BackColor = System.Drawing.Color.White
        Me.lbl消費税１.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl消費税１.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl消費税１.Location = New System.Drawing.Point(860, 32)
        Me.lbl消費税１.Name = "lbl消費税１"
        Me.lbl消費税１.Size = New System.Drawing.Size(84, 20)
        Me.lbl消費税１.TabIndex = 784
        Me.lbl消費税１.Text = "1,456,789"
        Me.lbl消費税１.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl消費税１.Visible = False
        '
        'lbl税率２
        '
        Me.lbl税率２.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl税率２.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl税率２.Location = New System.Drawing.Point(828, 52)
        Me.lbl税率２.Name = "lbl税率２"
        Me.lbl税率２.Size = New System.Drawing.Size(32, 20)
        Me.lbl税率２.TabIndex = 783
        Me.lbl税率２.Text = "8%"
        Me.lbl税率２.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl税率２.Visible = False
        '
        'lbl税率１
        '
        Me.lbl税率１.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl税率１.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl税率１.Location = New System.Drawing.Point(828, 32)
        Me.lbl税率１.Name = "lbl税率１"
        Me.lbl税率１.Size = New System.Drawing.Size(32, 20)
        Me.lbl税率１.TabIndex = 782
        Me.lbl税率１.Text = "10%"
        Me.lbl税率１.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl税率１.Visible = False
        '
        'lblTitle消費税２
        '
        Me.lblTitle消費税２.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle消費税２.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTitle消費税２.Location = New System.Drawing.Point(748, 52)
        Me.lblTitle消費税２.Name = "lblTitle消費税２"
        Me.lblTitle消費税２.Size = New System.Drawing.Size(80, 20)
        Me.lblTitle消費税２.TabIndex = 781
        Me.lblTitle消費税２.Text = "消費税（外）"
        Me.lblTitle消費税２.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTitle消費税２.Visible = False
        '
        'lblTitle消費税１
        '
        Me.lblTitle消費税１.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle消費税１.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTitle消費税１.Location = New System.Drawing.Point(748, 32)
        Me.lblTitle消費税１.Name = "lblTitle消費税１"
        Me.lblTitle消費税１.Size = New System.Drawing.Size(80, 20)
        Me.lblTitle消費税１.TabIndex = 780
        Me.lblTitle消費税１.Text = "消費税（外）"
        Me.lblTitle消費税１.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTitle消費税１.Visible = False
        '
        'frmH0322MT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.mrsMeisai)
        Me.Controls.Add(Me.lblPrinter)
        Me.Controls.Add(Me.lblPrnTitle)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.pnlKey)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.pnlTAIL)
        Me.Controls.Add(Me.txtDummy)
        Me.KeyPreview = True
        Me.Name = "frmH0322MT"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "F0322MT仕入伝票入力"
        Me.pnlKey.ResumeLayout(False)
        Me.pnlKey.PerformLayout()
        Me.pnlTAIL.ResumeLayout(False)
        Me.pnlTAIL.PerformLayout()
        CType(Me.mrsMeisai, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
