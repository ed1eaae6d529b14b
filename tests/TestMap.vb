''' <summary>
''' Writes a small map in the layout H2Map reads: four tags, and in the scenario's meta a
''' dependency, a zero ID, a Null dependency, a lone ID, a reflexive and a pointer outside the tag.
''' </summary>
Module TestMap
    ' Stored offsets less this are file offsets: the first meta starts at &H800 + &H100.
    Const Magic As Int32 = &H10000

    Function Write() As String
        Dim FileName As String = IO.Path.GetTempFileName()
        Dim Writer As New IO.BinaryWriter(New IO.FileStream(FileName, IO.FileMode.Create))
        Writer.Write(New Byte(&HC00 - 1) {})
        Put(Writer, &H8, &HC00)
        Put(Writer, &H10, &H800, &H100, &H100)
        Text(Writer, &H198, "testmap")
        Text(Writer, &H1BC, "scenarios\test\test")
        Put(Writer, &H2C4, &HA00)
        'Index: primary magic, object index offset equal to it, tag count
        Put(Writer, &H800, &H1000, 0, &H1000)
        Put(Writer, &H818, 4)
        Entry(Writer, 1, "scnr", &H10001, &H900, &H40)
        Entry(Writer, 2, "weap", &H20002, &H940, &H20)
        Entry(Writer, 3, "bitm", &H30003, &H960, &H10)
        Entry(Writer, 4, "weap", &H40004, &H970, &H10)
        'Scenario meta
        Dependancy(Writer, &H900, "weap", &H20002)
        Dependancy(Writer, &H910, "bitm", -1)
        Dependancy(Writer, &H920, "weap", 0)
        Put(Writer, &H92C, &H30003)
        Put(Writer, &H930, 3, &H938 + Magic, &H950 + Magic)
        'Rifle meta
        Dependancy(Writer, &H940, "bitm", &H30003)
        Text(Writer, &HA00, "scenarios\test\test", "objects\weapons\rifle", "bitmaps\rifle", "objects\weapons\pistol")
        Writer.Close()
        Return FileName
    End Function

    Sub Put(ByVal Writer As IO.BinaryWriter, ByVal Offset As Int64, ByVal ParamArray Words() As Int32)
        Writer.BaseStream.Position = Offset
        For Each Word In Words
            Writer.Write(Word)
        Next
    End Sub

    Sub Text(ByVal Writer As IO.BinaryWriter, ByVal Offset As Int64, ByVal ParamArray Lines() As String)
        Writer.BaseStream.Position = Offset
        For Each Line In Lines
            Writer.Write((Line & vbNullChar).ToCharArray())
        Next
    End Sub

    Sub Dependancy(ByVal Writer As IO.BinaryWriter, ByVal Offset As Int64, ByVal TagClass As String, ByVal TagID As Int32)
        Text(Writer, Offset, StrReverse(TagClass))
        Writer.BaseStream.Position = Offset + 4
        Writer.Write(TagID)
    End Sub

    Sub Entry(ByVal Writer As IO.BinaryWriter, ByVal Slot As Int32, ByVal TagClass As String, ByVal TagID As Int32, ByVal MetaOffset As Int32, ByVal MetaSize As Int32)
        Dependancy(Writer, &H820 + (Slot - 1) * 16, TagClass, TagID)
        Put(Writer, &H828 + (Slot - 1) * 16, MetaOffset + Magic, MetaSize)
    End Sub
End Module
