''' <summary>
''' Main window; Map is the one Halo2Map that every step calls on, TagIndex the slot scanned last.
''' </summary>
Public Class Form1
    Dim Map As H2Map.Halo2Map
    Dim TagIndex As Int32

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox2.SelectedIndex = 0
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OpenMap(OpenFileDialog1.FileName)
        End If
    End Sub

    Sub OpenMap(ByVal FileName As String)
        CloseMap()
        Map.MapLocation = FileName
        Map.LoadH2Map()
        Map.LoadIntoTreeView(TreeView1, ProgressBar1)
        ' The tree may select its root while it loads, and that fills the list box already.
        ListBox1.Items.Clear()
        Map.LoadIntoListBox(ListBox1, ProgressBar1)
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        CloseMap()
    End Sub

    Sub CloseMap()
        Map.CloseHalo2Map()
        TreeView1.Nodes.Clear()
        ListBox1.Items.Clear()
        ListView1.Clear()
        ComboBox1.Items.Clear()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Form3.Show()
    End Sub

    ''' <summary>
    ''' The root lists every tag, a [class] node that class's tags; a tag path is scanned.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If e.Node.Level = 2 Then
            ScanTag(Map.FindTagIndexByPathAndClass(e.Node.Text, Mid(e.Node.Parent.Text, 2, 4)))
        ElseIf e.Node.Level = 1 Then
            ListBox1.Items.Clear()
            Map.LoadIntoListBox(ListBox1, ProgressBar1, Mid(e.Node.Text, 2, 4))
        Else
            ListBox1.Items.Clear()
            Map.LoadIntoListBox(ListBox1, ProgressBar1)
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex <> -1 Then
            ScanTag(Map.FindTagIndexByPath(ListBox1.SelectedItem))
        End If
    End Sub

    Sub ScanTag(ByVal Index As Int32)
        TagIndex = Index
        Map.ScanDependancysLoneIDsAndReflexives(TagIndex, ProgressBar1)
        Map.LoadDepLoneIDAndReflexIntoListView(ListView1, ProgressBar1, ComboBox2.SelectedIndex + 1)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Map.LoadDepLoneIDAndReflexIntoListView(ListView1, ProgressBar1, ComboBox2.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' A dependency selects the tag it names in the list box; a reflexive lists its chunks.
    ''' </summary>
    Private Sub ListView1_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.ItemActivate
        Dim Slot As Int32 = ListView1.SelectedItems(0).Tag
        If ComboBox2.SelectedIndex = 0 Then
            Dim Index As Int32 = Map.LoadDependancyInfo(Map.H2Dependancy(Slot).OffsetFound)
            If Index <> 0 Then
                ListBox1.Items.Clear()
                Map.LoadIntoListBox(ListBox1, ProgressBar1, Map.H2Tag(Index).TagClass)
                ListBox1.SelectedItem = Map.H2Tag(Index).TagPath
            End If
        ElseIf ComboBox2.SelectedIndex = 2 Then
            Map.LoadReflexiveIntoComboBox(ComboBox1, TagIndex, Map.H2Reflexive(Slot).Location - Map.H2Tag(TagIndex).MetaOffset)
        End If
    End Sub
End Class
