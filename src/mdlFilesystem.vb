Public Module mdlFilesystem

    Public Enum DiskUnits
        Bytes
        Kilobytes
        Megabytes
        Gigabytes
        Terabytes
    End Enum

    Public Enum UnitLengthConstants
        paShort
        paLong
    End Enum

    Public Const PathSeparator As String = "\"

    Function AddSeparator(ByVal Path As String) As String
        'Add a path separator
        Return RemoveSeparator(Path) & PathSeparator
    End Function

    Function RemoveSeparator(ByVal Path As String) As String
        'Remove trailing separator
        While Right(Path, 1) = PathSeparator
            Path = Left(Path, Len(Path) - 1)
        End While
        Return Path
    End Function

    Function SquishPath(ByVal Path As String)
        'Grab the first and last elements of a path for our needs
        Dim e() As String = Split(Path, PathSeparator)
        ' Path must contain at least one separator, otherwise e(1) is out of range. "C:\a\b\c.txt"
        ' becomes "C:\a\...\c.txt".
        ' A path with one separator, such as "C:\c.txt", is returned as it is.
        If e.Length = 2 Then Return Path
        Return e(0) & PathSeparator & e(1) & "\...\" & e(e.Length - 1)
    End Function

    Function AsDiskUnits(ByVal Bytes As Long, ByVal Units As DiskUnits, Optional ByVal RoundTo As Integer = 1)
        'Convert byte type to a numerical amount of disk units
        On Error Resume Next
        Dim r As Double 'Return value

        Select Case Units
            'Change to disk units
            Case DiskUnits.Bytes
                r = Bytes
            Case DiskUnits.Kilobytes
                r = Bytes / 1024
            Case DiskUnits.Megabytes
                r = Bytes / 1024 / 1024
            Case DiskUnits.Gigabytes
                r = Bytes / 1024 / 1024 / 1024
            Case DiskUnits.Terabytes
                r = Bytes / 1024 / 1024 / 1024 / 1024
        End Select

        ' RoundTo is the number of decimal places, so 1536 bytes in kilobytes gives 1.5. A Units
        ' value outside the enum leaves r at 0.
        Return Math.Round(r, RoundTo)

    End Function

    Function SmartDiskUnits(ByVal Bytes As Long, ByRef RetUnits As DiskUnits) As String
        'Smart-convert bytes to a human-readable amount
        On Error Resume Next
        ' Below 0.9 KB the plain byte count is returned with no decimals.
        Dim StrVal As String = Bytes 'Return string with units appended

        'Don't show partial bytes
        RetUnits = DiskUnits.Bytes
        ' Checks run from smallest to largest, and each later match overwrites the earlier result,
        ' so the last threshold passed picks the unit and decimals. Reordering them changes the
        ' output. A unit is used once the value passes 0.9 of it, so 1000 bytes gives 0.98 KB.
        If Bytes / 1024 > 0.9 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Kilobytes, 2)
            RetUnits = DiskUnits.Kilobytes
        End If
        If Bytes / 1024 > 10 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Kilobytes, 1)
            RetUnits = DiskUnits.Kilobytes
        End If
        If Bytes / 1024 > 100 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Kilobytes, 0)
            RetUnits = DiskUnits.Kilobytes
        End If
        If Bytes / 1024 / 1024 > 0.9 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Megabytes, 2)
            RetUnits = DiskUnits.Megabytes
        End If
        If Bytes / 1024 / 1024 > 10 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Megabytes, 1)
            RetUnits = DiskUnits.Megabytes
        End If
        If Bytes / 1024 / 1024 > 100 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Megabytes, 0)
            RetUnits = DiskUnits.Megabytes
        End If
        If Bytes / 1024 / 1024 / 1024 > 0.9 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Gigabytes, 2)
            RetUnits = DiskUnits.Gigabytes
        End If
        If Bytes / 1024 / 1024 / 1024 > 10 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Gigabytes, 1)
            RetUnits = DiskUnits.Gigabytes
        End If
        If Bytes / 1024 / 1024 / 1024 > 1024 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Gigabytes, 0)
            RetUnits = DiskUnits.Gigabytes
        End If

        If Bytes / 1024 / 1024 / 1024 / 1024 > 0.9 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Terabytes, 2)
            RetUnits = DiskUnits.Terabytes
        End If
        If Bytes / 1024 / 1024 / 1024 / 1024 > 10 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Terabytes, 1)
            RetUnits = DiskUnits.Terabytes
        End If
        If Bytes / 1024 / 1024 / 1024 / 1024 > 1024 Then
            StrVal = AsDiskUnits(Bytes, DiskUnits.Terabytes, 0)
            RetUnits = DiskUnits.Terabytes
        End If

        Return StrVal
    End Function

    Function SmartDiskUnitsS(ByVal Bytes As Long) As String
        'Rig the two functions together
        Dim Amount As Double
        Dim Units As DiskUnits
        ' The string from SmartDiskUnits is converted to Double here, so 1536 bytes gives "1.5
        ' KB".
        Amount = SmartDiskUnits(Bytes, Units)
        Return Amount & " " & DiskUnitsAsText(Units, UnitLengthConstants.paShort)
    End Function

    Function DiskUnitsAsText(ByVal Units As DiskUnits, ByVal mode As UnitLengthConstants) As String
        'Take a human-readable disk units type and convert it to an easily readable form
        'Modes: paShort = "MB", "KB", "GB", "TB", "bytes"
        '       paLong = "Megabytes", "Kilobytes", "Gigabytes", "Terabytes", "Bytes"
        Dim r As String = ""
        Select Case Units
            'Change to disk units
            Case DiskUnits.Bytes
                r = "Bytes"
            Case DiskUnits.Kilobytes
                r = "Kilobytes"
            Case DiskUnits.Megabytes
                r = "Megabytes"
            Case DiskUnits.Gigabytes
                r = "Gigabytes"
            Case DiskUnits.Terabytes
                r = "Terabytes"
        End Select
        ' Short names are mapped from the long ones, so both Select blocks must use the same
        ' spellings. An unknown unit returns "".
        If mode = UnitLengthConstants.paShort Then
            Select Case r
                Case "Bytes"
                    r = "bytes"
                Case "Kilobytes"
                    r = "KB"
                Case "Megabytes"
                    r = "MB"
                Case "Gigabytes"
                    r = "GB"
                Case "Terabytes"
                    r = "TB"
            End Select
        End If
        Return r
    End Function

    Function CreateValidFilename(ByVal Path As String, Optional ByVal ReplaceChar As Char = "_"c)
        'Make a given path valid to use as a filename
        ' Splitting on the separator leaves backslashes in place, and only the characters below
        ' are replaced inside each segment.
        Dim Seg() As String = Split(Path, PathSeparator)
        Dim ThisSeg As String
        For i As Integer = 0 To Seg.Length - 1
            ThisSeg = Seg(i)
            ThisSeg = Replace(ThisSeg, "/", ReplaceChar)
            ThisSeg = Replace(ThisSeg, "*", ReplaceChar)
            ThisSeg = Replace(ThisSeg, "?", ReplaceChar)
            ThisSeg = Replace(ThisSeg, """", ReplaceChar)
            ThisSeg = Replace(ThisSeg, "<", ReplaceChar)
            ThisSeg = Replace(ThisSeg, ">", ReplaceChar)
            ThisSeg = Replace(ThisSeg, "|", ReplaceChar)
            ' A segment of exactly two characters ending in a colon, such as the drive "C:", keeps
            ' its colon. Colons elsewhere, as in "a:b", become the replacement character.
            If Mid(ThisSeg, 2) = ":" Then
                ThisSeg = Left(ThisSeg, 2) & Replace(ThisSeg, ":", ReplaceChar, 3)
            Else
                ThisSeg = Replace(ThisSeg, ":", ReplaceChar)
            End If
            Seg(i) = ThisSeg
        Next i
        Return Join(Seg, PathSeparator)
    End Function

End Module
