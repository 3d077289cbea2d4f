' Declares the shell call that reads a drive's space, plus helpers that format byte counts and
' scale a value to a share of a maximum.
Option Strict Off
Option Explicit On
Module modMain
    Public Declare Function SHGetDiskFreeSpace Lib "shell32" Alias "SHGetDiskFreeSpaceA" (ByVal pszVolume As String, ByRef pqwFreeCaller As Long, ByRef pqwTot As Long, ByRef pqwFree As Long) As Integer
    Public Function PrettyBytes(ByRef nBytes As Decimal) As String
        ' Ranges overlap at their bounds and the first match wins, so exactly 1024 reads "1024
        ' bytes" and 1536 reads "1.5 Kb".
        Select Case nBytes
            Case 0 To 1024
                PrettyBytes = nBytes & " bytes"
            Case 1024 To 1048576
                PrettyBytes = System.Math.Round(nBytes / 1024, 2) & " Kb"
            Case 1048576 To 1073741824
                PrettyBytes = System.Math.Round(nBytes / 1048576, 2) & " Mb"
            Case 1073741824 To 1099511627776D
                PrettyBytes = System.Math.Round(nBytes / 1073741824, 2) & " Gb"
            Case Is > 1099511627776D
                PrettyBytes = System.Math.Round(nBytes / 1099511627776D, 2) & " Tb"
        End Select
    End Function
    Public Function Prop(ByRef nInVal As Long, ByRef nInMax As Long, ByRef nOutMax As Integer) As Single
        ' Scales nInVal into the range 0 to nOutMax, rounded to two places: 25 of 100 scaled to
        ' 1000 gives 250.
        Prop = System.Math.Round(nInVal * nOutMax / nInMax, 2)
    End Function
End Module
