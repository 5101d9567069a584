''' <summary>
''' Loads an hourly weather file into a fixed array and serves its records by hour index or by
''' calendar date. ReadTMYFile must run first: it keeps the first line as the header and parses each
''' later line by fixed character columns into wx, converting units as it goes. TMYrecForDate and
''' TMYrecIndexForDate turn month, day and hour into the 1-based index that TMYrec checks. WxAtIx
''' prints one stored record to the console.
''' </summary>
Public Class TMYcls
    Dim mTMYHeaderString As String
    ''' <summary>
    ''' Slot 0 holds a blank record so that hour records start at index 1; indexes 1 to 8760 cover
    ''' 24 hours for each of 365 days.
    ''' </summary>
    Dim wx(8761) As TMYstruc

    Function TMYrec(ByVal ix As Integer) As TMYstruc
        ' Outside 1 to 8760 the function ends without Return, so the caller gets a default
        ' TMYstruc with zero numbers and a Nothing WxNow.
        If ix >= 1 And ix <= 8760 Then
            Return wx(ix)
        End If
    End Function
    ''' <summary>
    ''' Scratch date shared by both date-lookup methods; each reads it right after setting it.
    ''' </summary>
    Dim aDate As Date
    Function TMYrecForDate(ByVal Month As Short, ByVal DayOfMonth As Short, ByVal Hr As Short) As TMYstruc
        ' 2001 is not a leap year, so 4 Nov is day 308 and maps to index (308-1)*24+Hr, e.g. 7369
        ' for hour 1.
        aDate = DateSerial(2001, Month, DayOfMonth)
        Dim DayOfYear As Integer = aDate.DayOfYear
        ' The clamp keeps the day within 1 to 365 if DateSerial rolls an out-of-range month or day
        ' into a neighbouring year.
        If DayOfYear > 365 Then DayOfYear = 365
        If DayOfYear < 1 Then DayOfYear = 1
        Return TMYrec(((DayOfYear - 1) * 24) + Hr)
    End Function
    Function TMYrecIndexForDate(ByVal Month As Short, ByVal DayOfMonth As Short, ByVal Hr As Short) As Integer
        aDate = DateSerial(2001, Month, DayOfMonth)
        Dim DayOfYear As Integer = aDate.DayOfYear
        If DayOfYear > 365 Then DayOfYear = 365
        If DayOfYear < 1 Then DayOfYear = 1
        ' Same arithmetic as TMYrecForDate, but the index is returned without the 1 to 8760 check
        ' that TMYrec applies.
        Return ((DayOfYear - 1) * 24) + Hr
    End Function
    Function TMYHeader() As String
        Return mTMYHeaderString
    End Function
    Sub FixMissingData()
    End Sub
    Function ReadTMYFile(ByVal FN As String) As Boolean
        Dim sr As IO.StreamReader
        Try
            sr = New IO.StreamReader(FN)
        Catch ex As Exception
            ' A failure to open is reported on the console and returned as False, and the array is
            ' left as it was.
            Console.WriteLine("TMYcls:ReadTMYFile: can't open TMY file: " & FN)
            Return False
        End Try
        ' The first line is kept whole as the header, and data lines start on the second line.
        mTMYHeaderString = sr.ReadLine
        Dim ix As Integer = 0
        wx(ix) = New TMYstruc
        ix += 1
        Dim s As String
        ' There is no Catch here: a short line or a non-numeric field throws out of the method
        ' after Finally closes the reader.
        Try
        Do
            s = sr.ReadLine
            If s Is Nothing Then
                'end of file
            Else
                ' Fields are cut at fixed character offsets and turned into numbers by implicit
                ' string conversion; the factors that follow rescale each raw value in place.
                wx(ix).Year = s.Substring(1, 2)
                wx(ix).Year += 1900
                wx(ix).Month = s.Substring(3, 2)
                wx(ix).Day = s.Substring(5, 2)
                wx(ix).Hour = s.Substring(7, 2)
                wx(ix).Ihorzext = s.Substring(9, 4)
                wx(ix).Ihorzext *= 0.317
                wx(ix).Idnext = s.Substring(13, 4)
                wx(ix).Idnext *= 0.317
                wx(ix).Ihorzglo = s.Substring(17, 4)
                wx(ix).Ihorzglo *= 0.317
                wx(ix).Idn = s.Substring(23, 4)
                wx(ix).Idn *= 0.317
                wx(ix).Ihorzdif = s.Substring(29, 4)
                wx(ix).Ihorzdif *= 0.317
                wx(ix).ILhorzglo = s.Substring(35, 4)
                wx(ix).ILhorzglo *= 100
                wx(ix).ILdn = s.Substring(41, 4)
                wx(ix).ILdn *= 100.0
                wx(ix).ILhorzdif = s.Substring(47, 4)
                wx(ix).ILhorzdif *= 100
                wx(ix).SkyCov = s.Substring(59, 2)
                wx(ix).Tdb = s.Substring(67, 4)
                ' The value is divided by 10 and then passed through the Celsius-to-Fahrenheit
                ' formula: raw -056 gives -5.6 and then 21.92.
                wx(ix).Tdb = wx(ix).Tdb / 10.0 * 1.8 + 32
                wx(ix).Tdp = s.Substring(73, 4)
                wx(ix).Tdp = wx(ix).Tdp / 10.0 * 1.8 + 32
                wx(ix).RH = s.Substring(79, 3)
                wx(ix).Patm = s.Substring(84, 4)
                wx(ix).Patm *= 0.0145
                wx(ix).WindDir = s.Substring(90, 3)
                wx(ix).WindSpd = s.Substring(95, 3)
                wx(ix).WindSpd = wx(ix).WindSpd / 10.0 * 2.237
                wx(ix).Viz = s.Substring(100, 4)
                wx(ix).Viz = wx(ix).Viz / 10.0 * 0.6214
                wx(ix).Ceil = s.Substring(106, 5)
                ' 77777 is stored as -1 rather than scaled, so callers can tell it apart from a
                ' converted value.
                If wx(ix).Ceil = 77777 Then
                    wx(ix).Ceil = -1
                Else
                    wx(ix).Ceil = wx(ix).Ceil * 3.281
                End If
                wx(ix).WxNow = s.Substring(113, 10)
                wx(ix).Precip = s.Substring(123, 3)
                wx(ix).Precip /= 25.4
                wx(ix).SnowDep = s.Substring(133, 3)
                wx(ix).SnowDep = wx(ix).SnowDep / 2.54
                wx(ix).LastSnow = s.Substring(138, 2)
                ' 99 is likewise stored as -1.
                If wx(ix).LastSnow = 99 Then wx(ix).LastSnow = -1
                ' ix advances only for a parsed line, so the last index filled equals the number
                ' of data lines.
                ix += 1
            End If
        Loop Until s Is Nothing
        Finally
            sr.Close()
        End Try
        Return True
    End Function
    Sub WxAtIx(ByVal ix As Integer)
        ' There is no range check here: ix 0 prints the blank placeholder record.
        With wx(ix)
            Console.WriteLine("Wx({0})", ix)
            Console.WriteLine("Year             {0,7}   ", .Year)
            Console.WriteLine("Month            {0,7}   ", .Month)
            Console.WriteLine("Day              {0,7}   ", .Day)
            Console.WriteLine("Hour             {0,10:F2} ", .Hour)
            Console.WriteLine("Ihorzext         {0,10:F2} ", .Ihorzext)
            Console.WriteLine("Idnext           {0,10:F2} ", .Idnext)
            Console.WriteLine("Ihorzglo         {0,10:F2} ", .Ihorzglo)
            Console.WriteLine("Idn              {0,10:F2} ", .Idn)
            Console.WriteLine("Ihorzdif         {0,10:F2} ", .Ihorzdif)
            Console.WriteLine("ILhorzglo        {0,7} ", .ILhorzglo)
            Console.WriteLine("ILdn             {0,7} ", .ILdn)
            Console.WriteLine("ILhorzdif        {0,7} ", .ILhorzdif)
            Console.WriteLine("SkiCov           {0,10:F2} ", .SkyCov)
            Console.WriteLine("Tdb              {0,10:F2} ", .Tdb)
            Console.WriteLine("Tdp              {0,10:F2} ", .Tdp)
            Console.WriteLine("RH               {0,7} ", .RH)
            Console.WriteLine("Patm             {0,10:F2} ", .Patm)
            Console.WriteLine("WindDir          {0,7} ", .WindDir)
            Console.WriteLine("WindSpd          {0,10:F2} ", .WindSpd)
            Console.WriteLine("Viz              {0,10:F2} ", .Viz)
            ' Ceil is rounded before printing, so the -1 marker prints as -1.
            Console.WriteLine("Ceil             {0,7} ", Math.Round(.Ceil))
            Console.WriteLine("WxNow            {0,10:F2} ", .WxNow)
            Console.WriteLine("Precip           {0,10:F2} ", .Precip)
            Console.WriteLine("SnowDep          {0,10:F2} ", .SnowDep)
            Console.WriteLine("LastSnow         {0,7} ", .LastSnow)
        End With
    End Sub
End Class
