Imports System.IO
Imports System.Text
Imports Xunit

' The window part: its forms, the day and month tables behind its buttons, and the plot file.
Public Class RadOnColTests

    ''' <summary>
    ''' Converts degrees to radians, so 45 * D is 45 degrees.
    ''' </summary>
    Private Const D As Single = RadOnCol.RadOnCol.RadPerDeg

    <Fact>
    Public Sub RadOnColFormOpensWithItsIconAndHelpFormWithItsText()
        Using form As New RadOnCol.RadOnColForm()
            Assert.NotNull(form.Icon)
            ' The form opens on month 6.
            Assert.Equal("6", form.txtMonth.Text)
        End Using
        Using help As New RadOnCol.HelpForm()
            Assert.Contains("3.152 W/m^2", help.txtHelp.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SunnyDayWritesTheHourTableAndReturnsTheDaySumsPerSquareFoot()
        Dim ms As New MemoryStream()
        ' This is 21 June at 45 degrees, with the table written to a memory stream.
        Dim rec As RadOnCol.RadOnCol.DayRec = RadOnCol.RadOnCol.SunnyDay(6, 21, 45 * D, 0, 2, 45 * D, 0, ms)
        Dim text As String() = Lines(Encoding.UTF8.GetString(ms.ToArray()))
        ' An hour row has 11 fields and a numeric first field. There must be 17 of them, for hours
        ' 4 through 20.
        Dim rows As String()() = text.Select(AddressOf Fields).Where(Function(f) f.Length = 11 AndAlso IsNumeric(f(0))).ToArray()
        Assert.Equal(Enumerable.Range(4, 17).Select(Function(h) CStr(h)), rows.Select(Function(r) r(0)))
        Dim total As String() = Fields(text.Single(Function(l) l.StartsWith("Day Total")))
        Assert.Equal(Math.Round(rec.IdnCum), Num(total(2)))
        ' The 17 rows are each rounded, so their sum may drift up to 9 from the total.
        Assert.InRange(Num(total(2)) - rows.Sum(Function(r) Num(r(3))), -9, 9)
        ' The printed collector totals are twice the returned sums.
        Assert.Equal(Math.Round(2 * rec.IcoldirCum), Num(total(6)))
        Assert.Equal(Math.Round(2 * (rec.IcoldirCum + rec.IcoldifCum)), Num(total(8)))

        ' Passing Nothing writes no table but must return an equal record.
        Assert.Equal(rec, RadOnCol.RadOnCol.SunnyDay(6, 21, 45 * D, 0, 2, 45 * D, 0, Nothing))

        ' csv is shared, so it is reset in Finally to keep other tests on the plain format.
        RadOnCol.RadOnCol.csv = True
        Try
            ms = New MemoryStream()
            RadOnCol.RadOnCol.SunnyDay(6, 21, 45 * D, 0, 2, 45 * D, 0, ms)
        Finally
            RadOnCol.RadOnCol.csv = False
        End Try
        text = Lines(Encoding.UTF8.GetString(ms.ToArray()))
        Assert.Equal(17, text.Count(Function(l) l.Split(","c).Length = 11 AndAlso IsNumeric(l.Split(","c)(0))))
        ' In CSV the label takes field 0, so IdnCum moves to field 3.
        Assert.Equal(Math.Round(rec.IdnCum), Num(text.Single(Function(l) l.StartsWith("Day Total,")).Split(","c)(3)))
    End Sub

    <Fact>
    Public Sub SunnyYearWritesTwelveMonthsAndTheirSum()
        Dim ms As New MemoryStream()
        RadOnCol.RadOnCol.SunnyYear(21, 45 * D, 0, 2, 45 * D, 0, ms)
        Dim text As String() = Lines(Encoding.UTF8.GetString(ms.ToArray()))
        ' A month row has 8 fields with day 21 second.
        Dim rows As String()() = text.Select(AddressOf Fields).Where(Function(f) f.Length = 8 AndAlso f(1) = "21").ToArray()
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(m) CStr(m)), rows.Select(Function(r) r(0)))
        Dim sum As String() = Fields(text.Single(Function(l) l.StartsWith("Sum")))
        For c As Integer = 1 To 6
            ' The loop variable is copied so each lambda sees its own column. Sum field c lines up
            ' with row field c + 1, because rows carry both a month and a day.
            Dim col As Integer = c
            Assert.InRange(Num(sum(col)) - rows.Sum(Function(r) Num(r(col + 1))), -6, 6)
        Next
    End Sub

    <Fact>
    Public Sub DoPlotWritesTheHeaderThenEachRunWithItsPoints()
        Dim plot As New RadOnCol.PlotFileCls()
        plot.Title = "Sun"
        plot.Xaxis(0, 24, 2, "Hour")
        plot.Yaxis(0, 300, 50, "Idn")
        Dim a As New RadOnCol.RunCls("a", 1, 2, 3)
        a.Add(1, 10)
        a.Add(2, 20)
        Dim b As New RadOnCol.RunCls()
        b.Label = "b"
        b.Add(5, 50)
        plot.AddRun(a)
        plot.AddRun(b)
        Dim fileName As String = Path.Combine(NewTempFolder(), "plot.txt")
        plot.DoPlot(fileName)
        ' The layout is title, x label, x range, y label, y range, then for each run its label,
        ' symbol, line style, colour and points. Run b keeps the defaults 0 0 0.
        Assert.Equal({"Sun", "Hour", "0 24 2", "Idn", "0 300 50", "Run: a", "1 2 3", "1 10", "2 20", "Run: b", "0 0 0", "5 50"}, _
                     File.ReadAllLines(fileName))
    End Sub

    <Fact>
    Public Sub RunClsAndPlotFileClsKeepTheirLimits()
        Dim run As New RadOnCol.RunCls()
        run.Symbol = 10
        run.LineStyle = 11
        run.Color = -1
        ' Symbol 10 is kept. LineStyle 11 and Color -1 are rejected and stay 0.
        Assert.Equal({10S, 0S, 0S}, {run.Symbol, run.LineStyle, run.Color})
        For i As Integer = 1 To 201
            run.Add(i, i)
        Next
        ' The 201st point is dropped.
        Assert.Equal(200, run.NoPoints)

        Dim plot As New RadOnCol.PlotFileCls()
        For i As Integer = 1 To 26
            plot.AddRun(New RadOnCol.RunCls("r" & i, 0, 0, 0))
        Next
        Dim fileName As String = Path.Combine(NewTempFolder(), "plot.txt")
        plot.DoPlot(fileName)
        Dim runs As String() = File.ReadAllLines(fileName).Where(Function(l) l.StartsWith("Run: ")).ToArray()
        ' Only 25 runs are written, the last being r25, so the 26th is dropped.
        Assert.Equal(25, runs.Length)
        Assert.Equal("Run: r25", runs.Last())
    End Sub

End Class
