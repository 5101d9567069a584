' Reads a date, collector tilt and azimuth, area, latitude and altitude from text boxes and
' converts the angles from degrees to radians. It then asks for a save file and passes the open
' stream to RadOnCol.SunnyDay for a single date or to RadOnCol.SunnyYear for monthly output. A
' checkbox sets the shared RadOnCol.csv flag, which stays set until the box is toggled again.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO


Public Class RadOnColForm

	''' <summary>
	''' Multiplying degrees by this gives radians, so 45 deg becomes about 0.785, and the later
	''' range checks compare against radian limits.
	''' </summary>
	Private Const DegToRad As Double = Math.PI / 180

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub


	Private Sub btnSunnyDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSunnyDay.Click

		Dim outfileh As IO.Stream
		Dim SaveFileDialog1 As New SaveFileDialog
		Dim month As Short
		Dim day As Short
		Dim lat, area, tilt, azimuth, alt As Double

		' Val reads only a leading number and yields 0 for non-numeric text, so such input fails
		' the 1 to 12 check.
		month = Val(txtMonth.Text)

		If month < 1 Or month > 12 Then
			MsgBox("Month must be a number from 1 to 12")
			Exit Sub
		End If

		day = Val(txtDay.Text)
		If day < 1 Or day > 31 Then
			MsgBox("Day must be a number from 1 to 31")
			Exit Sub
		End If

		tilt = Val(txtTilt.Text) * DegToRad
		' The upper limit is converted the same way, so 90 deg becomes PI/2.
		If tilt < 0.0# Or tilt > 90.0# * DegToRad Then
			MsgBox("Tilt must be a number from 0 to 90 deg")
			Exit Sub
		End If

		azimuth = Val(txtAzimuth.Text) * DegToRad
		If azimuth < -180.0# * DegToRad Or azimuth > 180.0# * DegToRad Then
			MsgBox("Azimuth must be a number from -180 to +180 deg")
			Exit Sub
		End If

		area = Val(txtArea.Text)
		If area <= 0.0 Then
			MsgBox("Area must be a positive number")
			Exit Sub
		End If

		lat = Val(txtLatitude.Text) * DegToRad
		' Only latitudes from 0 to 89 deg are accepted.
		If (lat > 89.0 * DegToRad) Or (lat < 0.0) Then
			MsgBox("Latitude must be a number from 0  to 89 deg")
			Exit Sub
		End If

		alt = Val(txtAltitude.Text)
		If alt < 0 Or alt > 30000.0 Then
			MsgBox("Altitude must be a number from 0 to 30000 ft")
			Exit Sub
		End If

		SaveFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
		' FilterIndex counts from 1, so 2 picks "All files".
		SaveFileDialog1.FilterIndex = 2
		SaveFileDialog1.RestoreDirectory = True
		If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
			outfileh = SaveFileDialog1.OpenFile
			If Not (outfileh Is Nothing) Then
				' The stream is closed here after the call returns.
				RadOnCol.SunnyDay(month, day, tilt, azimuth, area, lat, alt, outfileh)
				outfileh.Close()
			End If
		End If

	End Sub

	Private Sub btnMonthCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonthCalc.Click

		Dim outfileh As IO.Stream
		Dim SaveFileDialog1 As New SaveFileDialog
		Dim day As Short
		Dim lat, area, tilt, azimuth, alt As Double

		' This handler reads the same fields but not the month, and passes them on without the
		' range checks done for a single date.
		day = Val(txtDay.Text)

		tilt = Val(txtTilt.Text) * DegToRad
		azimuth = Val(txtAzimuth.Text) * DegToRad
		area = Val(txtArea.Text)
		lat = Val(txtLatitude.Text) * DegToRad
		alt = Val(txtAltitude.Text)

		SaveFileDialog1.Title = "Pick File For Monthly Output"
		SaveFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
		SaveFileDialog1.FilterIndex = 2
		SaveFileDialog1.RestoreDirectory = True
		If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
			outfileh = SaveFileDialog1.OpenFile
			If Not (outfileh Is Nothing) Then
				RadOnCol.SunnyYear(day, tilt, azimuth, area, lat, alt, outfileh)
				outfileh.Close()
			End If
		End If

	End Sub

	Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

		Dim frmHelp As New HelpForm
		' Opened modally with this form as owner.
		frmHelp.ShowDialog(Me)

	End Sub

	Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
		If CheckBox1.Checked Then
			RadOnCol.csv = True
		Else
			RadOnCol.csv = False
		End If
	End Sub
End Class
