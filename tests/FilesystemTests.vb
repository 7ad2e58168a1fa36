''' <summary>
''' Pins exact outputs of the size-formatting and path helpers: separator handling, path shortening,
''' unit conversion and rounding, automatic unit choice, unit names and filename cleaning.
''' </summary>
Public Class FilesystemTests

    <Fact>
    Public Sub SeparatorIsAddedOnceAndRemoved()
        Assert.Equal("C:\a\", AddSeparator("C:\a"))
        ' Extra trailing separators collapse to a single one.
        Assert.Equal("C:\a\", AddSeparator("C:\a\\"))
        Assert.Equal("C:\a", RemoveSeparator("C:\a\\\"))
    End Sub

    <Fact>
    Public Sub SquishPathKeepsFirstTwoPartsAndLast()
        ' The drive and first folder stay, the middle folders become an ellipsis, and the file
        ' name stays.
        Assert.Equal("C:\a\...\d.txt", CStr(SquishPath("C:\a\b\c\d.txt")))
        Assert.Equal("C:\d.txt", CStr(SquishPath("C:\d.txt")))
    End Sub

    <Fact>
    Public Sub SquishPathWithoutSeparatorThrows()
        ' With no separator in the path, the call throws instead of returning the input.
        Assert.Throws(Of IndexOutOfRangeException)(Function() SquishPath("file.txt"))
    End Sub

    <Fact>
    Public Sub AsDiskUnitsConvertsAndRounds()
        Assert.Equal(1.5, CDbl(AsDiskUnits(1536, DiskUnits.Kilobytes)))
        ' 5000000 / 1048576 = 4.768..., which rounds to 4.77 at two decimals.
        Assert.Equal(4.77, CDbl(AsDiskUnits(5000000, DiskUnits.Megabytes, 2)))
    End Sub

    <Fact>
    Public Sub UnitOutsideEnumGivesZeroAndNoName()
        Assert.Equal(0.0, CDbl(AsDiskUnits(1536, CType(9, DiskUnits))))
        Assert.Equal("", DiskUnitsAsText(CType(9, DiskUnits), UnitLengthConstants.paShort))
    End Sub

    ''' <summary>
    ''' Decimals shrink as the value grows: 1000/1024 = 0.977 gives 0.98 KB, 15000/1024 = 14.65
    ''' gives 14.6, and 200000/1024 = 195.3 gives 195; 1000 bytes already switches to kilobytes.
    ''' </summary>
    <Theory>
    <InlineData(500L, "500", DiskUnits.Bytes)>
    <InlineData(1000L, "0.98", DiskUnits.Kilobytes)>
    <InlineData(15000L, "14.6", DiskUnits.Kilobytes)>
    <InlineData(200000L, "195", DiskUnits.Kilobytes)>
    <InlineData(1048576L, "1", DiskUnits.Megabytes)>
    <InlineData(1649267441664L, "1.5", DiskUnits.Terabytes)>
    Public Sub SmartDiskUnitsPicksUnitAndDecimals(Bytes As Long, Expected As String, ExpectedUnits As DiskUnits)
        ' Receives the chosen unit through the second argument.
        Dim Units As DiskUnits
        Assert.Equal(Expected, SmartDiskUnits(Bytes, Units))
        Assert.Equal(ExpectedUnits, Units)
    End Sub

    <Fact>
    Public Sub SmartDiskUnitsSAppendsShortName()
        Assert.Equal("1.5 KB", SmartDiskUnitsS(1536))
    End Sub

    <Fact>
    Public Sub DiskUnitsAsTextGivesShortAndLongNames()
        Assert.Equal("GB", DiskUnitsAsText(DiskUnits.Gigabytes, UnitLengthConstants.paShort))
        Assert.Equal("bytes", DiskUnitsAsText(DiskUnits.Bytes, UnitLengthConstants.paShort))
        Assert.Equal("Gigabytes", DiskUnitsAsText(DiskUnits.Gigabytes, UnitLengthConstants.paLong))
    End Sub

    <Fact>
    Public Sub CreateValidFilenameKeepsDriveColonOnly()
        ' Only the colon after the drive letter survives; other invalid characters become
        ' underscores by default.
        Assert.Equal("C:\a_b\c\d_.txt", CStr(CreateValidFilename("C:\a:b\c\d?.txt")))
    End Sub

    <Fact>
    Public Sub CreateValidFilenameUsesGivenCharacter()
        Assert.Equal("C:\a-b-c-d-e-f-g-h-i\j", CStr(CreateValidFilename("C:\a/b*c?d""e<f>g|h:i\j", "-"c)))
    End Sub

End Class
