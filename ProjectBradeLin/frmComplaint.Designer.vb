<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComplaint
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComplaint))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRemarks = New System.Windows.Forms.TextBox()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMobile1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMobile2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTelephone = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_09 = New System.Windows.Forms.RadioButton()
        Me.rb_08 = New System.Windows.Forms.RadioButton()
        Me.rb_07 = New System.Windows.Forms.RadioButton()
        Me.rb_06 = New System.Windows.Forms.RadioButton()
        Me.rb_05 = New System.Windows.Forms.RadioButton()
        Me.rb_04 = New System.Windows.Forms.RadioButton()
        Me.rb_03 = New System.Windows.Forms.RadioButton()
        Me.rb_02 = New System.Windows.Forms.RadioButton()
        Me.rb_01 = New System.Windows.Forms.RadioButton()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnViewHistory = New System.Windows.Forms.Button()
        Me.btnCloseCall = New System.Windows.Forms.Button()
        Me.lblTotCount = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtGSTIN = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.gbCompHis = New System.Windows.Forms.GroupBox()
        Me.gridcomp = New System.Windows.Forms.DataGridView()
        Me.grSrno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grProbDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grRemarks = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grCloseDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grCloseTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grCloseBy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbPwd = New System.Windows.Forms.GroupBox()
        Me.txtPwd = New System.Windows.Forms.TextBox()
        Me.lblStaffName = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.gbInfo = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblBranch = New System.Windows.Forms.Label()
        Me.gbLastComplaint = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblClosedby = New System.Windows.Forms.Label()
        Me.lblLastNo = New System.Windows.Forms.Label()
        Me.lblLastStatus = New System.Windows.Forms.Label()
        Me.lblLastRemarks = New System.Windows.Forms.Label()
        Me.lblLastDt = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblRegCode = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.gbMandatory = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtCPerson = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbCompHis.SuspendLayout()
        CType(Me.gridcomp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPwd.SuspendLayout()
        Me.gbInfo.SuspendLayout()
        Me.gbLastComplaint.SuspendLayout()
        Me.gbMandatory.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 463)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Remarks :"
        '
        'txtRemarks
        '
        Me.txtRemarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemarks.Location = New System.Drawing.Point(100, 462)
        Me.txtRemarks.MaxLength = 250
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(828, 24)
        Me.txtRemarks.TabIndex = 1
        '
        'btnRegister
        '
        Me.btnRegister.BackColor = System.Drawing.Color.SaddleBrown
        Me.btnRegister.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegister.ForeColor = System.Drawing.Color.White
        Me.btnRegister.Location = New System.Drawing.Point(736, 13)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(122, 36)
        Me.btnRegister.TabIndex = 6
        Me.btnRegister.Text = "REGISTER"
        Me.btnRegister.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(30, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Mobile 1 :"
        '
        'txtMobile1
        '
        Me.txtMobile1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMobile1.Location = New System.Drawing.Point(122, 27)
        Me.txtMobile1.MaxLength = 10
        Me.txtMobile1.Name = "txtMobile1"
        Me.txtMobile1.Size = New System.Drawing.Size(130, 24)
        Me.txtMobile1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(30, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Mobile 2 :"
        '
        'txtMobile2
        '
        Me.txtMobile2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMobile2.Location = New System.Drawing.Point(122, 59)
        Me.txtMobile2.MaxLength = 10
        Me.txtMobile2.Name = "txtMobile2"
        Me.txtMobile2.Size = New System.Drawing.Size(130, 24)
        Me.txtMobile2.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Email Id :"
        '
        'txtEmail
        '
        Me.txtEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.Location = New System.Drawing.Point(122, 121)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(516, 24)
        Me.txtEmail.TabIndex = 5
        Me.txtEmail.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 91)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Telephone :"
        '
        'txtTelephone
        '
        Me.txtTelephone.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTelephone.Location = New System.Drawing.Point(122, 90)
        Me.txtTelephone.MaxLength = 50
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(516, 24)
        Me.txtTelephone.TabIndex = 4
        Me.txtTelephone.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.BurlyWood
        Me.GroupBox1.Controls.Add(Me.rb_09)
        Me.GroupBox1.Controls.Add(Me.rb_08)
        Me.GroupBox1.Controls.Add(Me.rb_07)
        Me.GroupBox1.Controls.Add(Me.rb_06)
        Me.GroupBox1.Controls.Add(Me.rb_05)
        Me.GroupBox1.Controls.Add(Me.rb_04)
        Me.GroupBox1.Controls.Add(Me.rb_03)
        Me.GroupBox1.Controls.Add(Me.rb_02)
        Me.GroupBox1.Controls.Add(Me.rb_01)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 87)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(249, 325)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        '
        'rb_09
        '
        Me.rb_09.AutoSize = True
        Me.rb_09.Checked = True
        Me.rb_09.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_09.Location = New System.Drawing.Point(10, 284)
        Me.rb_09.Name = "rb_09"
        Me.rb_09.Size = New System.Drawing.Size(81, 24)
        Me.rb_09.TabIndex = 21
        Me.rb_09.TabStop = True
        Me.rb_09.Text = "Others"
        Me.rb_09.UseVisualStyleBackColor = True
        '
        'rb_08
        '
        Me.rb_08.AutoSize = True
        Me.rb_08.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_08.Location = New System.Drawing.Point(10, 252)
        Me.rb_08.Name = "rb_08"
        Me.rb_08.Size = New System.Drawing.Size(152, 24)
        Me.rb_08.TabIndex = 20
        Me.rb_08.Text = "Version Update"
        Me.rb_08.UseVisualStyleBackColor = True
        '
        'rb_07
        '
        Me.rb_07.AutoSize = True
        Me.rb_07.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_07.Location = New System.Drawing.Point(10, 219)
        Me.rb_07.Name = "rb_07"
        Me.rb_07.Size = New System.Drawing.Size(169, 24)
        Me.rb_07.TabIndex = 17
        Me.rb_07.Text = "Accounting Query"
        Me.rb_07.UseVisualStyleBackColor = True
        '
        'rb_06
        '
        Me.rb_06.AutoSize = True
        Me.rb_06.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_06.Location = New System.Drawing.Point(10, 186)
        Me.rb_06.Name = "rb_06"
        Me.rb_06.Size = New System.Drawing.Size(152, 24)
        Me.rb_06.TabIndex = 16
        Me.rb_06.Text = "Report Problem"
        Me.rb_06.UseVisualStyleBackColor = True
        '
        'rb_05
        '
        Me.rb_05.AutoSize = True
        Me.rb_05.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_05.Location = New System.Drawing.Point(10, 153)
        Me.rb_05.Name = "rb_05"
        Me.rb_05.Size = New System.Drawing.Size(147, 24)
        Me.rb_05.TabIndex = 15
        Me.rb_05.Text = "Invoice Setting"
        Me.rb_05.UseVisualStyleBackColor = True
        '
        'rb_04
        '
        Me.rb_04.AutoSize = True
        Me.rb_04.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_04.Location = New System.Drawing.Point(10, 120)
        Me.rb_04.Name = "rb_04"
        Me.rb_04.Size = New System.Drawing.Size(180, 24)
        Me.rb_04.TabIndex = 14
        Me.rb_04.Text = "GST Related Issue"
        Me.rb_04.UseVisualStyleBackColor = True
        '
        'rb_03
        '
        Me.rb_03.AutoSize = True
        Me.rb_03.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_03.Location = New System.Drawing.Point(10, 87)
        Me.rb_03.Name = "rb_03"
        Me.rb_03.Size = New System.Drawing.Size(188, 24)
        Me.rb_03.TabIndex = 13
        Me.rb_03.Text = "Issue in Network PC"
        Me.rb_03.UseVisualStyleBackColor = True
        '
        'rb_02
        '
        Me.rb_02.AutoSize = True
        Me.rb_02.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_02.Location = New System.Drawing.Point(10, 54)
        Me.rb_02.Name = "rb_02"
        Me.rb_02.Size = New System.Drawing.Size(150, 24)
        Me.rb_02.TabIndex = 12
        Me.rb_02.Text = "Printer Problem"
        Me.rb_02.UseVisualStyleBackColor = True
        '
        'rb_01
        '
        Me.rb_01.AutoSize = True
        Me.rb_01.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_01.Location = New System.Drawing.Point(10, 21)
        Me.rb_01.Name = "rb_01"
        Me.rb_01.Size = New System.Drawing.Size(148, 24)
        Me.rb_01.TabIndex = 11
        Me.rb_01.Text = "Billing Stopped"
        Me.rb_01.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.SaddleBrown
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(857, 13)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 36)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "EXIT"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Tan
        Me.GroupBox2.Controls.Add(Me.btnViewHistory)
        Me.GroupBox2.Controls.Add(Me.btnExit)
        Me.GroupBox2.Controls.Add(Me.btnCloseCall)
        Me.GroupBox2.Controls.Add(Me.btnRegister)
        Me.GroupBox2.Controls.Add(Me.lblTotCount)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 543)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(943, 55)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'btnViewHistory
        '
        Me.btnViewHistory.BackColor = System.Drawing.Color.SaddleBrown
        Me.btnViewHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewHistory.ForeColor = System.Drawing.Color.White
        Me.btnViewHistory.Location = New System.Drawing.Point(6, 13)
        Me.btnViewHistory.Name = "btnViewHistory"
        Me.btnViewHistory.Size = New System.Drawing.Size(165, 36)
        Me.btnViewHistory.TabIndex = 4
        Me.btnViewHistory.Text = "VIEW HISTORY"
        Me.btnViewHistory.UseVisualStyleBackColor = False
        '
        'btnCloseCall
        '
        Me.btnCloseCall.BackColor = System.Drawing.Color.SaddleBrown
        Me.btnCloseCall.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseCall.ForeColor = System.Drawing.Color.White
        Me.btnCloseCall.Location = New System.Drawing.Point(583, 13)
        Me.btnCloseCall.Name = "btnCloseCall"
        Me.btnCloseCall.Size = New System.Drawing.Size(154, 36)
        Me.btnCloseCall.TabIndex = 3
        Me.btnCloseCall.Text = "CLOSE CALL"
        Me.btnCloseCall.UseVisualStyleBackColor = False
        Me.btnCloseCall.Visible = False
        '
        'lblTotCount
        '
        Me.lblTotCount.Font = New System.Drawing.Font("Segoe Print", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotCount.ForeColor = System.Drawing.Color.Blue
        Me.lblTotCount.Location = New System.Drawing.Point(225, 13)
        Me.lblTotCount.Name = "lblTotCount"
        Me.lblTotCount.Size = New System.Drawing.Size(352, 39)
        Me.lblTotCount.TabIndex = 31
        Me.lblTotCount.Text = "Total No. of Rec. :"
        Me.lblTotCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblTotCount.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(7, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(142, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Complaint Type :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(43, 153)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 20)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "GSTIN :"
        '
        'txtGSTIN
        '
        Me.txtGSTIN.Enabled = False
        Me.txtGSTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGSTIN.Location = New System.Drawing.Point(122, 152)
        Me.txtGSTIN.MaxLength = 15
        Me.txtGSTIN.Name = "txtGSTIN"
        Me.txtGSTIN.Size = New System.Drawing.Size(200, 24)
        Me.txtGSTIN.TabIndex = 32
        Me.txtGSTIN.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Tan
        Me.GroupBox3.Controls.Add(Me.gbCompHis)
        Me.GroupBox3.Controls.Add(Me.gbPwd)
        Me.GroupBox3.Controls.Add(Me.gbInfo)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.lblBranch)
        Me.GroupBox3.Controls.Add(Me.gbLastComplaint)
        Me.GroupBox3.Controls.Add(Me.lblRegCode)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.gbMandatory)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.txtCPerson)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtRemarks)
        Me.GroupBox3.Location = New System.Drawing.Point(1, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(941, 548)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'gbCompHis
        '
        Me.gbCompHis.BackColor = System.Drawing.Color.Wheat
        Me.gbCompHis.Controls.Add(Me.gridcomp)
        Me.gbCompHis.Location = New System.Drawing.Point(100, 36)
        Me.gbCompHis.Name = "gbCompHis"
        Me.gbCompHis.Size = New System.Drawing.Size(124, 66)
        Me.gbCompHis.TabIndex = 38
        Me.gbCompHis.TabStop = False
        Me.gbCompHis.Visible = False
        '
        'gridcomp
        '
        Me.gridcomp.AllowUserToAddRows = False
        Me.gridcomp.AllowUserToDeleteRows = False
        Me.gridcomp.AllowUserToResizeColumns = False
        Me.gridcomp.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Maroon
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridcomp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.gridcomp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridcomp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.grSrno, Me.grDate, Me.grTime, Me.grProbDesc, Me.grRemarks, Me.grCloseDate, Me.grCloseTime, Me.grCloseBy})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridcomp.DefaultCellStyle = DataGridViewCellStyle2
        Me.gridcomp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridcomp.EnableHeadersVisualStyles = False
        Me.gridcomp.Location = New System.Drawing.Point(8, 11)
        Me.gridcomp.MultiSelect = False
        Me.gridcomp.Name = "gridcomp"
        Me.gridcomp.RowHeadersVisible = False
        Me.gridcomp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.gridcomp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridcomp.Size = New System.Drawing.Size(767, 491)
        Me.gridcomp.TabIndex = 1
        '
        'grSrno
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grSrno.DefaultCellStyle = DataGridViewCellStyle3
        Me.grSrno.HeaderText = "No."
        Me.grSrno.Name = "grSrno"
        Me.grSrno.Width = 70
        '
        'grDate
        '
        Me.grDate.HeaderText = "Date"
        Me.grDate.Name = "grDate"
        Me.grDate.Width = 90
        '
        'grTime
        '
        Me.grTime.HeaderText = "Time"
        Me.grTime.Name = "grTime"
        Me.grTime.Width = 70
        '
        'grProbDesc
        '
        Me.grProbDesc.HeaderText = "Problem Desc."
        Me.grProbDesc.Name = "grProbDesc"
        Me.grProbDesc.Width = 180
        '
        'grRemarks
        '
        Me.grRemarks.HeaderText = "Remarks"
        Me.grRemarks.Name = "grRemarks"
        Me.grRemarks.Width = 180
        '
        'grCloseDate
        '
        Me.grCloseDate.HeaderText = "CloseOn"
        Me.grCloseDate.Name = "grCloseDate"
        Me.grCloseDate.Width = 90
        '
        'grCloseTime
        '
        Me.grCloseTime.HeaderText = "Time"
        Me.grCloseTime.Name = "grCloseTime"
        Me.grCloseTime.Width = 70
        '
        'grCloseBy
        '
        Me.grCloseBy.HeaderText = "Close By"
        Me.grCloseBy.Name = "grCloseBy"
        Me.grCloseBy.Width = 150
        '
        'gbPwd
        '
        Me.gbPwd.BackColor = System.Drawing.Color.Moccasin
        Me.gbPwd.Controls.Add(Me.txtPwd)
        Me.gbPwd.Controls.Add(Me.lblStaffName)
        Me.gbPwd.Controls.Add(Me.Label16)
        Me.gbPwd.Location = New System.Drawing.Point(100, 477)
        Me.gbPwd.Name = "gbPwd"
        Me.gbPwd.Size = New System.Drawing.Size(304, 65)
        Me.gbPwd.TabIndex = 36
        Me.gbPwd.TabStop = False
        Me.gbPwd.Visible = False
        '
        'txtPwd
        '
        Me.txtPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPwd.Location = New System.Drawing.Point(111, 19)
        Me.txtPwd.MaxLength = 15
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(160, 24)
        Me.txtPwd.TabIndex = 2
        '
        'lblStaffName
        '
        Me.lblStaffName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaffName.ForeColor = System.Drawing.Color.Blue
        Me.lblStaffName.Location = New System.Drawing.Point(11, 53)
        Me.lblStaffName.Name = "lblStaffName"
        Me.lblStaffName.Size = New System.Drawing.Size(393, 20)
        Me.lblStaffName.TabIndex = 0
        Me.lblStaffName.Text = "lblStaffName"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(11, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 20)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Password :"
        '
        'gbInfo
        '
        Me.gbInfo.Controls.Add(Me.Label2)
        Me.gbInfo.Controls.Add(Me.Label5)
        Me.gbInfo.Controls.Add(Me.Label7)
        Me.gbInfo.Controls.Add(Me.txtMobile1)
        Me.gbInfo.Controls.Add(Me.Label4)
        Me.gbInfo.Controls.Add(Me.txtMobile2)
        Me.gbInfo.Controls.Add(Me.Label3)
        Me.gbInfo.Controls.Add(Me.Label9)
        Me.gbInfo.Controls.Add(Me.txtEmail)
        Me.gbInfo.Controls.Add(Me.txtGSTIN)
        Me.gbInfo.Controls.Add(Me.txtTelephone)
        Me.gbInfo.Location = New System.Drawing.Point(274, 87)
        Me.gbInfo.Name = "gbInfo"
        Me.gbInfo.Size = New System.Drawing.Size(654, 195)
        Me.gbInfo.TabIndex = 35
        Me.gbInfo.TabStop = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(17, 30)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 18)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "*"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(24, 432)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(143, 20)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Contact Person :"
        '
        'lblBranch
        '
        Me.lblBranch.Font = New System.Drawing.Font("Segoe Print", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBranch.ForeColor = System.Drawing.Color.Maroon
        Me.lblBranch.Location = New System.Drawing.Point(349, 13)
        Me.lblBranch.Name = "lblBranch"
        Me.lblBranch.Size = New System.Drawing.Size(270, 31)
        Me.lblBranch.TabIndex = 34
        Me.lblBranch.Text = "Branch"
        Me.lblBranch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbLastComplaint
        '
        Me.gbLastComplaint.BackColor = System.Drawing.Color.Moccasin
        Me.gbLastComplaint.Controls.Add(Me.Label17)
        Me.gbLastComplaint.Controls.Add(Me.Label15)
        Me.gbLastComplaint.Controls.Add(Me.Label14)
        Me.gbLastComplaint.Controls.Add(Me.Label13)
        Me.gbLastComplaint.Controls.Add(Me.lblClosedby)
        Me.gbLastComplaint.Controls.Add(Me.lblLastNo)
        Me.gbLastComplaint.Controls.Add(Me.lblLastStatus)
        Me.gbLastComplaint.Controls.Add(Me.lblLastRemarks)
        Me.gbLastComplaint.Controls.Add(Me.lblLastDt)
        Me.gbLastComplaint.Controls.Add(Me.Label11)
        Me.gbLastComplaint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbLastComplaint.ForeColor = System.Drawing.Color.Maroon
        Me.gbLastComplaint.Location = New System.Drawing.Point(274, 299)
        Me.gbLastComplaint.Name = "gbLastComplaint"
        Me.gbLastComplaint.Size = New System.Drawing.Size(654, 113)
        Me.gbLastComplaint.TabIndex = 33
        Me.gbLastComplaint.TabStop = False
        Me.gbLastComplaint.Text = "Last Complaint"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(273, 85)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(87, 16)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Closed By :"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(21, 85)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(59, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Status :"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(2, 57)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Remarks :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(247, 27)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(113, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Complaint No. :"
        '
        'lblClosedby
        '
        Me.lblClosedby.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClosedby.ForeColor = System.Drawing.Color.Blue
        Me.lblClosedby.Location = New System.Drawing.Point(362, 85)
        Me.lblClosedby.Name = "lblClosedby"
        Me.lblClosedby.Size = New System.Drawing.Size(285, 22)
        Me.lblClosedby.TabIndex = 0
        Me.lblClosedby.Text = "lblClosedby"
        '
        'lblLastNo
        '
        Me.lblLastNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastNo.ForeColor = System.Drawing.Color.Blue
        Me.lblLastNo.Location = New System.Drawing.Point(362, 27)
        Me.lblLastNo.Name = "lblLastNo"
        Me.lblLastNo.Size = New System.Drawing.Size(142, 22)
        Me.lblLastNo.TabIndex = 0
        Me.lblLastNo.Text = "lblLastNo"
        '
        'lblLastStatus
        '
        Me.lblLastStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastStatus.ForeColor = System.Drawing.Color.Blue
        Me.lblLastStatus.Location = New System.Drawing.Point(83, 85)
        Me.lblLastStatus.Name = "lblLastStatus"
        Me.lblLastStatus.Size = New System.Drawing.Size(142, 22)
        Me.lblLastStatus.TabIndex = 0
        Me.lblLastStatus.Text = "lblLastStatus"
        '
        'lblLastRemarks
        '
        Me.lblLastRemarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastRemarks.ForeColor = System.Drawing.Color.Blue
        Me.lblLastRemarks.Location = New System.Drawing.Point(83, 57)
        Me.lblLastRemarks.Name = "lblLastRemarks"
        Me.lblLastRemarks.Size = New System.Drawing.Size(555, 22)
        Me.lblLastRemarks.TabIndex = 0
        Me.lblLastRemarks.Text = "lblLastRemarks"
        '
        'lblLastDt
        '
        Me.lblLastDt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastDt.ForeColor = System.Drawing.Color.Blue
        Me.lblLastDt.Location = New System.Drawing.Point(83, 27)
        Me.lblLastDt.Name = "lblLastDt"
        Me.lblLastDt.Size = New System.Drawing.Size(142, 22)
        Me.lblLastDt.TabIndex = 0
        Me.lblLastDt.Text = "lblLastDt"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(31, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 16)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Date :"
        '
        'lblRegCode
        '
        Me.lblRegCode.Font = New System.Drawing.Font("Segoe Print", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegCode.ForeColor = System.Drawing.Color.Blue
        Me.lblRegCode.Location = New System.Drawing.Point(569, 36)
        Me.lblRegCode.Name = "lblRegCode"
        Me.lblRegCode.Size = New System.Drawing.Size(352, 39)
        Me.lblRegCode.TabIndex = 31
        Me.lblRegCode.Text = "Registration Code :"
        Me.lblRegCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.SaddleBrown
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Location = New System.Drawing.Point(-2, 544)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(954, 4)
        Me.Label12.TabIndex = 6
        '
        'gbMandatory
        '
        Me.gbMandatory.Controls.Add(Me.Label8)
        Me.gbMandatory.Controls.Add(Me.Label10)
        Me.gbMandatory.Location = New System.Drawing.Point(797, 502)
        Me.gbMandatory.Name = "gbMandatory"
        Me.gbMandatory.Size = New System.Drawing.Size(131, 35)
        Me.gbMandatory.TabIndex = 5
        Me.gbMandatory.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(23, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 15)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Mandatory Fields"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(9, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 18)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "*"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Location = New System.Drawing.Point(11, 434)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(17, 18)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = "*"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCPerson
        '
        Me.txtCPerson.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCPerson.Location = New System.Drawing.Point(173, 431)
        Me.txtCPerson.MaxLength = 50
        Me.txtCPerson.Name = "txtCPerson"
        Me.txtCPerson.Size = New System.Drawing.Size(755, 24)
        Me.txtCPerson.TabIndex = 32
        '
        'frmComplaint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.NavajoWhite
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(942, 598)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmComplaint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Online Complaint"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbCompHis.ResumeLayout(False)
        CType(Me.gridcomp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPwd.ResumeLayout(False)
        Me.gbPwd.PerformLayout()
        Me.gbInfo.ResumeLayout(False)
        Me.gbInfo.PerformLayout()
        Me.gbLastComplaint.ResumeLayout(False)
        Me.gbLastComplaint.PerformLayout()
        Me.gbMandatory.ResumeLayout(False)
        Me.gbMandatory.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.TextBox
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMobile1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMobile2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_01 As System.Windows.Forms.RadioButton
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_09 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_08 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_07 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_06 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_05 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_04 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_03 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_02 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtGSTIN As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents gbMandatory As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblRegCode As System.Windows.Forms.Label
    Friend WithEvents gbLastComplaint As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblLastNo As System.Windows.Forms.Label
    Friend WithEvents lblLastStatus As System.Windows.Forms.Label
    Friend WithEvents lblLastRemarks As System.Windows.Forms.Label
    Friend WithEvents lblLastDt As System.Windows.Forms.Label
    Friend WithEvents lblBranch As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblClosedby As System.Windows.Forms.Label
    Friend WithEvents gbInfo As System.Windows.Forms.GroupBox
    Friend WithEvents gbPwd As System.Windows.Forms.GroupBox
    Friend WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblStaffName As System.Windows.Forms.Label
    Friend WithEvents btnCloseCall As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtCPerson As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnViewHistory As System.Windows.Forms.Button
    Friend WithEvents gbCompHis As System.Windows.Forms.GroupBox
    Friend WithEvents gridcomp As System.Windows.Forms.DataGridView
    Friend WithEvents lblTotCount As System.Windows.Forms.Label
    Friend WithEvents grSrno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grProbDesc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grRemarks As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grCloseDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grCloseTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grCloseBy As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
