<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchGuestForChargeToRoom
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.pnlNumberKeyPad = New System.Windows.Forms.Panel
        Me.xcmdNine = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdEight = New MyXPButton.MyXPButton
        Me.xcmdKeyPadBack = New MyXPButton.MyXPButton
        Me.xcmdThree = New MyXPButton.MyXPButton
        Me.xcmdSix = New MyXPButton.MyXPButton
        Me.xcmdFive = New MyXPButton.MyXPButton
        Me.xcmdTwo = New MyXPButton.MyXPButton
        Me.xcmdKeyPadClear = New MyXPButton.MyXPButton
        Me.xcmdFour = New MyXPButton.MyXPButton
        Me.xcmdSeven = New MyXPButton.MyXPButton
        Me.xcmdOne = New MyXPButton.MyXPButton
        Me.xcmdZero = New MyXPButton.MyXPButton
        Me.xcmdKeyPadOK = New MyXPButton.MyXPButton
        Me.xcmdPoint = New MyXPButton.MyXPButton
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.xcmdClose = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lvwSearchResult = New System.Windows.Forms.ListView
        Me.chdNo = New System.Windows.Forms.ColumnHeader
        Me.chdRoomNo = New System.Windows.Forms.ColumnHeader
        Me.chdFirstName = New System.Windows.Forms.ColumnHeader
        Me.chdLastName = New System.Windows.Forms.ColumnHeader
        Me.chdTitle = New System.Windows.Forms.ColumnHeader
        Me.chdGuestNo = New System.Windows.Forms.ColumnHeader
        Me.chdPax = New System.Windows.Forms.ColumnHeader
        Me.chdArrive = New System.Windows.Forms.ColumnHeader
        Me.chdDeparture = New System.Windows.Forms.ColumnHeader
        Me.chdVIP = New System.Windows.Forms.ColumnHeader
        Me.grbSearchOption = New System.Windows.Forms.GroupBox
        Me.optGuestName = New System.Windows.Forms.RadioButton
        Me.optArrivalDate = New System.Windows.Forms.RadioButton
        Me.optDepartureDate = New System.Windows.Forms.RadioButton
        Me.optRoomNumber = New System.Windows.Forms.RadioButton
        Me.xcmdSearch = New MyXPButton.MyXPButton
        Me.dtpSearch = New System.Windows.Forms.DateTimePicker
        Me.txtRemark = New System.Windows.Forms.TextBox
        Me.lblRemark = New System.Windows.Forms.Label
        Me.xcmdSelectGuest = New MyXPButton.MyXPButton
        Me.picGuestPicture = New System.Windows.Forms.PictureBox
        Me.picSignature = New System.Windows.Forms.PictureBox
        Me.grbPicture = New System.Windows.Forms.GroupBox
        Me.grbSignature = New System.Windows.Forms.GroupBox
        Me.pnlNumberKeyPad.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.grbSearchOption.SuspendLayout()
        CType(Me.picGuestPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSignature, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbPicture.SuspendLayout()
        Me.grbSignature.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNumberKeyPad
        '
        Me.pnlNumberKeyPad.BackColor = System.Drawing.Color.Lavender
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdNine)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdCancel)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdEight)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadBack)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdThree)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdSix)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdFive)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdTwo)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadClear)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdFour)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdSeven)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdOne)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdZero)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdKeyPadOK)
        Me.pnlNumberKeyPad.Controls.Add(Me.xcmdPoint)
        Me.pnlNumberKeyPad.Location = New System.Drawing.Point(466, 104)
        Me.pnlNumberKeyPad.Name = "pnlNumberKeyPad"
        Me.pnlNumberKeyPad.Size = New System.Drawing.Size(240, 240)
        Me.pnlNumberKeyPad.TabIndex = 3
        Me.pnlNumberKeyPad.Visible = False
        '
        'xcmdNine
        '
        Me.xcmdNine.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdNine.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdNine.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdNine.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdNine.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdNine.Location = New System.Drawing.Point(120, 8)
        Me.xcmdNine.Name = "xcmdNine"
        Me.xcmdNine.Size = New System.Drawing.Size(56, 56)
        Me.xcmdNine.TabIndex = 9
        Me.xcmdNine.Text = "9"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(176, 8)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(56, 56)
        Me.xcmdCancel.TabIndex = 15
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'xcmdEight
        '
        Me.xcmdEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEight.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEight.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdEight.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdEight.Location = New System.Drawing.Point(64, 8)
        Me.xcmdEight.Name = "xcmdEight"
        Me.xcmdEight.Size = New System.Drawing.Size(56, 56)
        Me.xcmdEight.TabIndex = 8
        Me.xcmdEight.Text = "8"
        '
        'xcmdKeyPadBack
        '
        Me.xcmdKeyPadBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadBack.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdKeyPadBack.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadBack.Location = New System.Drawing.Point(176, 120)
        Me.xcmdKeyPadBack.Name = "xcmdKeyPadBack"
        Me.xcmdKeyPadBack.Size = New System.Drawing.Size(56, 56)
        Me.xcmdKeyPadBack.TabIndex = 12
        Me.xcmdKeyPadBack.Text = "<<"
        '
        'xcmdThree
        '
        Me.xcmdThree.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdThree.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdThree.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdThree.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdThree.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdThree.Location = New System.Drawing.Point(120, 120)
        Me.xcmdThree.Name = "xcmdThree"
        Me.xcmdThree.Size = New System.Drawing.Size(56, 56)
        Me.xcmdThree.TabIndex = 3
        Me.xcmdThree.Text = "3"
        '
        'xcmdSix
        '
        Me.xcmdSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSix.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSix.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSix.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSix.Location = New System.Drawing.Point(120, 64)
        Me.xcmdSix.Name = "xcmdSix"
        Me.xcmdSix.Size = New System.Drawing.Size(56, 56)
        Me.xcmdSix.TabIndex = 6
        Me.xcmdSix.Text = "6"
        '
        'xcmdFive
        '
        Me.xcmdFive.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFive.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFive.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFive.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdFive.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdFive.Location = New System.Drawing.Point(64, 64)
        Me.xcmdFive.Name = "xcmdFive"
        Me.xcmdFive.Size = New System.Drawing.Size(56, 56)
        Me.xcmdFive.TabIndex = 5
        Me.xcmdFive.Text = "5"
        '
        'xcmdTwo
        '
        Me.xcmdTwo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdTwo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdTwo.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdTwo.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdTwo.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdTwo.Location = New System.Drawing.Point(64, 120)
        Me.xcmdTwo.Name = "xcmdTwo"
        Me.xcmdTwo.Size = New System.Drawing.Size(56, 56)
        Me.xcmdTwo.TabIndex = 2
        Me.xcmdTwo.Text = "2"
        '
        'xcmdKeyPadClear
        '
        Me.xcmdKeyPadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadClear.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdKeyPadClear.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadClear.Location = New System.Drawing.Point(176, 64)
        Me.xcmdKeyPadClear.Name = "xcmdKeyPadClear"
        Me.xcmdKeyPadClear.Size = New System.Drawing.Size(56, 56)
        Me.xcmdKeyPadClear.TabIndex = 13
        Me.xcmdKeyPadClear.Text = "C"
        '
        'xcmdFour
        '
        Me.xcmdFour.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFour.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFour.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFour.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdFour.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdFour.Location = New System.Drawing.Point(8, 64)
        Me.xcmdFour.Name = "xcmdFour"
        Me.xcmdFour.Size = New System.Drawing.Size(56, 56)
        Me.xcmdFour.TabIndex = 4
        Me.xcmdFour.Text = "4"
        '
        'xcmdSeven
        '
        Me.xcmdSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSeven.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSeven.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSeven.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSeven.Location = New System.Drawing.Point(8, 8)
        Me.xcmdSeven.Name = "xcmdSeven"
        Me.xcmdSeven.Size = New System.Drawing.Size(56, 56)
        Me.xcmdSeven.TabIndex = 7
        Me.xcmdSeven.Text = "7"
        '
        'xcmdOne
        '
        Me.xcmdOne.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOne.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOne.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOne.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdOne.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdOne.Location = New System.Drawing.Point(8, 120)
        Me.xcmdOne.Name = "xcmdOne"
        Me.xcmdOne.Size = New System.Drawing.Size(56, 56)
        Me.xcmdOne.TabIndex = 1
        Me.xcmdOne.Text = "1"
        '
        'xcmdZero
        '
        Me.xcmdZero.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdZero.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdZero.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdZero.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdZero.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdZero.Location = New System.Drawing.Point(8, 176)
        Me.xcmdZero.Name = "xcmdZero"
        Me.xcmdZero.Size = New System.Drawing.Size(56, 56)
        Me.xcmdZero.TabIndex = 0
        Me.xcmdZero.Text = "0"
        '
        'xcmdKeyPadOK
        '
        Me.xcmdKeyPadOK.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeyPadOK.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeyPadOK.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdKeyPadOK.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeyPadOK.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdKeyPadOK.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdKeyPadOK.Location = New System.Drawing.Point(120, 176)
        Me.xcmdKeyPadOK.Name = "xcmdKeyPadOK"
        Me.xcmdKeyPadOK.Size = New System.Drawing.Size(112, 56)
        Me.xcmdKeyPadOK.TabIndex = 11
        Me.xcmdKeyPadOK.Text = "Ok"
        '
        'xcmdPoint
        '
        Me.xcmdPoint.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdPoint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdPoint.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdPoint.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdPoint.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdPoint.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdPoint.Location = New System.Drawing.Point(64, 176)
        Me.xcmdPoint.Name = "xcmdPoint"
        Me.xcmdPoint.Size = New System.Drawing.Size(56, 56)
        Me.xcmdPoint.TabIndex = 10
        Me.xcmdPoint.Text = "."
        '
        'txtSearch
        '
        Me.txtSearch.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(19, 85)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(192, 26)
        Me.txtSearch.TabIndex = 11
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.xcmdClose)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(941, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.System
        Me.pnlHeader.TabIndex = 2
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdClose
        '
        Me.xcmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdClose.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdClose.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdClose.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdClose.Location = New System.Drawing.Point(774, 9)
        Me.xcmdClose.Name = "xcmdClose"
        Me.xcmdClose.Size = New System.Drawing.Size(139, 38)
        Me.xcmdClose.TabIndex = 0
        Me.xcmdClose.Text = "Close"
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(12, 9)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(147, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Search Guest "
        '
        'lvwSearchResult
        '
        Me.lvwSearchResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdRoomNo, Me.chdFirstName, Me.chdLastName, Me.chdTitle, Me.chdGuestNo, Me.chdPax, Me.chdArrive, Me.chdDeparture, Me.chdVIP})
        Me.lvwSearchResult.FullRowSelect = True
        Me.lvwSearchResult.GridLines = True
        Me.lvwSearchResult.Location = New System.Drawing.Point(8, 133)
        Me.lvwSearchResult.Name = "lvwSearchResult"
        Me.lvwSearchResult.Size = New System.Drawing.Size(714, 222)
        Me.lvwSearchResult.TabIndex = 19
        Me.lvwSearchResult.UseCompatibleStateImageBehavior = False
        Me.lvwSearchResult.View = System.Windows.Forms.View.Details
        '
        'chdNo
        '
        Me.chdNo.Text = ""
        Me.chdNo.Width = 26
        '
        'chdRoomNo
        '
        Me.chdRoomNo.Text = "Room"
        Me.chdRoomNo.Width = 72
        '
        'chdFirstName
        '
        Me.chdFirstName.Text = "First"
        Me.chdFirstName.Width = 95
        '
        'chdLastName
        '
        Me.chdLastName.Text = "Last"
        Me.chdLastName.Width = 95
        '
        'chdTitle
        '
        Me.chdTitle.Text = "Title"
        Me.chdTitle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdTitle.Width = 65
        '
        'chdGuestNo
        '
        Me.chdGuestNo.Text = "Guest#"
        Me.chdGuestNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chdPax
        '
        Me.chdPax.Text = "Pax"
        Me.chdPax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chdArrive
        '
        Me.chdArrive.Text = "Arrive"
        Me.chdArrive.Width = 80
        '
        'chdDeparture
        '
        Me.chdDeparture.Text = "Departure"
        Me.chdDeparture.Width = 80
        '
        'chdVIP
        '
        Me.chdVIP.Text = "VIP"
        Me.chdVIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdVIP.Width = 40
        '
        'grbSearchOption
        '
        Me.grbSearchOption.Controls.Add(Me.optGuestName)
        Me.grbSearchOption.Controls.Add(Me.optArrivalDate)
        Me.grbSearchOption.Controls.Add(Me.optDepartureDate)
        Me.grbSearchOption.Controls.Add(Me.optRoomNumber)
        Me.grbSearchOption.Location = New System.Drawing.Point(346, 62)
        Me.grbSearchOption.Name = "grbSearchOption"
        Me.grbSearchOption.Size = New System.Drawing.Size(315, 67)
        Me.grbSearchOption.TabIndex = 20
        Me.grbSearchOption.TabStop = False
        '
        'optGuestName
        '
        Me.optGuestName.AutoSize = True
        Me.optGuestName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optGuestName.Location = New System.Drawing.Point(169, 18)
        Me.optGuestName.Name = "optGuestName"
        Me.optGuestName.Size = New System.Drawing.Size(102, 20)
        Me.optGuestName.TabIndex = 3
        Me.optGuestName.TabStop = True
        Me.optGuestName.Text = "Guest Name"
        Me.optGuestName.UseVisualStyleBackColor = True
        '
        'optArrivalDate
        '
        Me.optArrivalDate.AutoSize = True
        Me.optArrivalDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optArrivalDate.Location = New System.Drawing.Point(12, 39)
        Me.optArrivalDate.Name = "optArrivalDate"
        Me.optArrivalDate.Size = New System.Drawing.Size(105, 20)
        Me.optArrivalDate.TabIndex = 2
        Me.optArrivalDate.TabStop = True
        Me.optArrivalDate.Text = "Arrival Date"
        Me.optArrivalDate.UseVisualStyleBackColor = True
        '
        'optDepartureDate
        '
        Me.optDepartureDate.AutoSize = True
        Me.optDepartureDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optDepartureDate.Location = New System.Drawing.Point(169, 39)
        Me.optDepartureDate.Name = "optDepartureDate"
        Me.optDepartureDate.Size = New System.Drawing.Size(128, 20)
        Me.optDepartureDate.TabIndex = 1
        Me.optDepartureDate.TabStop = True
        Me.optDepartureDate.Text = "Departure Date"
        Me.optDepartureDate.UseVisualStyleBackColor = True
        '
        'optRoomNumber
        '
        Me.optRoomNumber.AutoSize = True
        Me.optRoomNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optRoomNumber.Location = New System.Drawing.Point(12, 18)
        Me.optRoomNumber.Name = "optRoomNumber"
        Me.optRoomNumber.Size = New System.Drawing.Size(115, 20)
        Me.optRoomNumber.TabIndex = 0
        Me.optRoomNumber.TabStop = True
        Me.optRoomNumber.Text = "Room Number"
        Me.optRoomNumber.UseVisualStyleBackColor = True
        '
        'xcmdSearch
        '
        Me.xcmdSearch.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearch.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSearch.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSearch.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSearch.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSearch.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSearch.Location = New System.Drawing.Point(225, 80)
        Me.xcmdSearch.Name = "xcmdSearch"
        Me.xcmdSearch.Size = New System.Drawing.Size(112, 35)
        Me.xcmdSearch.TabIndex = 0
        Me.xcmdSearch.Text = "Search"
        '
        'dtpSearch
        '
        Me.dtpSearch.CalendarFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtpSearch.Location = New System.Drawing.Point(19, 87)
        Me.dtpSearch.Name = "dtpSearch"
        Me.dtpSearch.Size = New System.Drawing.Size(192, 23)
        Me.dtpSearch.TabIndex = 22
        '
        'txtRemark
        '
        Me.txtRemark.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtRemark.Location = New System.Drawing.Point(728, 154)
        Me.txtRemark.Multiline = True
        Me.txtRemark.Name = "txtRemark"
        Me.txtRemark.Size = New System.Drawing.Size(206, 201)
        Me.txtRemark.TabIndex = 23
        '
        'lblRemark
        '
        Me.lblRemark.AutoSize = True
        Me.lblRemark.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblRemark.Location = New System.Drawing.Point(728, 133)
        Me.lblRemark.Name = "lblRemark"
        Me.lblRemark.Size = New System.Drawing.Size(66, 18)
        Me.lblRemark.TabIndex = 24
        Me.lblRemark.Text = "Remark"
        '
        'xcmdSelectGuest
        '
        Me.xcmdSelectGuest.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSelectGuest.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSelectGuest.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSelectGuest.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSelectGuest.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSelectGuest.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSelectGuest.Location = New System.Drawing.Point(731, 361)
        Me.xcmdSelectGuest.Name = "xcmdSelectGuest"
        Me.xcmdSelectGuest.Size = New System.Drawing.Size(130, 43)
        Me.xcmdSelectGuest.TabIndex = 1
        Me.xcmdSelectGuest.Text = "Select"
        '
        'picGuestPicture
        '
        Me.picGuestPicture.Location = New System.Drawing.Point(11, 16)
        Me.picGuestPicture.Name = "picGuestPicture"
        Me.picGuestPicture.Size = New System.Drawing.Size(202, 157)
        Me.picGuestPicture.TabIndex = 26
        Me.picGuestPicture.TabStop = False
        '
        'picSignature
        '
        Me.picSignature.Location = New System.Drawing.Point(9, 16)
        Me.picSignature.Name = "picSignature"
        Me.picSignature.Size = New System.Drawing.Size(315, 87)
        Me.picSignature.TabIndex = 27
        Me.picSignature.TabStop = False
        '
        'grbPicture
        '
        Me.grbPicture.Controls.Add(Me.picGuestPicture)
        Me.grbPicture.Location = New System.Drawing.Point(8, 361)
        Me.grbPicture.Name = "grbPicture"
        Me.grbPicture.Size = New System.Drawing.Size(219, 179)
        Me.grbPicture.TabIndex = 28
        Me.grbPicture.TabStop = False
        Me.grbPicture.Text = "Picture"
        '
        'grbSignature
        '
        Me.grbSignature.Controls.Add(Me.picSignature)
        Me.grbSignature.Location = New System.Drawing.Point(233, 361)
        Me.grbSignature.Name = "grbSignature"
        Me.grbSignature.Size = New System.Drawing.Size(332, 116)
        Me.grbSignature.TabIndex = 29
        Me.grbSignature.TabStop = False
        Me.grbSignature.Text = "Signature"
        '
        'frmSearchGuestForChargeToRoom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(941, 542)
        Me.Controls.Add(Me.grbSignature)
        Me.Controls.Add(Me.grbPicture)
        Me.Controls.Add(Me.xcmdSelectGuest)
        Me.Controls.Add(Me.lblRemark)
        Me.Controls.Add(Me.txtRemark)
        Me.Controls.Add(Me.xcmdSearch)
        Me.Controls.Add(Me.lvwSearchResult)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbSearchOption)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.dtpSearch)
        Me.Controls.Add(Me.pnlNumberKeyPad)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchGuestForChargeToRoom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "กรุณาใส่ Blue Code"
        Me.pnlNumberKeyPad.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.grbSearchOption.ResumeLayout(False)
        Me.grbSearchOption.PerformLayout()
        CType(Me.picGuestPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSignature, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbPicture.ResumeLayout(False)
        Me.grbSignature.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picGuestPicture As System.Windows.Forms.PictureBox
    Friend WithEvents picSignature As System.Windows.Forms.PictureBox
    Friend WithEvents grbPicture As System.Windows.Forms.GroupBox
    Friend WithEvents grbSignature As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNumberKeyPad As System.Windows.Forms.Panel
    Friend WithEvents xcmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadBack As MyXPButton.MyXPButton
    Friend WithEvents xcmdThree As MyXPButton.MyXPButton
    Friend WithEvents xcmdSix As MyXPButton.MyXPButton
    Friend WithEvents xcmdNine As MyXPButton.MyXPButton
    Friend WithEvents xcmdEight As MyXPButton.MyXPButton
    Friend WithEvents xcmdFive As MyXPButton.MyXPButton
    Friend WithEvents xcmdTwo As MyXPButton.MyXPButton
    Friend WithEvents xcmdFour As MyXPButton.MyXPButton
    Friend WithEvents xcmdSeven As MyXPButton.MyXPButton
    Friend WithEvents xcmdOne As MyXPButton.MyXPButton
    Friend WithEvents xcmdZero As MyXPButton.MyXPButton
    Friend WithEvents xcmdKeyPadOK As MyXPButton.MyXPButton
    Friend WithEvents xcmdPoint As MyXPButton.MyXPButton
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lvwSearchResult As System.Windows.Forms.ListView
    Friend WithEvents chdNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRoomNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdFirstName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLastName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdGuestNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdPax As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdArrive As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDeparture As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdVIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents grbSearchOption As System.Windows.Forms.GroupBox
    Friend WithEvents optGuestName As System.Windows.Forms.RadioButton
    Friend WithEvents optArrivalDate As System.Windows.Forms.RadioButton
    Friend WithEvents optDepartureDate As System.Windows.Forms.RadioButton
    Friend WithEvents optRoomNumber As System.Windows.Forms.RadioButton
    Friend WithEvents xcmdSearch As MyXPButton.MyXPButton
    Friend WithEvents dtpSearch As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents lblRemark As System.Windows.Forms.Label
    Friend WithEvents xcmdClose As MyXPButton.MyXPButton
    Friend WithEvents xcmdSelectGuest As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
End Class
