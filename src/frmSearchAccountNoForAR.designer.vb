<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchAccountNoForAR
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
        Me.chdARNo = New System.Windows.Forms.ColumnHeader
        Me.chdName = New System.Windows.Forms.ColumnHeader
        Me.chdAddr1 = New System.Windows.Forms.ColumnHeader
        Me.chdAddr2 = New System.Windows.Forms.ColumnHeader
        Me.chdAddr3 = New System.Windows.Forms.ColumnHeader
        Me.chdAddr4 = New System.Windows.Forms.ColumnHeader
        Me.chdTel = New System.Windows.Forms.ColumnHeader
        Me.grbSearchOption = New System.Windows.Forms.GroupBox
        Me.optTelephone = New System.Windows.Forms.RadioButton
        Me.optName = New System.Windows.Forms.RadioButton
        Me.optARNo = New System.Windows.Forms.RadioButton
        Me.xcmdSearch = New MyXPButton.MyXPButton
        Me.xcmdSelectAccount = New MyXPButton.MyXPButton
        Me.pnlNumberKeyPad.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.grbSearchOption.SuspendLayout()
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
        Me.xcmdNine.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdNine.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdEight.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdEight.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdThree.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdThree.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdSix.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdSix.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdFive.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdFive.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdTwo.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdTwo.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdFour.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdFour.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdSeven.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdSeven.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdOne.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdOne.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdZero.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdZero.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdKeyPadOK.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdKeyPadOK.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.xcmdPoint.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdPoint.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(255, 225, 155)
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(255, 165, 78)
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(0, 0, 0)
        Me.pnlHeader.Controls.Add(Me.xcmdClose)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(175, 210, 255)
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(227, 239, 255)
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(941, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Shadow
        Me.pnlHeader.TabIndex = 2
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdClose
        '
        Me.xcmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdClose.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdClose.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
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
        Me.lblHeader.Size = New System.Drawing.Size(234, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Search Account For AR"
        '
        'lvwSearchResult
        '
        Me.lvwSearchResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdARNo, Me.chdName, Me.chdAddr1, Me.chdAddr2, Me.chdAddr3, Me.chdAddr4, Me.chdTel})
        Me.lvwSearchResult.FullRowSelect = True
        Me.lvwSearchResult.GridLines = True
        Me.lvwSearchResult.Location = New System.Drawing.Point(4, 133)
        Me.lvwSearchResult.Name = "lvwSearchResult"
        Me.lvwSearchResult.Size = New System.Drawing.Size(933, 302)
        Me.lvwSearchResult.TabIndex = 19
        Me.lvwSearchResult.UseCompatibleStateImageBehavior = False
        Me.lvwSearchResult.View = System.Windows.Forms.View.Details
        '
        'chdNo
        '
        Me.chdNo.Text = ""
        Me.chdNo.Width = 26
        '
        'chdARNo
        '
        Me.chdARNo.Text = "Ar No"
        Me.chdARNo.Width = 91
        '
        'chdName
        '
        Me.chdName.Text = "Name"
        Me.chdName.Width = 180
        '
        'chdAddr1
        '
        Me.chdAddr1.Text = "Addr1"
        Me.chdAddr1.Width = 265
        '
        'chdAddr2
        '
        Me.chdAddr2.Text = "Addr2"
        Me.chdAddr2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdAddr2.Width = 117
        '
        'chdAddr3
        '
        Me.chdAddr3.Text = "Addr3"
        '
        'chdAddr4
        '
        Me.chdAddr4.Text = "Addr4"
        '
        'chdTel
        '
        Me.chdTel.Text = "Tel."
        Me.chdTel.Width = 106
        '
        'grbSearchOption
        '
        Me.grbSearchOption.Controls.Add(Me.optTelephone)
        Me.grbSearchOption.Controls.Add(Me.optName)
        Me.grbSearchOption.Controls.Add(Me.optARNo)
        Me.grbSearchOption.Location = New System.Drawing.Point(346, 62)
        Me.grbSearchOption.Name = "grbSearchOption"
        Me.grbSearchOption.Size = New System.Drawing.Size(234, 67)
        Me.grbSearchOption.TabIndex = 20
        Me.grbSearchOption.TabStop = False
        '
        'optTelephone
        '
        Me.optTelephone.AutoSize = True
        Me.optTelephone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optTelephone.Location = New System.Drawing.Point(120, 18)
        Me.optTelephone.Name = "optTelephone"
        Me.optTelephone.Size = New System.Drawing.Size(92, 20)
        Me.optTelephone.TabIndex = 3
        Me.optTelephone.TabStop = True
        Me.optTelephone.Text = "Telephone"
        Me.optTelephone.UseVisualStyleBackColor = True
        '
        'optName
        '
        Me.optName.AutoSize = True
        Me.optName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optName.Location = New System.Drawing.Point(12, 39)
        Me.optName.Name = "optName"
        Me.optName.Size = New System.Drawing.Size(61, 20)
        Me.optName.TabIndex = 2
        Me.optName.TabStop = True
        Me.optName.Text = "Name"
        Me.optName.UseVisualStyleBackColor = True
        '
        'optARNo
        '
        Me.optARNo.AutoSize = True
        Me.optARNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optARNo.Location = New System.Drawing.Point(12, 18)
        Me.optARNo.Name = "optARNo"
        Me.optARNo.Size = New System.Drawing.Size(65, 20)
        Me.optARNo.TabIndex = 0
        Me.optARNo.TabStop = True
        Me.optARNo.Text = "AR No"
        Me.optARNo.UseVisualStyleBackColor = True
        '
        'xcmdSearch
        '
        Me.xcmdSearch.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearch.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSearch.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdSearch.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdSearch.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSearch.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSearch.Location = New System.Drawing.Point(225, 80)
        Me.xcmdSearch.Name = "xcmdSearch"
        Me.xcmdSearch.Size = New System.Drawing.Size(112, 35)
        Me.xcmdSearch.TabIndex = 0
        Me.xcmdSearch.Text = "Search"
        '
        'xcmdSelectAccount
        '
        Me.xcmdSelectAccount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSelectAccount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSelectAccount.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdSelectAccount.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdSelectAccount.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSelectAccount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xcmdSelectAccount.Location = New System.Drawing.Point(371, 454)
        Me.xcmdSelectAccount.Name = "xcmdSelectAccount"
        Me.xcmdSelectAccount.Size = New System.Drawing.Size(130, 43)
        Me.xcmdSelectAccount.TabIndex = 1
        Me.xcmdSelectAccount.Text = "Select"
        '
        'frmSearchAccountNoForAR
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(941, 509)
        Me.Controls.Add(Me.lvwSearchResult)
        Me.Controls.Add(Me.xcmdSelectAccount)
        Me.Controls.Add(Me.xcmdSearch)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbSearchOption)
        Me.Controls.Add(Me.pnlNumberKeyPad)
        Me.Controls.Add(Me.txtSearch)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchAccountNoForAR"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search Account For AR"
        Me.pnlNumberKeyPad.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.grbSearchOption.ResumeLayout(False)
        Me.grbSearchOption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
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
    Friend WithEvents chdARNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAddr1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAddr2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAddr3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAddr4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTel As System.Windows.Forms.ColumnHeader
    Friend WithEvents grbSearchOption As System.Windows.Forms.GroupBox
    Friend WithEvents optTelephone As System.Windows.Forms.RadioButton
    Friend WithEvents optName As System.Windows.Forms.RadioButton
    Friend WithEvents optARNo As System.Windows.Forms.RadioButton
    Friend WithEvents xcmdSearch As MyXPButton.MyXPButton
    Friend WithEvents xcmdClose As MyXPButton.MyXPButton
    Friend WithEvents xcmdSelectAccount As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
End Class
