Partial Class HelpForm
	Inherits System.Windows.Forms.Form

	Friend WithEvents txtHelp As System.Windows.Forms.TextBox
	Friend WithEvents btnOK As System.Windows.Forms.Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.txtHelp = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'txtHelp
		'
		Me.txtHelp.Location = New System.Drawing.Point(8, 8)
		Me.txtHelp.Multiline = True
		Me.txtHelp.Name = "txtHelp"
		Me.txtHelp.ReadOnly = True
		Me.txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtHelp.Size = New System.Drawing.Size(432, 320)
		Me.txtHelp.TabIndex = 1
		Me.txtHelp.Text = "Radiation on a solar collector on a clear (100% sunny) day." & vbCrLf & vbCrLf & _
			"Month: 1 to 12.  Day: 1 to 31." & vbCrLf & _
			"Collector Tilt: 0 to 90 deg from horizontal." & vbCrLf & _
			"Collector Azimuth: -180 to +180 deg, South is 0, + to East." & vbCrLf & _
			"Collector Area: more than 0 sqft." & vbCrLf & _
			"Latitude: 0 to 89 deg." & vbCrLf & _
			"Altitude: 0 to 30000 ft above sea level." & vbCrLf & vbCrLf & _
			"Calculate for Day asks for a file and writes the day's hourly table " & _
			"(hours 4 to 20) and the day total." & vbCrLf & _
			"Calculate for Months asks for a file and writes the month by month summary " & _
			"for that day of each month." & vbCrLf & _
			"Excel output (csv) writes comma separated lines instead of fixed columns." & vbCrLf & vbCrLf & _
			"Angles in degrees, radiations in BTU/hr, day totals in BTU/day." & vbCrLf & _
			"1 BTU/hr-ft^2 = 3.152 W/m^2"
		'
		'btnOK
		'
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.Location = New System.Drawing.Point(184, 336)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(80, 24)
		Me.btnOK.TabIndex = 0
		Me.btnOK.Text = "OK"
		'
		'HelpForm
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(448, 368)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.txtHelp)
		Me.Name = "HelpForm"
		Me.Text = "Help"
		Me.ResumeLayout(False)

	End Sub

End Class
