''' <summary>
''' The rules of ScanDependancysLoneIDsAndReflexives that the job tests take only as a whole.
''' </summary>
Public Class H2MapTests

    <Fact>
    Sub Scan_ListsNoZeroID_NullForMinusOne_LoneIDs_AndOnlyPointersInsideTheTag()
        Dim Map As New Elritix.H2Map.Halo2Map
        Map.MapLocation = TestMap.Write()
        Map.LoadH2Map()
        Map.ScanDependancysLoneIDsAndReflexives(1, New ProgressBar)
        IO.File.Delete(Map.MapLocation)
        'The word at &H920 is a class with ID 0, and the pointer at &H938 lands in the next tag.
        Assert.Equal(Of Int64)({&H900, &H910}, Map.H2Dependancy.Skip(1).Select(Function(D) D.OffsetFound))
        Assert.Equal("Null", Map.H2Dependancy(2).TagPath)
        Assert.Equal(&H928, Map.H2LoneID(1).OffsetFound)
        Assert.Equal("bitm", Map.H2LoneID(1).TagClass)
        Assert.Equal(Of Int64)({&H930}, Map.H2Reflexive.Skip(1).Select(Function(R) R.Location))
    End Sub
End Class
