''' <summary>
''' Reads a map file's header, index and tag table into a Halo2Map value, then answers lookups and
''' fills WinForms controls from it. LoadH2Map must run first, with MapLocation set: it fills the
''' 1-based H2Tag array, objectCount and mapMagic, and every later method reads them.
''' ScanDependancysLoneIDsAndReflexives reads one tag's meta bytes and fills the dependency, lone-ID
''' and reflexive arrays. LoadDepLoneIDAndReflexIntoListView then shows those arrays. The methods
''' that read the file open their own reader on MapLocation and close it before returning, and
''' CloseHalo2Map resets all state.
''' </summary>
Public Class H2Map
    ''' <summary>
    ''' Because this is a Structure, assigning it to another variable copies its fields, so the
    ''' methods change only the copy they are called on.
    ''' </summary>
    Structure Halo2Map
        Dim MapLocation As String
        Dim MapLoaded As Boolean
        ''' <summary>
        ''' Tag entries use indices 1 to objectCount; index 0 stays a default entry with ID 0 and no
        ''' class or path.
        ''' </summary>
        Dim H2Tag() As H2Tag

        'Header data
        Dim mapMagic As Int64
        Dim mapSecondaryMagic As Int64
        Dim mapName As String
        Dim mapSize As Int64

        'This basicly stored all the all the information the we can get from the file.
        Dim Signature As Int32

        ''' <summary>
        ''' Starts as Nothing; VB's &amp; treats Nothing as an empty string, so appending characters
        ''' builds the path from scratch.
        ''' </summary>
        Dim ScenarioPath As String
        Dim indexOffset As Int64
        Dim indexSize As Int64
        Dim metaSize As Int64

        Dim fileTableOffset As Int64

        'Extra data for index loading
        Dim primaryMagic As Int64
        Dim objectIndexOffset As Int64
        Dim objectCount As Int64

        'Dependancys
        Dim H2Dependancy() As H2Dependancy
        ''' <summary>
        ''' After a scan, this equals the number of filled entries, which sit at indices 1 to the
        ''' count.
        ''' </summary>
        Dim H2DependancyCount As Int32

        'LoneID's
        Dim H2LoneID() As H2LoneID
        Dim H2LoneIDCount As Int32

        'Reflexives
        Dim H2Reflexive() As H2Reflexive
        Dim H2ReflexiveCount As Int32

        ''' <summary>
        ''' Set by LoadReflexiveIntoComboBox from the selected reflexive; the pointer is already a
        ''' file offset.
        ''' </summary>
        Dim ReflexiveChunkCount As Int32
        Dim ReflexivePointer As Int64

        Sub LoadH2Map()
            ' FileShare.Read lets other readers open the file while it is loaded.
            Dim MapReader As New IO.BinaryReader _
                  (New IO.FileStream(Me.MapLocation, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read))


            Try
                ' Header fields are read from fixed offsets, each as a 4-byte little-endian
                ' integer.
                MapReader.BaseStream.Position = &H8
                Me.mapSize = MapReader.ReadInt32

                MapReader.BaseStream.Position = &H10
                Me.indexOffset = MapReader.ReadInt32
                Me.indexSize = MapReader.ReadInt32
                Me.metaSize = MapReader.ReadInt32

                MapReader.BaseStream.Position = &H2C4
                Me.fileTableOffset = MapReader.ReadInt32

                MapReader.BaseStream.Position = &H2D0
                Me.Signature = MapReader.ReadInt32

                'Map Name
                MapReader.BaseStream.Position = &H198
                ' Seeded with a space so the loop runs at least once; the terminating null is read
                ' but not appended.
                Dim currentchar As Char = " "
                Do Until currentchar = vbNullChar
                    currentchar = MapReader.ReadChar
                    If currentchar <> vbNullChar Then
                        Me.mapName = Me.mapName & currentchar
                    End If
                Loop

                'Secnario path
                MapReader.BaseStream.Position = &H1BC
                currentchar = " "
                Do Until currentchar = vbNullChar
                    currentchar = MapReader.ReadChar
                    If currentchar <> vbNullChar Then
                        Me.ScenarioPath = Me.ScenarioPath & currentchar
                    End If
                Loop

                'Go to index
                MapReader.BaseStream.Position = Me.indexOffset

                ' Reads at indexOffset, skips 4 bytes, reads at +8, skips 12 bytes, and takes the
                ' object count from +24.
                Me.primaryMagic = MapReader.ReadInt32
                MapReader.BaseStream.Position += 4
                Me.objectIndexOffset = MapReader.ReadInt32

                'Go to object count
                MapReader.BaseStream.Position += 12
                Me.objectCount = MapReader.ReadInt32

                'Get the offset to the start of our tag class list
                Dim TagClassListStart As Int64
                ' Example: indexOffset 1000 with objectIndexOffset - primaryMagic = 64 puts the
                ' list at 1000 + 32 + 64 = 1096.
                TagClassListStart = indexOffset + 32 + (Me.objectIndexOffset - Me.primaryMagic)

                ' Allocates indices 0 to objectCount + 1, so the 1-based loops below stay in
                ' range.
                ReDim H2Tag(objectCount + 1)

                MapReader.BaseStream.Position = TagClassListStart
                For I01 = 1 To Me.objectCount
                    ' Each 16-byte entry holds a reversed 4-character class, the ID, the stored
                    ' meta offset and the meta size; stored "dcba" becomes "abcd".
                    H2Tag(I01).TagClass = StrReverse(New String(MapReader.ReadChars(4)))
                    H2Tag(I01).TagID = MapReader.ReadInt32
                    H2Tag(I01).MetaOffset = MapReader.ReadInt32
                    H2Tag(I01).MetaSize = MapReader.ReadInt32
                Next

                ' Treats the first tag's meta as starting right after the index. Example: stored
                ' offset 5000, with the index ending at 3000, gives magic 2000.
                Me.mapMagic = Me.H2Tag(1).MetaOffset - (Me.indexOffset + Me.indexSize)
                Me.mapSecondaryMagic = Me.primaryMagic - Me.indexOffset - 32

                For I01 = 1 To Me.objectCount
                    ' With magic 2000, a stored offset of 5400 becomes the file offset 3400.
                    Me.H2Tag(I01).MetaOffset = (Me.H2Tag(I01).MetaOffset - Me.mapMagic)
                Next

                ' The file table holds null-terminated paths in the same order as the tag entries.
                MapReader.BaseStream.Position = Me.fileTableOffset
                Dim readchar As Char
                For I02 = 1 To Me.objectCount
                    readchar = " "
                    Do Until readchar = vbNullChar
                        readchar = MapReader.ReadChar
                        ' The null character is appended too, so every TagPath ends with
                        ' vbNullChar, and path lookups must pass strings that match it exactly.
                        Me.H2Tag(I02).TagPath = Me.H2Tag(I02).TagPath & readchar
                    Loop
                Next

            Finally
                'All done close the file and set a we loaded the map flag
                MapReader.Close()
            End Try
            ' Reached only if the Try block finishes; on an exception the file is still closed,
            ' but the exception propagates and the flag stays False.
            Me.MapLoaded = True
        End Sub

        ''' <summary>
        ''' Adds one root node whose children are one node per distinct tag class, each listing that
        ''' class's paths.
        ''' </summary>
        Sub LoadIntoTreeView(ByVal TreeView1 As TreeView, ByVal ProgressBar1 As ProgressBar)

            TreeView1.Nodes.Add("Map(" & mapName & ")")
            TreeView1.Sorted = True

            ' A maximum of objectCount + 1 keeps the final value of objectCount within range.
            ProgressBar1.Maximum = Me.objectCount + 1
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0

            ' The hidden ListBox serves as the set of classes already added, so each class gets
            ' one node.
            Dim tempListBox As New ListBox

            For I01 = 1 To Me.objectCount
                If tempListBox.Items.Contains(Me.H2Tag(I01).TagClass) = False Then
                    tempListBox.Items.Add(Me.H2Tag(I01).TagClass)
                    TreeView1.Nodes(0).Nodes.Add(BuildClassNode(Me.H2Tag(I01).TagClass))
                    ' Lets the UI repaint between class nodes, because each node rescans every
                    ' tag.
                    System.Windows.Forms.Application.DoEvents()
                End If
                ProgressBar1.Value += 1
            Next
            tempListBox.Dispose()

            TreeView1.Nodes(0).Expand()
            ProgressBar1.Value = 0
        End Sub
        ''' <summary>
        ''' Scans all tags on each call, so the whole tree costs classes × tags comparisons.
        ''' </summary>
        Private Function BuildClassNode(ByVal tagClass As String)
            Dim tempNode As New TreeNode
            tempNode.Text = "[" & tagClass & "]"
            For I01 = 1 To Me.objectCount
                If Me.H2Tag(I01).TagClass = tagClass Then
                    tempNode.Nodes.Add(Me.H2Tag(I01).TagPath)
                End If
            Next
            Return tempNode

        End Function
        ''' <summary>
        ''' Appends to the existing items without clearing them; an empty TagClass lists every path.
        ''' </summary>
        Sub LoadIntoListBox(ByVal Listbox1 As ListBox, ByVal ProgressBar1 As ProgressBar, Optional ByVal TagClass As String = "")

            ProgressBar1.Maximum = objectCount + 1
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0
            If TagClass = "" Then
                For I01 = 1 To Me.objectCount
                    Listbox1.Items.Add(Me.H2Tag(I01).TagPath)
                    ProgressBar1.Value += 1
                Next
            Else
                For I01 = 1 To Me.objectCount
                    If Me.H2Tag(I01).TagClass = TagClass Then
                        Listbox1.Items.Add(Me.H2Tag(I01).TagPath)

                    End If
                    ProgressBar1.Value += 1
                Next
            End If

            ProgressBar1.Value = 0
        End Sub

        ''' <summary>
        ''' Returns the 1-based index of the first matching tag, or 0 when none match; 0 never names
        ''' a real tag.
        ''' </summary>
        Function FindTagIndexByPath(ByVal TagPath As String) As Int32
            Dim IndexLocation As Int32 = 0
            For I01 = 1 To Me.objectCount
                If Me.H2Tag(I01).TagPath = TagPath Then
                    IndexLocation = I01
                    Exit For
                End If
            Next
            Return IndexLocation
        End Function
        ''' <summary>
        ''' Like FindTagIndexByPath, but the class must also match, which separates equal paths in
        ''' different classes.
        ''' </summary>
        Function FindTagIndexByPathAndClass(ByVal TagPath As String, ByVal TagClass As String) As Int32
            Dim IndexLocation As Int32 = 0
            For I01 = 1 To Me.objectCount
                If Me.H2Tag(I01).TagPath = TagPath And Me.H2Tag(I01).TagClass = TagClass Then
                    IndexLocation = I01
                    Exit For
                End If
            Next
            Return IndexLocation
        End Function

        ''' <summary>
        ''' Makes two passes over one tag's meta. The first finds class/ID pairs that name known
        ''' tags; the second finds values that point back into this tag.
        ''' </summary>
        Sub ScanDependancysLoneIDsAndReflexives(ByVal TagIndex As Int32, ByVal ProgressBar1 As ProgressBar)
            Dim metaOffset As Int64 = Me.H2Tag(TagIndex).MetaOffset
            Dim metaSize As Int64 = Me.H2Tag(TagIndex).MetaSize
            Dim MapReader As System.IO.BinaryReader
            Dim seekoneleft As Boolean
            ' Each pass adds 4 per step, so (metaSize + 4) * 2 covers both passes.
            ProgressBar1.Maximum = ((metaSize + 4) * 2)
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0

            ' The arrays are oversized here and trimmed after the scan; the counts start at 1
            ' because entries are 1-based.
            ReDim H2Dependancy(1000000)
            ReDim H2LoneID(1000000)
            ReDim H2Reflexive(1000000)
            Me.H2DependancyCount = 1
            Me.H2LoneIDCount = 1
            Me.H2ReflexiveCount = 1

            MapReader = New System.IO.BinaryReader _
                  (New System.IO.FileStream(Me.MapLocation, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read))

            Try
                MapReader.BaseStream.Position = metaOffset
                seekoneleft = False
                For I01 = 0 To metaSize - 4 Step 4
                    ' After a hit at I01, the next step reads from I01 + 8 instead of I01 + 4,
                    ' skipping the ID half of the pair just consumed. Example: a hit at 0x10 moves
                    ' the next read to 0x18.
                    If seekoneleft = True Then
                        MapReader.BaseStream.Position = (metaOffset + I01) + 4
                        seekoneleft = False
                    Else
                        MapReader.BaseStream.Position = metaOffset + I01
                    End If
                    ' A class and ID pair takes 8 bytes. The pass ends where one no longer fits in
                    ' the tag, so a tag at the end of the file is not read past it.
                    If MapReader.BaseStream.Position + 8 > metaOffset + metaSize Then
                        Exit For
                    End If
                    Dim tagClass As String = New String(MapReader.ReadChars(4))
                    tagClass = StrReverse(tagClass)
                    Dim tagID As Int32 = MapReader.ReadInt32


                    ' Only the first tag that fits one of the three cases below is recorded for
                    ' each position.
                    For tagIndexer = 0 To Me.objectCount
                        ' A class and ID equal to a loaded tag's values are recorded as a
                        ' dependency on that tag.
                        If tagID = Me.H2Tag(tagIndexer).TagID And tagClass = Me.H2Tag(tagIndexer).TagClass Then
                            Me.H2Dependancy(Me.H2DependancyCount).OffsetFound = MapReader.BaseStream.Position - 8
                            Me.H2Dependancy(Me.H2DependancyCount).TagClass = tagClass
                            Me.H2Dependancy(Me.H2DependancyCount).TagID = tagID
                            Me.H2Dependancy(Me.H2DependancyCount).TagPath = Me.H2Tag(tagIndexer).TagPath
                            Me.H2DependancyCount += 1
                            seekoneleft = True
                            Exit For
                        ElseIf Hex(tagID) = "FFFFFFFF" And tagClass = Me.H2Tag(tagIndexer).TagClass Then
                            Me.H2Dependancy(Me.H2DependancyCount).OffsetFound = MapReader.BaseStream.Position - 8
                            Me.H2Dependancy(Me.H2DependancyCount).TagClass = tagClass
                            Me.H2Dependancy(Me.H2DependancyCount).TagID = tagID
                            Me.H2Dependancy(Me.H2DependancyCount).TagPath = "Null"
                            Me.H2DependancyCount += 1
                            seekoneleft = True
                            Exit For
                        ElseIf tagID = Me.H2Tag(tagIndexer).TagID And tagClass <> Me.H2Tag(tagIndexer).TagClass Then
                            ' An entry with an empty path, such as the unused index 0, ends the
                            ' search without recording anything.
                            If Me.H2Tag(tagIndexer).TagPath = "" Then
                                Exit For
                            End If

                            Me.H2LoneID(Me.H2LoneIDCount).OffsetFound = MapReader.BaseStream.Position - 8
                            Me.H2LoneID(Me.H2LoneIDCount).TagID = tagID
                            Me.H2LoneID(Me.H2LoneIDCount).TagClass = Me.H2Tag(tagIndexer).TagClass
                            Me.H2LoneID(Me.H2LoneIDCount).TagPath = Me.H2Tag(tagIndexer).TagPath
                            Me.H2LoneIDCount += 1
                            seekoneleft = True
                            Exit For

                        End If
                    Next

                    ProgressBar1.Value += 4
                Next

                MapReader.BaseStream.Position = metaOffset
                ' The second pass treats every 4-byte value as a pointer and converts it to a file
                ' offset with mapMagic.
                For I01 = 0 To metaSize - 4 Step 4
                    MapReader.BaseStream.Position = metaOffset + I01
                    Dim offset As Int64 = (MapReader.ReadInt32 - Me.mapMagic)
                    ' The bounds are inclusive. Example: meta at 0x2000 with size 0x100 accepts a
                    ' converted value of 0x2040.
                    If offset >= metaOffset And offset <= metaOffset + metaSize Then

                        ' The 4 bytes just before the pointer are read as the chunk count; at I01
                        ' = 0 they lie just before the tag's meta.
                        MapReader.BaseStream.Position = (metaOffset + I01) - 4
                        Dim ChunkCount As Int32 = MapReader.ReadInt32

                        ' Location is the file offset of the count field; Translation is the
                        ' converted pointer.
                        Me.H2Reflexive(Me.H2ReflexiveCount).Location = metaOffset + I01 - 4
                        Me.H2Reflexive(Me.H2ReflexiveCount).ChunkCount = ChunkCount
                        Me.H2Reflexive(Me.H2ReflexiveCount).Translation = offset
                        Me.H2ReflexiveCount += 1
                    End If
                    ProgressBar1.Value += 4
                Next

                ' Converts the next-free indices into counts, then trims each array to indices 0
                ' to count.
                Me.H2DependancyCount = (Me.H2DependancyCount - 1)
                Me.H2LoneIDCount = (Me.H2LoneIDCount - 1)
                Me.H2ReflexiveCount = (Me.H2ReflexiveCount - 1)
                ReDim Preserve Me.H2Dependancy(Me.H2DependancyCount)
                ReDim Preserve Me.H2LoneID(Me.H2LoneIDCount)
                ReDim Preserve Me.H2Reflexive(Me.H2ReflexiveCount)
            Finally
                MapReader.Close()
            End Try
            ProgressBar1.Value = 0
        End Sub

        Sub LoadDepLoneIDAndReflexIntoListView(ByVal ListView1 As ListView, ByVal ProgressBar1 As ProgressBar, ByVal ListType As Int32)
            ' Clear removes both the items and any columns.
            ListView1.Clear()
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0
            ' ListType 1 shows dependencies, 2 lone IDs and 3 reflexives; any other value leaves
            ' the view empty.
            If ListType = 1 Then
                ProgressBar1.Maximum = Me.H2DependancyCount + 1
                For I01 = 1 To Me.H2DependancyCount
                    Dim tempItem As New ListViewItem
                    tempItem.Text = Me.H2Dependancy(I01).TagClass & "  -  " & Me.H2Dependancy(I01).TagPath
                    ' The item's Tag holds the 1-based index into the matching array, so a
                    ' selection leads back to its entry.
                    tempItem.Tag = I01
                    ListView1.Items.Add(tempItem)
                    ProgressBar1.Value += 1

                Next
            End If
            If ListType = 2 Then
                ProgressBar1.Maximum = Me.H2LoneIDCount + 1
                For I02 = 1 To Me.H2LoneIDCount
                    Dim tempItem2 As New ListViewItem
                    tempItem2.Text = Me.H2LoneID(I02).TagClass & "  -  " & Me.H2LoneID(I02).TagPath
                    tempItem2.Tag = I02
                    ListView1.Items.Add(tempItem2)
                    ProgressBar1.Value += 1

                Next
            End If
            If ListType = 3 Then
                ProgressBar1.Maximum = Me.H2ReflexiveCount + 1
                For I03 = 1 To Me.H2ReflexiveCount
                    Dim tempItem3 As New ListViewItem
                    tempItem3.Text = "Location: 0x" & Hex(Me.H2Reflexive(I03).Location) & " Count: " & _
                                    Me.H2Reflexive(I03).ChunkCount & " Translation: 0x" & Hex(Me.H2Reflexive(I03).Translation)
                    tempItem3.Tag = I03
                    ListView1.Items.Add(tempItem3)
                    ProgressBar1.Value += 1

                Next
            End If
            ProgressBar1.Value = 0
        End Sub

        ''' <summary>
        ''' Offset is relative to the tag's meta; the count and pointer are read from that spot, and
        ''' the pointer is converted to a file offset.
        ''' </summary>
        Sub LoadReflexiveIntoComboBox(ByVal ComboBox1 As ComboBox, ByVal TagIndex As Int32, ByVal Offset As Int64)
            Dim metaOffset As Int64 = Me.H2Tag(TagIndex).MetaOffset

            Dim MapReader As New IO.BinaryReader _
            (New IO.FileStream(Me.MapLocation, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))


            MapReader.BaseStream.Position = metaOffset + Offset
            Me.ReflexiveChunkCount = MapReader.ReadInt32
            Me.ReflexivePointer = (MapReader.ReadInt32 - Me.mapMagic)
            MapReader.Close()

            ComboBox1.Items.Clear()
            ' Lists chunks 0 to count - 1.
            For I03 = 0 To (Me.ReflexiveChunkCount - 1)
                ComboBox1.Items.Add(I03)
            Next
        End Sub
        ''' <summary>
        ''' The offset is an absolute file position passed as a String and converted implicitly to a
        ''' number, so non-numeric text throws. The method returns the 1-based index of the tag
        ''' named by the class/ID pair there, or 0.
        ''' </summary>
        Function LoadDependancyInfo(ByVal offset As String) As Int32
            Dim MapReader As New IO.BinaryReader _
         (New IO.FileStream(Me.MapLocation, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read))

            MapReader.BaseStream.Position = offset
            Dim tagClass As String = StrReverse(New String(MapReader.ReadChars(4)))
            Dim tagID As Int32 = MapReader.ReadInt32
            MapReader.Close()
            Dim Returnvalue As Int32 = 0
            For tagIndexer = 1 To Me.objectCount
                If tagClass = Me.H2Tag(tagIndexer).TagClass And tagID = Me.H2Tag(tagIndexer).TagID Then
                    Returnvalue = tagIndexer
                    Exit For
                End If
            Next
            Return Returnvalue
        End Function

        ''' <summary>
        ''' Resets every field; LoadH2Map needs MapLocation set again before the value can be
        ''' reused.
        ''' </summary>
        Sub CloseHalo2Map()
            Me.MapLocation = Nothing
            Me.MapLoaded = False
            Me.H2Tag = Nothing
            ' Assigning Nothing to a numeric field sets it to 0.
            Me.mapMagic = Nothing
            Me.mapSecondaryMagic = Nothing
            Me.mapName = Nothing
            Me.mapSize = Nothing
            Me.Signature = Nothing
            Me.ScenarioPath = Nothing
            Me.indexOffset = Nothing
            Me.indexSize = Nothing
            Me.metaSize = Nothing
            Me.fileTableOffset = Nothing
            Me.primaryMagic = Nothing
            Me.objectIndexOffset = Nothing
            Me.objectCount = Nothing

            'Dependancys
            Me.H2Dependancy = Nothing
            Me.H2DependancyCount = Nothing

            'LoneID's
            Me.H2LoneID = Nothing
            Me.H2LoneIDCount = Nothing

            'Reflexives
            Me.H2Reflexive = Nothing
            Me.H2ReflexiveCount = Nothing

            Me.ReflexiveChunkCount = Nothing
            Me.ReflexivePointer = Nothing
        End Sub


    End Structure

    ''' <summary>
    ''' One index entry; after LoadH2Map, MetaOffset is a file offset and TagPath includes its
    ''' trailing null.
    ''' </summary>
    Structure H2Tag
        Dim TagID As Int32
        Dim TagClass As String
        Dim MetaOffset As Int64
        Dim MetaSize As Int64
        Dim TagPath As String
    End Structure

    ''' <summary>
    ''' OffsetFound is the file offset of the 8-byte class/ID pair in the scanned tag.
    ''' </summary>
    Structure H2Dependancy
        Dim OffsetFound As Int64
        Dim TagID As Int64
        Dim TagClass As String
        Dim TagPath As String
    End Structure

    ''' <summary>
    ''' TagClass here is the class of the tag whose ID matched, not the class bytes read at
    ''' OffsetFound.
    ''' </summary>
    Structure H2LoneID
        Dim OffsetFound As Int64
        Dim TagID As Int64
        Dim TagClass As String
        Dim TagPath As String
    End Structure

    ''' <summary>
    ''' Location is the file offset of the chunk count; Translation is the file offset the pointer
    ''' refers to.
    ''' </summary>
    Structure H2Reflexive
        Dim Location As Int64
        Dim ChunkCount As Int32
        Dim Translation As Int64
    End Structure
End Class
