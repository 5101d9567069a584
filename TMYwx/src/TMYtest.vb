''' <summary>
''' Console driver that loads Billings.TM2, prints an hourly table for one date with the day's low,
''' high and mean of Tdb, and then waits for Enter.
''' </summary>
Module TMYtest
    Dim TMY As New TMYcls
    Sub ADay(ByVal Month As Short, ByVal Day As Short)
        Console.WriteLine("Hourly summary of TMY for month/day: " & Month & "/" & Day)
        Console.WriteLine(TMY.TMYHeader)
        Console.WriteLine()
        Console.WriteLine("Month Day     Hr   Tdb    Idn  SkyCov Precip")
        Dim wx As TMYstruc
        Dim dn As Single = 0
        ' Start values of -500 and 500 let the first hour set both high and low.
        Dim high As Single = -500
        Dim low As Single = 500
        Dim Tsum As Single = 0.0
        For Hr As Short = 1 To 24
            wx = TMY.TMYrecForDate(Month, Day, Hr)
            If wx.Tdb < low Then low = wx.Tdb
            If wx.Tdb > high Then high = wx.Tdb
            If wx.Idn > dn Then dn = wx.Idn
            Tsum += wx.Tdb
            Console.WriteLine("{0,4} {1,4}   {2,4} {3,5:F1} {4,6:F1}  {5,4}   {6,6:F2} ", wx.Month, wx.Day, wx.Hour, wx.Tdb, wx.Idn, wx.SkyCov, wx.Precip)
        Next Hr
        Console.WriteLine()
        Console.WriteLine("Tdb: Low{0,5:F1}  High{1,5:F1}  Avg{2,5:F1}", low, high, Tsum / 24.0)
    End Sub
    Sub Main()
        ' Moves the working directory up one level, so the relative file name is opened from
        ' there.
        My.Computer.FileSystem.CurrentDirectory = IO.Directory.GetParent(My.Computer.FileSystem.CurrentDirectory).FullName
        If TMY.ReadTMYFile("Billings.TM2") = False Then
            Console.WriteLine("bad tmy file")
        Else
            ADay(11, 4) '4 Nov
        End If
        Dim xx As New TMYstruc
        xx = TMY.TMYrecForDate(11, 3, 3)
        ' 12/31 hour 24 works out to (365-1)*24+24 = 8760, the last valid record.
        Dim recN As Integer = TMY.TMYrecIndexForDate(12, 31, 24)
        Console.ReadLine()
    End Sub

End Module
