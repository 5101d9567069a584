Imports System.IO
Imports Xunit

' Each console program's Main, run as its README start runs it, on input the test makes.
Public Class ProgramTests

    <Fact>
    Public Sub TestColPrintsTheHoursOfTheDayAndTheirQoutSum()
        ' The program reads no input here, because RunMain closes the console input, so the test
        ' sees only what it prints.
        Dim text As String() = Lines(RunMain(AddressOf CollectorCls.TestCol.Main))
        ' The first line is a header. The next 13 lines are the rows for hours 6 through 18, split
        ' on spaces.
        Dim rows As String()() = text.Skip(1).Take(13).Select(AddressOf Fields).ToArray()
        Assert.Equal(Enumerable.Range(6, 13).Select(Function(h) CStr(h)), rows.Select(Function(r) r(0)))
        ' Column 4 must read 0 in the first row (hour 6) and in the last row (hour 18).
        Assert.Equal("0", rows(0)(4))
        Assert.Equal("0", rows(12)(4))
        Assert.StartsWith("Qout sum for day", text(14))
        ' Each row is printed rounded, so the day total may differ from the sum of the printed
        ' rows by a few units.
        Assert.InRange(Num(Fields(text(14)).Last()) - rows.Sum(Function(r) Num(r(4))), -7, 7)
    End Sub

    <Fact>
    Public Sub OutHouseWritesTheSeasonReportOrSaysItCannotReadTheWeather()
        ' With an empty folder there is no weather file, so Main must report that and write no
        ' report.
        Dim folder As String = NewTempFolder()
        Assert.Contains("Could not find or read the TMY Weather file", RunMainIn(folder, AddressOf OHSim.OutHouse.Main))
        Assert.False(File.Exists(Path.Combine(folder, "FPColSelAbsorbOut.txt")))

        WriteTmyYear(Path.Combine(folder, "Billings.TM2"))
        ' OHlist belongs to the type, not to one run, so it is emptied before the run whose report
        ' is checked.
        OHSim.OutHouse.OHlist.Clear()
        RunMainIn(folder, AddressOf OHSim.OutHouse.Main)
        Dim report As String() = File.ReadAllLines(Path.Combine(folder, "FPColSelAbsorbOut.txt"))
        ' The made-up year gives month lines only for January to March and October to December,
        ' plus exactly one year line.
        Assert.Equal({1, 2, 3, 10, 11, 12}, report.Where(Function(l) l.StartsWith("M ")).Select(Function(l) CInt(Fields(l)(1))))
        Assert.Single(report.Where(Function(l) l.StartsWith("Y ")))
        For Each sample As String() In {New String() {"Warmish fall day", "  10     9"}, New String() {"Very Cold", "  12    10"}}
            Dim at As Integer = Array.FindIndex(report, Function(l) l.StartsWith(sample(0)))
            ' The 24 hour lines start three lines after each sample title, and each must carry the
            ' sample's month and day. The day line follows them at offset 27.
            Assert.All(report.Skip(at + 3).Take(24), Sub(l) Assert.StartsWith("H" & sample(1), l))
            Assert.StartsWith("D" & sample(1), report(at + 27))
        Next
    End Sub

    <Fact>
    Public Sub TMYtestPrints4NovFromTheParentFolderOrSaysBadFile()
        Dim folder As String = NewTempFolder()
        ' The program runs from a subfolder, and the weather file is written to the parent folder.
        Dim work As String = Directory.CreateDirectory(Path.Combine(folder, "run")).FullName
        Assert.Contains("bad tmy file", RunMainIn(work, AddressOf TMYwx.TMYtest.Main))

        WriteTmyYear(Path.Combine(folder, "Billings.TM2"))
        Dim text As String() = Lines(RunMainIn(work, AddressOf TMYwx.TMYtest.Main))
        Dim rows As String()() = text.Where(Function(l) l.StartsWith("  11    4")).Select(AddressOf Fields).ToArray()
        ' The rows for 4 November must list hours 1 to 24 in the third field.
        Assert.Equal(Enumerable.Range(1, 24).Select(Function(h) CStr(h)), rows.Select(Function(r) r(2)))
        Dim tdb As Double() = rows.Select(Function(r) Num(r(3))).ToArray()
        ' The made-up Tdb is hr - 10, so the summary must show Low -9.0, High 14.0 and Avg 2.5,
        ' built with the same format.
        Assert.Equal(String.Format("Tdb: Low{0,5:F1}  High{1,5:F1}  Avg{2,5:F1}", tdb.Min(), tdb.Max(), tdb.Average()), _
                     text.Single(Function(l) l.StartsWith("Tdb:")))
    End Sub

    <Fact>
    Public Sub SunTest1PrintsThe21AprSunTheMonthTablesAndTheYearTotals()
        ' Global makes SunCls resolve as the root namespace rather than the SunCls class.
        Dim text As String() = Lines(RunMain(AddressOf Global.SunCls.SunTest1.Main))
        Assert.Equal("Sun Object:", text(0))
        ' 21 April 2001 is day 31 + 28 + 31 + 21 = 111, since 2001 is not a leap year.
        Assert.StartsWith("Date, DayOfYr            4 21 2001      DOY  111", text(1))
        Assert.Equal(12, text.Count(Function(l) l.StartsWith("Month Hr")))
        ' A month row is the line right after a "  Month    Day" header.
        Dim months As String()() = text.Where(Function(l, i) i > 0 AndAlso text(i - 1).StartsWith("  Month    Day")).Select(AddressOf Fields).ToArray()
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(m) CStr(m)), months.Select(Function(r) r(0)))
        Dim years As String() = text.Where(Function(l) l.StartsWith("APROXIMATE")).ToArray()
        Assert.Equal(3, years.Length)
        ' The first yearly figure must be within 200 of 30 times the sum of the monthly daily
        ' values.
        Assert.InRange(Num(Fields(years(0)).Last()) - 30 * months.Sum(Function(r) Num(r(2))), -200, 200)
    End Sub

    <Fact>
    Public Sub SunDriverPrintsTheSunAndWritesThePanelComparisonToOutTxt()
        Dim folder As String = NewTempFolder()
        ' SunDriver.exe is loaded from the test output folder, and its Main is called through
        ' reflection.
        Dim driver As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SunDriver.exe"))
        Dim text As String() = Lines(RunMainIn(folder, Sub() driver.GetType("SunCls.SunDriver").GetMethod("Main").Invoke(Nothing, Nothing)))
        Assert.Equal("Sun Object:", text(0))
        Dim out As String() = File.ReadAllLines(Path.Combine(folder, "out.txt"))
        Assert.Equal(12, out.Count(Function(l) l.StartsWith("Month Hr")))
        Dim months As String()() = out.Where(Function(l, i) i > 0 AndAlso out(i - 1).StartsWith(" Month   Day")).Select(AddressOf Fields).ToArray()
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(m) CStr(m)), months.Select(Function(r) r(0)))
        ' The last line of out.txt starts with IcumYr. Its fields 2 and 5 are checked against 30
        ' times the sums of columns 2 and 3 of the month rows.
        Dim year As String() = Fields(out.Last())
        Assert.Equal("IcumYr", year(0))
        Assert.InRange(Num(year(2)) - 30 * months.Sum(Function(r) Num(r(2))), -200, 200)
        Assert.InRange(Num(year(5)) - 30 * months.Sum(Function(r) Num(r(3))), -200, 200)
    End Sub

End Class
