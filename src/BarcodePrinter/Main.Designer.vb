Namespace BarCodePrinter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.txt_Mavach = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.txt_Tenhanghoa = New System.Windows.Forms.TextBox()
        Me.dtp_Ngaysanxuat = New System.Windows.Forms.DateTimePicker()
        Me.dtp_Ngayhethan = New System.Windows.Forms.DateTimePicker()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.txt_Note = New System.Windows.Forms.RichTextBox()
        Me.txt_Giaban = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Thongtinphanmem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NangcapPro = New System.Windows.Forms.ToolStripMenuItem()
        Me.hỗTrợToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ultraviewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.teamviewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.hướngDẫnSửDụngToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_HoTro_SuaMauIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Dangxuat = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Inmavach = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.cbo_Mauin = New System.Windows.Forms.ComboBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.cbo_Mayin = New System.Windows.Forms.ComboBox()
        Me.txt_Solanin = New System.Windows.Forms.NumericUpDown()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.lbl_Version = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbo_DVT = New System.Windows.Forms.ComboBox()
        Me.txt_Khoiluong = New System.Windows.Forms.TextBox()
        Me.cbo_Tiente = New System.Windows.Forms.ComboBox()
        Me.label16 = New System.Windows.Forms.Label()
        Me.btn_Xemtruockhiin = New System.Windows.Forms.Button()
        Me.mnu_BangGiaDichVu = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuStrip1.SuspendLayout()
        CType(Me.txt_Solanin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Mavach
        '
        Me.txt_Mavach.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mavach.Location = New System.Drawing.Point(116, 38)
        Me.txt_Mavach.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Mavach.Name = "txt_Mavach"
        Me.txt_Mavach.Size = New System.Drawing.Size(244, 23)
        Me.txt_Mavach.TabIndex = 0
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label1.Location = New System.Drawing.Point(10, 41)
        Me.label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(61, 17)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Mã vạch"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label2.Location = New System.Drawing.Point(10, 66)
        Me.label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(97, 17)
        Me.label2.TabIndex = 3
        Me.label2.Text = "Tên hàng hóa"
        '
        'txt_Tenhanghoa
        '
        Me.txt_Tenhanghoa.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tenhanghoa.Location = New System.Drawing.Point(116, 62)
        Me.txt_Tenhanghoa.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Tenhanghoa.Name = "txt_Tenhanghoa"
        Me.txt_Tenhanghoa.Size = New System.Drawing.Size(244, 23)
        Me.txt_Tenhanghoa.TabIndex = 1
        '
        'dtp_Ngaysanxuat
        '
        Me.dtp_Ngaysanxuat.CustomFormat = "dd/MM/yyyy"
        Me.dtp_Ngaysanxuat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.dtp_Ngaysanxuat.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_Ngaysanxuat.Location = New System.Drawing.Point(116, 124)
        Me.dtp_Ngaysanxuat.Margin = New System.Windows.Forms.Padding(2)
        Me.dtp_Ngaysanxuat.Name = "dtp_Ngaysanxuat"
        Me.dtp_Ngaysanxuat.Size = New System.Drawing.Size(108, 23)
        Me.dtp_Ngaysanxuat.TabIndex = 4
        '
        'dtp_Ngayhethan
        '
        Me.dtp_Ngayhethan.CustomFormat = "dd/MM/yyyy"
        Me.dtp_Ngayhethan.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.dtp_Ngayhethan.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_Ngayhethan.Location = New System.Drawing.Point(116, 146)
        Me.dtp_Ngayhethan.Margin = New System.Windows.Forms.Padding(2)
        Me.dtp_Ngayhethan.Name = "dtp_Ngayhethan"
        Me.dtp_Ngayhethan.Size = New System.Drawing.Size(108, 23)
        Me.dtp_Ngayhethan.TabIndex = 5
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label3.Location = New System.Drawing.Point(9, 147)
        Me.label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(93, 17)
        Me.label3.TabIndex = 7
        Me.label3.Text = "Ngày hết hạn"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label4.Location = New System.Drawing.Point(9, 124)
        Me.label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(98, 17)
        Me.label4.TabIndex = 6
        Me.label4.Text = "Ngày sản xuất"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label5.Location = New System.Drawing.Point(14, 176)
        Me.label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(57, 17)
        Me.label5.TabIndex = 8
        Me.label5.Text = "Ghi chú"
        '
        'txt_Note
        '
        Me.txt_Note.Location = New System.Drawing.Point(116, 175)
        Me.txt_Note.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Note.Name = "txt_Note"
        Me.txt_Note.Size = New System.Drawing.Size(244, 79)
        Me.txt_Note.TabIndex = 6
        Me.txt_Note.Text = ""
        '
        'txt_Giaban
        '
        Me.txt_Giaban.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Giaban.Location = New System.Drawing.Point(116, 86)
        Me.txt_Giaban.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Giaban.Name = "txt_Giaban"
        Me.txt_Giaban.Size = New System.Drawing.Size(108, 23)
        Me.txt_Giaban.TabIndex = 2
        Me.txt_Giaban.Text = "0"
        Me.txt_Giaban.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        AddHandler Me.txt_Giaban.KeyDown, AddressOf Me.txt_Giaban_KeyDown
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label6.Location = New System.Drawing.Point(10, 90)
        Me.label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(58, 17)
        Me.label6.TabIndex = 11
        Me.label6.Text = "Giá bán"
        '
        'menuStrip1
        '
        Me.menuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.8!)
        Me.menuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu, Me.hỗTrợToolStripMenuItem, Me.mnu_Dangxuat})
        Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.menuStrip1.Name = "menuStrip1"
        Me.menuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.menuStrip1.Size = New System.Drawing.Size(800, 27)
        Me.menuStrip1.TabIndex = 12
        Me.menuStrip1.Text = "menuStrip1"
        '
        'mnu
        '
        Me.mnu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Thongtinphanmem, Me.mnu_BangGiaDichVu, Me.mnu_NangcapPro})
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(79, 23)
        Me.mnu.Text = "Hệ thống"
        Me.mnu.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'mnu_Thongtinphanmem
        '
        Me.mnu_Thongtinphanmem.Name = "mnu_Thongtinphanmem"
        Me.mnu_Thongtinphanmem.Size = New System.Drawing.Size(207, 24)
        Me.mnu_Thongtinphanmem.Text = "Thông tin phần mềm"
        AddHandler Me.mnu_Thongtinphanmem.Click, AddressOf Me.mnu_Thongtinphanmem_Click
        '
        'mnu_NangcapPro
        '
        Me.mnu_NangcapPro.Name = "mnu_NangcapPro"
        Me.mnu_NangcapPro.Size = New System.Drawing.Size(207, 24)
        Me.mnu_NangcapPro.Text = "Nâng cấp Pro"
        AddHandler Me.mnu_NangcapPro.Click, AddressOf Me.mnu_NangcapPro_Click
        '
        'hỗTrợToolStripMenuItem
        '
        Me.hỗTrợToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ultraviewerToolStripMenuItem, Me.teamviewerToolStripMenuItem, Me.hướngDẫnSửDụngToolStripMenuItem, Me.mnu_HoTro_SuaMauIn})
        Me.hỗTrợToolStripMenuItem.Name = "hỗTrợToolStripMenuItem"
        Me.hỗTrợToolStripMenuItem.Size = New System.Drawing.Size(61, 23)
        Me.hỗTrợToolStripMenuItem.Text = "Hỗ trợ"
        Me.hỗTrợToolStripMenuItem.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'ultraviewerToolStripMenuItem
        '
        Me.ultraviewerToolStripMenuItem.Name = "ultraviewerToolStripMenuItem"
        Me.ultraviewerToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.ultraviewerToolStripMenuItem.Text = "Ultraviewer"
        '
        'teamviewerToolStripMenuItem
        '
        Me.teamviewerToolStripMenuItem.Name = "teamviewerToolStripMenuItem"
        Me.teamviewerToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.teamviewerToolStripMenuItem.Text = "Teamviewer"
        '
        'hướngDẫnSửDụngToolStripMenuItem
        '
        Me.hướngDẫnSửDụngToolStripMenuItem.Name = "hướngDẫnSửDụngToolStripMenuItem"
        Me.hướngDẫnSửDụngToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.hướngDẫnSửDụngToolStripMenuItem.Text = "Hướng dẫn sử dụng"
        '
        'mnu_HoTro_SuaMauIn
        '
        Me.mnu_HoTro_SuaMauIn.Name = "mnu_HoTro_SuaMauIn"
        Me.mnu_HoTro_SuaMauIn.Size = New System.Drawing.Size(201, 24)
        Me.mnu_HoTro_SuaMauIn.Text = "Sửa mẫu in"
        AddHandler Me.mnu_HoTro_SuaMauIn.Click, AddressOf Me.mnu_HoTro_SuaMauIn_Click
        '
        'mnu_Dangxuat
        '
        Me.mnu_Dangxuat.Name = "mnu_Dangxuat"
        Me.mnu_Dangxuat.Size = New System.Drawing.Size(69, 23)
        Me.mnu_Dangxuat.Text = "Log out"
        AddHandler Me.mnu_Dangxuat.Click, AddressOf Me.mnu_Dangxuat_Click
        '
        'btn_Inmavach
        '
        Me.btn_Inmavach.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Inmavach.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.btn_Inmavach.Location = New System.Drawing.Point(661, 131)
        Me.btn_Inmavach.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Inmavach.Name = "btn_Inmavach"
        Me.btn_Inmavach.Size = New System.Drawing.Size(121, 49)
        Me.btn_Inmavach.TabIndex = 7
        Me.btn_Inmavach.Text = "In Mã vạch"
        Me.btn_Inmavach.UseVisualStyleBackColor = True
        AddHandler Me.btn_Inmavach.Click, AddressOf Me.btn_Inmavach_Click
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label7.Location = New System.Drawing.Point(421, 42)
        Me.label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(52, 17)
        Me.label7.TabIndex = 16
        Me.label7.Text = "Số tem"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.ForeColor = System.Drawing.Color.Red
        Me.label8.Location = New System.Drawing.Point(364, 48)
        Me.label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(11, 13)
        Me.label8.TabIndex = 17
        Me.label8.Text = "*"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.ForeColor = System.Drawing.Color.Red
        Me.label9.Location = New System.Drawing.Point(364, 71)
        Me.label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(11, 13)
        Me.label9.TabIndex = 18
        Me.label9.Text = "*"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.ForeColor = System.Drawing.Color.Red
        Me.label10.Location = New System.Drawing.Point(228, 92)
        Me.label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(11, 13)
        Me.label10.TabIndex = 19
        Me.label10.Text = "*"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.ForeColor = System.Drawing.Color.Red
        Me.label11.Location = New System.Drawing.Point(601, 44)
        Me.label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(11, 13)
        Me.label11.TabIndex = 20
        Me.label11.Text = "*"
        '
        'cbo_Mauin
        '
        Me.cbo_Mauin.AllowDrop = True
        Me.cbo_Mauin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Mauin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbo_Mauin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cbo_Mauin.FormattingEnabled = True
        Me.cbo_Mauin.Items.AddRange(New Object() {"Mau00", "Mau01", "Mau02", "Mau03", "Mau04", "Mau05", "Mau06", "Mau07", "Mau08", "Mau09"})
        Me.cbo_Mauin.Location = New System.Drawing.Point(523, 88)
        Me.cbo_Mauin.Margin = New System.Windows.Forms.Padding(2)
        Me.cbo_Mauin.Name = "cbo_Mauin"
        Me.cbo_Mauin.Size = New System.Drawing.Size(259, 24)
        Me.cbo_Mauin.TabIndex = 21
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label12.Location = New System.Drawing.Point(421, 66)
        Me.label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(49, 17)
        Me.label12.TabIndex = 22
        Me.label12.Text = "Máy in"
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label13.Location = New System.Drawing.Point(421, 92)
        Me.label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(77, 17)
        Me.label13.TabIndex = 24
        Me.label13.Text = "Mẫu in tem"
        '
        'cbo_Mayin
        '
        Me.cbo_Mayin.AllowDrop = True
        Me.cbo_Mayin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Mayin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbo_Mayin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cbo_Mayin.FormattingEnabled = True
        Me.cbo_Mayin.Location = New System.Drawing.Point(523, 63)
        Me.cbo_Mayin.Margin = New System.Windows.Forms.Padding(2)
        Me.cbo_Mayin.Name = "cbo_Mayin"
        Me.cbo_Mayin.Size = New System.Drawing.Size(259, 24)
        Me.cbo_Mayin.TabIndex = 23
        '
        'txt_Solanin
        '
        Me.txt_Solanin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txt_Solanin.Location = New System.Drawing.Point(523, 39)
        Me.txt_Solanin.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Solanin.Name = "txt_Solanin"
        Me.txt_Solanin.Size = New System.Drawing.Size(65, 23)
        Me.txt_Solanin.TabIndex = 25
        Me.txt_Solanin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txt_Solanin.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.SystemColors.Highlight
        Me.panel1.Controls.Add(Me.lbl_Version)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panel1.Location = New System.Drawing.Point(0, 306)
        Me.panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(800, 29)
        Me.panel1.TabIndex = 26
        '
        'lbl_Version
        '
        Me.lbl_Version.AutoSize = True
        Me.lbl_Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.lbl_Version.ForeColor = System.Drawing.Color.White
        Me.lbl_Version.Location = New System.Drawing.Point(6, 6)
        Me.lbl_Version.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.Size = New System.Drawing.Size(54, 17)
        Me.lbl_Version.TabIndex = 0
        Me.lbl_Version.Text = "label14"
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label14.Location = New System.Drawing.Point(10, 264)
        Me.label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(75, 17)
        Me.label14.TabIndex = 28
        Me.label14.Text = "Khối lượng"
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label15.Location = New System.Drawing.Point(232, 264)
        Me.label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(36, 17)
        Me.label15.TabIndex = 30
        Me.label15.Text = "ĐVT"
        '
        'cbo_DVT
        '
        Me.cbo_DVT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_DVT.Enabled = False
        Me.cbo_DVT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbo_DVT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.cbo_DVT.FormattingEnabled = True
        Me.cbo_DVT.Items.AddRange(New Object() {"Cái", "Bộ", "Chiếc", "Đôi", "Vỉ", "Thùng", "Hộp", "Lốc", "Kg", "Lít", "Phiên bản", "Combo", "Set"})
        Me.cbo_DVT.Location = New System.Drawing.Point(273, 260)
        Me.cbo_DVT.Name = "cbo_DVT"
        Me.cbo_DVT.Size = New System.Drawing.Size(87, 24)
        Me.cbo_DVT.TabIndex = 31
        '
        'txt_Khoiluong
        '
        Me.txt_Khoiluong.Enabled = False
        Me.txt_Khoiluong.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Khoiluong.Location = New System.Drawing.Point(116, 261)
        Me.txt_Khoiluong.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Khoiluong.Name = "txt_Khoiluong"
        Me.txt_Khoiluong.Size = New System.Drawing.Size(76, 23)
        Me.txt_Khoiluong.TabIndex = 27
        Me.txt_Khoiluong.Text = "0"
        Me.txt_Khoiluong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbo_Tiente
        '
        Me.cbo_Tiente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Tiente.Enabled = False
        Me.cbo_Tiente.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbo_Tiente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.cbo_Tiente.FormattingEnabled = True
        Me.cbo_Tiente.Items.AddRange(New Object() {"VND", "USD", "EUR", "GP", "JPY", "CNY", "SGD"})
        Me.cbo_Tiente.Location = New System.Drawing.Point(291, 86)
        Me.cbo_Tiente.Name = "cbo_Tiente"
        Me.cbo_Tiente.Size = New System.Drawing.Size(69, 24)
        Me.cbo_Tiente.TabIndex = 33
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.8!)
        Me.label16.Location = New System.Drawing.Point(250, 89)
        Me.label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(36, 17)
        Me.label16.TabIndex = 32
        Me.label16.Text = "Tiền"
        '
        'btn_Xemtruockhiin
        '
        Me.btn_Xemtruockhiin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Xemtruockhiin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.btn_Xemtruockhiin.Location = New System.Drawing.Point(523, 131)
        Me.btn_Xemtruockhiin.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Xemtruockhiin.Name = "btn_Xemtruockhiin"
        Me.btn_Xemtruockhiin.Size = New System.Drawing.Size(121, 49)
        Me.btn_Xemtruockhiin.TabIndex = 34
        Me.btn_Xemtruockhiin.Text = "Xem trước khi in"
        Me.btn_Xemtruockhiin.UseVisualStyleBackColor = True
        AddHandler Me.btn_Xemtruockhiin.Click, AddressOf Me.btn_Xemtruockhiin_Click
        '
        'mnu_BangGiaDichVu
        '
        Me.mnu_BangGiaDichVu.Name = "mnu_BangGiaDichVu"
        Me.mnu_BangGiaDichVu.Size = New System.Drawing.Size(207, 24)
        Me.mnu_BangGiaDichVu.Text = "Bảng giá dịch vụ"
        AddHandler Me.mnu_BangGiaDichVu.Click, AddressOf Me.mnu_BangGiaDichVu_Click
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 335)
        Me.Controls.Add(Me.btn_Xemtruockhiin)
        Me.Controls.Add(Me.cbo_Tiente)
        Me.Controls.Add(Me.label16)
        Me.Controls.Add(Me.cbo_DVT)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.label14)
        Me.Controls.Add(Me.txt_Khoiluong)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.txt_Solanin)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.cbo_Mayin)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.cbo_Mauin)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.btn_Inmavach)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.txt_Giaban)
        Me.Controls.Add(Me.txt_Note)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.dtp_Ngayhethan)
        Me.Controls.Add(Me.dtp_Ngaysanxuat)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.txt_Tenhanghoa)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txt_Mavach)
        Me.Controls.Add(Me.menuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.menuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximumSize = New System.Drawing.Size(816, 374)
        Me.MinimumSize = New System.Drawing.Size(816, 374)
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Barcode Printer"
        Me.KeyPreview = True
        AddHandler Me.Load, AddressOf Me.Main_Load
        AddHandler Me.KeyDown, AddressOf Me.Main_KeyDown
        Me.menuStrip1.ResumeLayout(False)
        Me.menuStrip1.PerformLayout()
        CType(Me.txt_Solanin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private txt_Mavach As TextBox
    Private label1 As Label
    Private label2 As Label
    Private txt_Tenhanghoa As TextBox
    Private dtp_Ngaysanxuat As DateTimePicker
    Private dtp_Ngayhethan As DateTimePicker
    Private label3 As Label
    Private label4 As Label
    Private label5 As Label
    Private txt_Note As RichTextBox
    Private txt_Giaban As TextBox
    Private label6 As Label
    Private menuStrip1 As MenuStrip
    Private mnu As ToolStripMenuItem
    Private mnu_Thongtinphanmem As ToolStripMenuItem
    Private btn_Inmavach As Button
    Private label7 As Label
    Private label8 As Label
    Private label9 As Label
    Private label10 As Label
    Private label11 As Label
    Private mnu_NangcapPro As ToolStripMenuItem
    Private hỗTrợToolStripMenuItem As ToolStripMenuItem
    Private ultraviewerToolStripMenuItem As ToolStripMenuItem
    Private teamviewerToolStripMenuItem As ToolStripMenuItem
    Private hướngDẫnSửDụngToolStripMenuItem As ToolStripMenuItem
    Private cbo_Mauin As ComboBox
    Private label12 As Label
    Private label13 As Label
    Private cbo_Mayin As ComboBox
    Private txt_Solanin As NumericUpDown
    Private panel1 As Panel
    Private lbl_Version As Label
    Private mnu_Dangxuat As ToolStripMenuItem
    Private label14 As Label
    Private label15 As Label
    Private cbo_DVT As ComboBox
    Private txt_Khoiluong As TextBox
    Private cbo_Tiente As ComboBox
    Private label16 As Label
    Private mnu_HoTro_SuaMauIn As ToolStripMenuItem
    Private btn_Xemtruockhiin As Button
    Private mnu_BangGiaDichVu As ToolStripMenuItem
End Class
End Namespace
