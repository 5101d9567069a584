Imports System.IO
Imports Xunit

' The programs share the console and the working folder, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers

    ' Runs a program's Main with its output captured and its input closed (ReadLine gives Nothing).
    Function RunMain(ByVal main As Action) As String
        Dim oldOut As TextWriter = Console.Out
        Dim oldIn As TextReader = Console.In
        Dim sw As New StringWriter()
        Console.SetOut(sw)
        Console.SetIn(New StringReader(""))
        Try
            main()
        Finally
            Console.SetOut(oldOut)
            Console.SetIn(oldIn)
        End Try
        Return sw.ToString()
    End Function

    ' Runs Main with the given working folder, then puts the old one back.
    Function RunMainIn(ByVal folder As String, ByVal main As Action) As String
        Dim oldDir As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(folder)
        Try
            Return RunMain(main)
        Finally
            Directory.SetCurrentDirectory(oldDir)
        End Try
    End Function

    Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Function Lines(ByVal text As String) As String()
        Return text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
    End Function

    Function Fields(ByVal line As String) As String()
        Return line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' A number as the programs print it (F0 or N0 in the current culture).
    Function Num(ByVal field As String) As Double
        Return Double.Parse(field, Globalization.NumberStyles.Any)
    End Function

    ' Writes a made-up TMY2 year: a header line, then 8760 hourly lines with the fields in the
    ' columns that TMYcls.ReadTMYFile reads. Every day has Idn 600 and diffuse 60 W/m^2 from hour 7
    ' to 17, Tdb hr - 10 deg C, wind 5.2 m/s and 1000 mbar; even hours carry the Ceil 77777 and
    ' LastSnow 99 sentinels, odd hours Ceil 3281 and LastSnow 5.
    Sub WriteTmyYear(ByVal fileName As String)
        Using w As New StreamWriter(fileName)
            w.WriteLine(" 99999 TESTTOWN")
            For i As Integer = 0 To 8759
                Dim d As Date = New Date(2001, 1, 1).AddDays(i \ 24)
                Dim hr As Integer = i Mod 24 + 1
                Dim c As Char() = New String("0"c, 142).ToCharArray()
                Put(c, 1, 2, 1)
                Put(c, 3, 2, d.Month)
                Put(c, 5, 2, d.Day)
                Put(c, 7, 2, hr)
                Put(c, 23, 4, If(hr >= 7 And hr <= 17, 600, 0))
                Put(c, 29, 4, If(hr >= 7 And hr <= 17, 60, 0))
                Put(c, 67, 4, 10 * hr - 100)
                Put(c, 84, 4, 1000)
                Put(c, 95, 3, 52)
                Put(c, 106, 5, If(hr Mod 2 = 0, 77777, 3281))
                Put(c, 138, 2, If(hr Mod 2 = 0, 99, 5))
                w.WriteLine(New String(c))
            Next
        End Using
    End Sub

    Private Sub Put(ByVal c As Char(), ByVal offset As Integer, ByVal width As Integer, ByVal value As Integer)
        CStr(value).PadLeft(width).CopyTo(0, c, offset, width)
    End Sub

End Module
