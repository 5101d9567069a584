Partial Class RadOnColForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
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
	Friend WithEvents btnSunnyDay As System.Windows.Forms.Button
	Friend WithEvents txtMonth As System.Windows.Forms.TextBox
	Friend WithEvents txtDay As System.Windows.Forms.TextBox
	Friend WithEvents txtLatitude As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents txtAltitude As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents txtTilt As System.Windows.Forms.TextBox
	Friend WithEvents txtAzimuth As System.Windows.Forms.TextBox
	Friend WithEvents txtArea As System.Windows.Forms.TextBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents btnMonthCalc As System.Windows.Forms.Button
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox


	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RadOnColForm))
		Me.btnSunnyDay = New System.Windows.Forms.Button()
		Me.txtMonth = New System.Windows.Forms.TextBox()
		Me.txtDay = New System.Windows.Forms.TextBox()
		Me.txtLatitude = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.txtAltitude = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.txtTilt = New System.Windows.Forms.TextBox()
		Me.txtAzimuth = New System.Windows.Forms.TextBox()
		Me.txtArea = New System.Windows.Forms.TextBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
		Me.btnMonthCalc = New System.Windows.Forms.Button()
		Me.btnHelp = New System.Windows.Forms.Button()
		Me.CheckBox1 = New System.Windows.Forms.CheckBox()
		Me.SuspendLayout()
		'
		'btnSunnyDay
		'
		Me.btnSunnyDay.Location = New System.Drawing.Point(24, 280)
		Me.btnSunnyDay.Name = "btnSunnyDay"
		Me.btnSunnyDay.Size = New System.Drawing.Size(128, 32)
		Me.btnSunnyDay.TabIndex = 0
		Me.btnSunnyDay.Text = "Calculate for Day"
		'
		'txtMonth
		'
		Me.txtMonth.Location = New System.Drawing.Point(136, 64)
		Me.txtMonth.Name = "txtMonth"
		Me.txtMonth.Size = New System.Drawing.Size(40, 20)
		Me.txtMonth.TabIndex = 1
		Me.txtMonth.Text = "6"
		'
		'txtDay
		'
		Me.txtDay.Location = New System.Drawing.Point(136, 96)
		Me.txtDay.Name = "txtDay"
		Me.txtDay.Size = New System.Drawing.Size(40, 20)
		Me.txtDay.TabIndex = 2
		Me.txtDay.Text = "21"
		'
		'txtLatitude
		'
		Me.txtLatitude.Location = New System.Drawing.Point(136, 216)
		Me.txtLatitude.Name = "txtLatitude"
		Me.txtLatitude.Size = New System.Drawing.Size(40, 20)
		Me.txtLatitude.TabIndex = 3
		Me.txtLatitude.Text = "45.0"
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(24, 64)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(56, 23)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Month"
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(24, 96)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(56, 23)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "Day"
		'
		'Label3
		'
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(24, 216)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(56, 23)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "Latitude"
		'
		'Label4
		'
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(24, 248)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(56, 23)
		Me.Label4.TabIndex = 7
		Me.Label4.Text = "Altitude"
		'
		'txtAltitude
		'
		Me.txtAltitude.Location = New System.Drawing.Point(136, 248)
		Me.txtAltitude.Name = "txtAltitude"
		Me.txtAltitude.Size = New System.Drawing.Size(40, 20)
		Me.txtAltitude.TabIndex = 8
		Me.txtAltitude.Text = "0"
		'
		'Label5
		'
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(24, 128)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(104, 23)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "Collector Tilt"
		'
		'Label6
		'
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(24, 160)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(112, 23)
		Me.Label6.TabIndex = 10
		Me.Label6.Text = "Collector Azimuth"
		'
		'txtTilt
		'
		Me.txtTilt.Location = New System.Drawing.Point(136, 128)
		Me.txtTilt.Name = "txtTilt"
		Me.txtTilt.Size = New System.Drawing.Size(40, 20)
		Me.txtTilt.TabIndex = 11
		Me.txtTilt.Text = "45"
		'
		'txtAzimuth
		'
		Me.txtAzimuth.Location = New System.Drawing.Point(136, 160)
		Me.txtAzimuth.Name = "txtAzimuth"
		Me.txtAzimuth.Size = New System.Drawing.Size(40, 20)
		Me.txtAzimuth.TabIndex = 12
		Me.txtAzimuth.Text = "0"
		'
		'txtArea
		'
		Me.txtArea.Location = New System.Drawing.Point(136, 192)
		Me.txtArea.Name = "txtArea"
		Me.txtArea.Size = New System.Drawing.Size(40, 20)
		Me.txtArea.TabIndex = 15
		Me.txtArea.Text = "1.0"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(24, 192)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(104, 16)
		Me.Label8.TabIndex = 16
		Me.Label8.Text = "Collector Area"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(184, 192)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(56, 16)
		Me.Label9.TabIndex = 23
		Me.Label9.Text = "(sqft)"
		'
		'Label10
		'
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.Location = New System.Drawing.Point(184, 160)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(160, 23)
		Me.Label10.TabIndex = 22
		Me.Label10.Text = "(deg) South is 0, + to East"
		'
		'Label11
		'
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.Location = New System.Drawing.Point(184, 128)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(56, 23)
		Me.Label11.TabIndex = 21
		Me.Label11.Text = "(deg)"
		'
		'Label12
		'
		Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.Location = New System.Drawing.Point(184, 248)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(88, 23)
		Me.Label12.TabIndex = 20
		Me.Label12.Text = "(ft above SL)"
		'
		'Label13
		'
		Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.Location = New System.Drawing.Point(184, 216)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(56, 23)
		Me.Label13.TabIndex = 19
		Me.Label13.Text = "(deg)"
		'
		'Label14
		'
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.Location = New System.Drawing.Point(0, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(400, 23)
		Me.Label14.TabIndex = 24
		Me.Label14.Text = "Radiation On Solar Collector"
		'
		'btnMonthCalc
		'
		Me.btnMonthCalc.Location = New System.Drawing.Point(200, 280)
		Me.btnMonthCalc.Name = "btnMonthCalc"
		Me.btnMonthCalc.Size = New System.Drawing.Size(144, 32)
		Me.btnMonthCalc.TabIndex = 25
		Me.btnMonthCalc.Text = "Calculate for Months"
		'
		'btnHelp
		'
		Me.btnHelp.Location = New System.Drawing.Point(288, 0)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.Size = New System.Drawing.Size(64, 24)
		Me.btnHelp.TabIndex = 26
		Me.btnHelp.Text = "Help"
		'
		'CheckBox1
		'
		Me.CheckBox1.Location = New System.Drawing.Point(24, 336)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(136, 32)
		Me.CheckBox1.TabIndex = 27
		Me.CheckBox1.Text = "Excel  output (csv)"
		'
		'RadOnColForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(368, 374)
		Me.Controls.Add(Me.CheckBox1)
		Me.Controls.Add(Me.btnHelp)
		Me.Controls.Add(Me.btnMonthCalc)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.txtArea)
		Me.Controls.Add(Me.txtAzimuth)
		Me.Controls.Add(Me.txtTilt)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.txtAltitude)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.txtLatitude)
		Me.Controls.Add(Me.txtDay)
		Me.Controls.Add(Me.txtMonth)
		Me.Controls.Add(Me.btnSunnyDay)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "RadOnColForm"
		Me.Text = "RadOnColForm"
		Me.ResumeLayout(False)

	End Sub

End Class
