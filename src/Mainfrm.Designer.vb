<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Mainfrm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Mainfrm))
        Me.CmdNext = New System.Windows.Forms.Button
        Me.CmdBack = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Rad43 = New System.Windows.Forms.RadioButton
        Me.Rad169 = New System.Windows.Forms.RadioButton
        Me.lblAspect = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.LB = New System.Windows.Forms.ListBox
        Me.lblstart = New System.Windows.Forms.Label
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LblWelcome = New System.Windows.Forms.Label
        Me.FB = New System.Windows.Forms.FolderBrowserDialog
        Me.SF = New System.Windows.Forms.SaveFileDialog
        Me.OpenF = New System.Windows.Forms.OpenFileDialog
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadBest = New System.Windows.Forms.RadioButton
        Me.RadLong = New System.Windows.Forms.RadioButton
        Me.RadStandard = New System.Windows.Forms.RadioButton
        Me.RadGood = New System.Windows.Forms.RadioButton
        Me.RadHigh = New System.Windows.Forms.RadioButton
        Me.GroupFormat = New System.Windows.Forms.GroupBox
        Me.RadPAL = New System.Windows.Forms.RadioButton
        Me.RadNTSC = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkLoop = New System.Windows.Forms.CheckBox
        Me.ChkLetterBox = New System.Windows.Forms.CheckBox
        Me.cmdAbort = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.lblStat = New System.Windows.Forms.Label
        Me.ProgEncode = New System.Windows.Forms.ProgressBar
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FB2 = New System.Windows.Forms.FolderBrowserDialog
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.cmdISO = New System.Windows.Forms.Button
        Me.GroupDVD = New System.Windows.Forms.GroupBox
        Me.DropSpeed = New System.Windows.Forms.ComboBox
        Me.lblBlank = New System.Windows.Forms.Label
        Me.CmdRefresh = New System.Windows.Forms.Button
        Me.cmdBurn = New System.Windows.Forms.Button
        Me.DropDrive = New System.Windows.Forms.ComboBox
        Me.lblMediaReq = New System.Windows.Forms.Label
        Me.lblstat2 = New System.Windows.Forms.Label
        Me.Progburn = New System.Windows.Forms.ProgressBar
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupFormat.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.GroupDVD.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdNext
        '
        Me.CmdNext.Enabled = False
        Me.CmdNext.Location = New System.Drawing.Point(339, 328)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.Size = New System.Drawing.Size(75, 23)
        Me.CmdNext.TabIndex = 101
        Me.CmdNext.Text = "Next >"
        '
        'CmdBack
        '
        Me.CmdBack.Location = New System.Drawing.Point(264, 328)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(75, 23)
        Me.CmdBack.TabIndex = 100
        Me.CmdBack.Text = "< Back"
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(424, 328)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.CmdCancel.TabIndex = 102
        Me.CmdCancel.Text = "Exit"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Rad43)
        Me.Panel1.Controls.Add(Me.Rad169)
        Me.Panel1.Controls.Add(Me.lblAspect)
        Me.Panel1.Controls.Add(Me.cmdClear)
        Me.Panel1.Controls.Add(Me.cmdAdd)
        Me.Panel1.Controls.Add(Me.LB)
        Me.Panel1.Controls.Add(Me.lblstart)
        Me.Panel1.Controls.Add(Me.LinkLabel3)
        Me.Panel1.Controls.Add(Me.LinkLabel2)
        Me.Panel1.Controls.Add(Me.LinkLabel1)
        Me.Panel1.Controls.Add(Me.LblWelcome)
        Me.Panel1.Location = New System.Drawing.Point(160, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 299)
        Me.Panel1.TabIndex = 4
        '
        'Rad43
        '
        Me.Rad43.AutoSize = True
        Me.Rad43.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rad43.Location = New System.Drawing.Point(86, 251)
        Me.Rad43.Name = "Rad43"
        Me.Rad43.Size = New System.Drawing.Size(48, 20)
        Me.Rad43.TabIndex = 112
        Me.Rad43.Text = "4:3"
        Me.Rad43.UseVisualStyleBackColor = True
        Me.Rad43.Visible = False
        '
        'Rad169
        '
        Me.Rad169.AutoSize = True
        Me.Rad169.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rad169.Location = New System.Drawing.Point(143, 251)
        Me.Rad169.Name = "Rad169"
        Me.Rad169.Size = New System.Drawing.Size(147, 20)
        Me.Rad169.TabIndex = 111
        Me.Rad169.Text = "16:9 (widescreen)"
        Me.Rad169.UseVisualStyleBackColor = True
        Me.Rad169.Visible = False
        '
        'lblAspect
        '
        Me.lblAspect.AutoSize = True
        Me.lblAspect.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAspect.Location = New System.Drawing.Point(10, 252)
        Me.lblAspect.Name = "lblAspect"
        Me.lblAspect.Size = New System.Drawing.Size(63, 16)
        Me.lblAspect.TabIndex = 110
        Me.lblAspect.Text = "Aspect:"
        Me.lblAspect.Visible = False
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(95, 138)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 109
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Location = New System.Drawing.Point(11, 138)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(75, 23)
        Me.cmdAdd.TabIndex = 108
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'LB
        '
        Me.LB.FormattingEnabled = True
        Me.LB.HorizontalScrollbar = True
        Me.LB.Location = New System.Drawing.Point(13, 172)
        Me.LB.Name = "LB"
        Me.LB.Size = New System.Drawing.Size(310, 69)
        Me.LB.TabIndex = 107
        '
        'lblstart
        '
        Me.lblstart.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstart.Location = New System.Drawing.Point(8, 90)
        Me.lblstart.Name = "lblstart"
        Me.lblstart.Size = New System.Drawing.Size(328, 38)
        Me.lblstart.TabIndex = 106
        Me.lblstart.Text = "Press add to select a video then press next to continue."
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel3.Location = New System.Drawing.Point(282, 279)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(168, 16)
        Me.LinkLabel3.TabIndex = 105
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "About"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel2.Location = New System.Drawing.Point(9, 279)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(120, 40)
        Me.LinkLabel2.TabIndex = 2
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "www.videotools.example"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(138, 279)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(168, 40)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Product home page"
        '
        'LblWelcome
        '
        Me.LblWelcome.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWelcome.Location = New System.Drawing.Point(8, 8)
        Me.LblWelcome.Name = "LblWelcome"
        Me.LblWelcome.Size = New System.Drawing.Size(328, 89)
        Me.LblWelcome.TabIndex = 0
        Me.LblWelcome.Text = "Welcome to PellaVik. This program provides you with a free, fast, easy" & _
            ", and robust way to to convert various Video file formats to a DVD video disk."
        '
        'OpenF
        '
        Me.OpenF.FileName = "OpenFileDialog1"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.GroupFormat)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Location = New System.Drawing.Point(160, 8)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(344, 296)
        Me.Panel3.TabIndex = 104
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadBest)
        Me.GroupBox1.Controls.Add(Me.RadLong)
        Me.GroupBox1.Controls.Add(Me.RadStandard)
        Me.GroupBox1.Controls.Add(Me.RadGood)
        Me.GroupBox1.Controls.Add(Me.RadHigh)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 145)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(313, 142)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quality"
        '
        'RadBest
        '
        Me.RadBest.AutoSize = True
        Me.RadBest.Checked = True
        Me.RadBest.Location = New System.Drawing.Point(16, 19)
        Me.RadBest.Name = "RadBest"
        Me.RadBest.Size = New System.Drawing.Size(103, 17)
        Me.RadBest.TabIndex = 4
        Me.RadBest.TabStop = True
        Me.RadBest.Text = "Same as Source"
        Me.RadBest.UseVisualStyleBackColor = True
        '
        'RadLong
        '
        Me.RadLong.AutoSize = True
        Me.RadLong.Location = New System.Drawing.Point(16, 116)
        Me.RadLong.Name = "RadLong"
        Me.RadLong.Size = New System.Drawing.Size(257, 17)
        Me.RadLong.TabIndex = 3
        Me.RadLong.Text = "Long Play (240/434 Mins on DVD/DVD-DL Disk)"
        Me.RadLong.UseVisualStyleBackColor = True
        '
        'RadStandard
        '
        Me.RadStandard.AutoSize = True
        Me.RadStandard.Location = New System.Drawing.Point(16, 92)
        Me.RadStandard.Name = "RadStandard"
        Me.RadStandard.Size = New System.Drawing.Size(276, 17)
        Me.RadStandard.TabIndex = 2
        Me.RadStandard.Text = "Standard Play (120/217 Mins on DVD/DVD-DL Disk)"
        Me.RadStandard.UseVisualStyleBackColor = True
        '
        'RadGood
        '
        Me.RadGood.AutoSize = True
        Me.RadGood.Location = New System.Drawing.Point(16, 68)
        Me.RadGood.Name = "RadGood"
        Me.RadGood.Size = New System.Drawing.Size(265, 17)
        Me.RadGood.TabIndex = 1
        Me.RadGood.Text = "Good Quality (90/162 Mins on DVD/DVD-DL Disk)"
        Me.RadGood.UseVisualStyleBackColor = True
        '
        'RadHigh
        '
        Me.RadHigh.AutoSize = True
        Me.RadHigh.Location = New System.Drawing.Point(16, 43)
        Me.RadHigh.Name = "RadHigh"
        Me.RadHigh.Size = New System.Drawing.Size(261, 17)
        Me.RadHigh.TabIndex = 0
        Me.RadHigh.Text = "High Quality (60/108 Mins on DVD/DVD-DL Disk)"
        Me.RadHigh.UseVisualStyleBackColor = True
        '
        'GroupFormat
        '
        Me.GroupFormat.Controls.Add(Me.RadPAL)
        Me.GroupFormat.Controls.Add(Me.RadNTSC)
        Me.GroupFormat.Location = New System.Drawing.Point(11, 57)
        Me.GroupFormat.Name = "GroupFormat"
        Me.GroupFormat.Size = New System.Drawing.Size(313, 77)
        Me.GroupFormat.TabIndex = 1
        Me.GroupFormat.TabStop = False
        Me.GroupFormat.Text = "Video Format/TV Standard"
        '
        'RadPAL
        '
        Me.RadPAL.AutoSize = True
        Me.RadPAL.Location = New System.Drawing.Point(16, 46)
        Me.RadPAL.Name = "RadPAL"
        Me.RadPAL.Size = New System.Drawing.Size(133, 17)
        Me.RadPAL.TabIndex = 1
        Me.RadPAL.Text = "PAL (Europe/Australia)"
        Me.RadPAL.UseVisualStyleBackColor = True
        '
        'RadNTSC
        '
        Me.RadNTSC.AutoSize = True
        Me.RadNTSC.Location = New System.Drawing.Point(16, 23)
        Me.RadNTSC.Name = "RadNTSC"
        Me.RadNTSC.Size = New System.Drawing.Size(143, 17)
        Me.RadNTSC.TabIndex = 0
        Me.RadNTSC.Text = "NTSC (America/Canada)"
        Me.RadNTSC.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(328, 69)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select the output Video format and quality settings."
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.chkLoop)
        Me.Panel4.Controls.Add(Me.ChkLetterBox)
        Me.Panel4.Controls.Add(Me.cmdAbort)
        Me.Panel4.Controls.Add(Me.cmdStart)
        Me.Panel4.Controls.Add(Me.lblStat)
        Me.Panel4.Controls.Add(Me.ProgEncode)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Location = New System.Drawing.Point(160, 8)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(340, 296)
        Me.Panel4.TabIndex = 106
        '
        'chkLoop
        '
        Me.chkLoop.AutoSize = True
        Me.chkLoop.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLoop.Location = New System.Drawing.Point(17, 83)
        Me.chkLoop.Name = "chkLoop"
        Me.chkLoop.Size = New System.Drawing.Size(237, 20)
        Me.chkLoop.TabIndex = 111
        Me.chkLoop.Text = "Loop/auto repeat DVD playback"
        Me.chkLoop.UseVisualStyleBackColor = True
        '
        'ChkLetterBox
        '
        Me.ChkLetterBox.AutoSize = True
        Me.ChkLetterBox.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkLetterBox.Location = New System.Drawing.Point(17, 57)
        Me.ChkLetterBox.Name = "ChkLetterBox"
        Me.ChkLetterBox.Size = New System.Drawing.Size(170, 20)
        Me.ChkLetterBox.TabIndex = 110
        Me.ChkLetterBox.Text = "Force/fix aspect ratio"
        Me.ChkLetterBox.UseVisualStyleBackColor = True
        '
        'cmdAbort
        '
        Me.cmdAbort.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbort.Location = New System.Drawing.Point(238, 220)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(75, 23)
        Me.cmdAbort.TabIndex = 109
        Me.cmdAbort.Text = "Cancel"
        Me.cmdAbort.UseVisualStyleBackColor = False
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStart.Location = New System.Drawing.Point(236, 121)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(75, 23)
        Me.cmdStart.TabIndex = 108
        Me.cmdStart.Text = "Start.."
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'lblStat
        '
        Me.lblStat.AutoSize = True
        Me.lblStat.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStat.Location = New System.Drawing.Point(13, 224)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(0, 16)
        Me.lblStat.TabIndex = 104
        '
        'ProgEncode
        '
        Me.ProgEncode.BackColor = System.Drawing.SystemColors.Control
        Me.ProgEncode.Location = New System.Drawing.Point(16, 178)
        Me.ProgEncode.Name = "ProgEncode"
        Me.ProgEncode.Size = New System.Drawing.Size(295, 26)
        Me.ProgEncode.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgEncode.TabIndex = 103
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(328, 49)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Click Start to begin."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 49)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PellaVik is ready to start converting your video."
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.Controls.Add(Me.cmdISO)
        Me.Panel7.Controls.Add(Me.GroupDVD)
        Me.Panel7.Controls.Add(Me.lblMediaReq)
        Me.Panel7.Controls.Add(Me.lblstat2)
        Me.Panel7.Controls.Add(Me.Progburn)
        Me.Panel7.Controls.Add(Me.Label8)
        Me.Panel7.Location = New System.Drawing.Point(160, 11)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(344, 296)
        Me.Panel7.TabIndex = 111
        '
        'cmdISO
        '
        Me.cmdISO.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmdISO.Location = New System.Drawing.Point(223, 250)
        Me.cmdISO.Name = "cmdISO"
        Me.cmdISO.Size = New System.Drawing.Size(84, 28)
        Me.cmdISO.TabIndex = 107
        Me.cmdISO.Text = "Create ISO"
        Me.cmdISO.UseVisualStyleBackColor = False
        '
        'GroupDVD
        '
        Me.GroupDVD.Controls.Add(Me.DropSpeed)
        Me.GroupDVD.Controls.Add(Me.lblBlank)
        Me.GroupDVD.Controls.Add(Me.CmdRefresh)
        Me.GroupDVD.Controls.Add(Me.cmdBurn)
        Me.GroupDVD.Controls.Add(Me.DropDrive)
        Me.GroupDVD.Location = New System.Drawing.Point(16, 110)
        Me.GroupDVD.Name = "GroupDVD"
        Me.GroupDVD.Size = New System.Drawing.Size(308, 128)
        Me.GroupDVD.TabIndex = 1
        Me.GroupDVD.TabStop = False
        Me.GroupDVD.Text = "Select Drive"
        '
        'DropSpeed
        '
        Me.DropSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DropSpeed.FormattingEnabled = True
        Me.DropSpeed.Location = New System.Drawing.Point(175, 87)
        Me.DropSpeed.Name = "DropSpeed"
        Me.DropSpeed.Size = New System.Drawing.Size(116, 21)
        Me.DropSpeed.TabIndex = 5
        '
        'lblBlank
        '
        Me.lblBlank.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlank.Location = New System.Drawing.Point(11, 55)
        Me.lblBlank.Name = "lblBlank"
        Me.lblBlank.Size = New System.Drawing.Size(276, 23)
        Me.lblBlank.TabIndex = 3
        '
        'CmdRefresh
        '
        Me.CmdRefresh.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CmdRefresh.Location = New System.Drawing.Point(83, 83)
        Me.CmdRefresh.Name = "CmdRefresh"
        Me.CmdRefresh.Size = New System.Drawing.Size(68, 27)
        Me.CmdRefresh.TabIndex = 2
        Me.CmdRefresh.Text = "Refresh"
        Me.CmdRefresh.UseVisualStyleBackColor = False
        '
        'cmdBurn
        '
        Me.cmdBurn.BackColor = System.Drawing.SystemColors.ControlLight
        Me.cmdBurn.Enabled = False
        Me.cmdBurn.Location = New System.Drawing.Point(11, 83)
        Me.cmdBurn.Name = "cmdBurn"
        Me.cmdBurn.Size = New System.Drawing.Size(68, 28)
        Me.cmdBurn.TabIndex = 1
        Me.cmdBurn.Text = "Burn"
        Me.cmdBurn.UseVisualStyleBackColor = False
        '
        'DropDrive
        '
        Me.DropDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DropDrive.FormattingEnabled = True
        Me.DropDrive.Location = New System.Drawing.Point(14, 24)
        Me.DropDrive.Name = "DropDrive"
        Me.DropDrive.Size = New System.Drawing.Size(277, 21)
        Me.DropDrive.TabIndex = 0
        '
        'lblMediaReq
        '
        Me.lblMediaReq.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMediaReq.Location = New System.Drawing.Point(13, 75)
        Me.lblMediaReq.Name = "lblMediaReq"
        Me.lblMediaReq.Size = New System.Drawing.Size(311, 107)
        Me.lblMediaReq.TabIndex = 4
        Me.lblMediaReq.Text = "Blank DVD Media is Inserted."
        '
        'lblstat2
        '
        Me.lblstat2.AutoSize = True
        Me.lblstat2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstat2.Location = New System.Drawing.Point(206, 254)
        Me.lblstat2.Name = "lblstat2"
        Me.lblstat2.Size = New System.Drawing.Size(0, 16)
        Me.lblstat2.TabIndex = 106
        '
        'Progburn
        '
        Me.Progburn.BackColor = System.Drawing.SystemColors.Control
        Me.Progburn.Location = New System.Drawing.Point(17, 252)
        Me.Progburn.Name = "Progburn"
        Me.Progburn.Size = New System.Drawing.Size(173, 26)
        Me.Progburn.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Progburn.TabIndex = 105
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(311, 49)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Your video was succesfully converted to DVD Video. Do you wish to write it onto b" & _
            "lank media?"
        '
        'Mainfrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(512, 361)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Mainfrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PellaVik"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupFormat.ResumeLayout(False)
        Me.GroupFormat.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.GroupDVD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CmdNext As Button
    Friend WithEvents CmdBack As Button
    Friend WithEvents CmdCancel As Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LblWelcome As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents FB As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenF As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FB2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblstart As System.Windows.Forms.Label
    Friend WithEvents GroupFormat As System.Windows.Forms.GroupBox
    Friend WithEvents RadNTSC As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadGood As System.Windows.Forms.RadioButton
    Friend WithEvents RadHigh As System.Windows.Forms.RadioButton
    Friend WithEvents RadPAL As System.Windows.Forms.RadioButton
    Friend WithEvents RadLong As System.Windows.Forms.RadioButton
    Friend WithEvents RadStandard As System.Windows.Forms.RadioButton
    Friend WithEvents ProgEncode As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStat As System.Windows.Forms.Label
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdAbort As System.Windows.Forms.Button
    Friend WithEvents GroupDVD As System.Windows.Forms.GroupBox
    Friend WithEvents DropDrive As System.Windows.Forms.ComboBox
    Friend WithEvents CmdRefresh As System.Windows.Forms.Button
    Friend WithEvents cmdBurn As System.Windows.Forms.Button
    Friend WithEvents lblBlank As System.Windows.Forms.Label
    Friend WithEvents lblstat2 As System.Windows.Forms.Label
    Friend WithEvents Progburn As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMediaReq As System.Windows.Forms.Label
    Friend WithEvents RadBest As System.Windows.Forms.RadioButton
    Friend WithEvents ChkLetterBox As System.Windows.Forms.CheckBox
    Friend WithEvents LB As System.Windows.Forms.ListBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdISO As System.Windows.Forms.Button
    Friend WithEvents Rad169 As System.Windows.Forms.RadioButton
    Friend WithEvents lblAspect As System.Windows.Forms.Label
    Friend WithEvents Rad43 As System.Windows.Forms.RadioButton
    Friend WithEvents DropSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents chkLoop As System.Windows.Forms.CheckBox
    Friend WithEvents SF As System.Windows.Forms.SaveFileDialog
End Class
