''' <summary>
''' Holds one hour of weather exactly as ReadTMYFile leaves it, with every value already rescaled;
''' Ceil and LastSnow use -1 for their sentinel inputs.
''' </summary>
Public Structure TMYstruc
    Public Year As Short
    Public Month As Single
    Public Day As Short
    Public Hour As Short
    Public Ihorzext As Single
    Public Idnext As Single
    Public Ihorzglo As Single
    Public Idn As Single
    Public Ihorzdif As Single
    ''' <summary>
    ''' The three IL fields hold the raw column value times 100.
    ''' </summary>
    Public ILhorzglo As Single
    Public ILdn As Single
    Public ILhorzdif As Single
    Public SkyCov As Short
    Public Tdb As Single
    Public Tdp As Single
    Public RH As Short
    Public Patm As Single
    Public WindDir As Short
    Public WindSpd As Single
    Public Viz As Single
    Public Ceil As Single
    Public WxNow As String
    Public Precip As Single
    Public SnowDep As Single
    Public LastSnow As Short
End Structure
