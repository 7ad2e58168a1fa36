''' <summary>
''' Prints one byte count and one path through each size-formatting and path helper. The count, a
''' unit name matching a DiskUnits member, and the path come from the command line.
''' </summary>
Module Example

    Sub Main(ByVal Args() As String)
        'Usage: <bytes> <unit> <path>
        Dim Bytes As Long = Args(0)
        Dim Units As DiskUnits = [Enum].Parse(GetType(DiskUnits), Args(1))
        Dim Path As String = Args(2)

        Console.WriteLine(SmartDiskUnitsS(Bytes))
        Console.WriteLine(AsDiskUnits(Bytes, Units, 2) & " " & DiskUnitsAsText(Units, UnitLengthConstants.paLong))
        Console.WriteLine(CreateValidFilename(Path))
        Console.WriteLine(SquishPath(Path))
        Console.WriteLine(AddSeparator(Path))
        Console.WriteLine(RemoveSeparator(Path))
    End Sub

End Module
