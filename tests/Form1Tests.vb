''' <summary>
''' One test a job of the main window, driving Form1's controls so that their events run.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a fresh instance of this class for each test, so each test gets its own temp
    ''' map file and window, and Dispose drops both.
    ''' </summary>
    ReadOnly MapFile As String = TestMap.Write()
    ReadOnly Window As New Elritix.Form1

    Public Sub New()
        ' Show raises Load, which sets the selector to its first entry; ScanTag passes that index
        ' plus one, so every scan here starts on the dependency list.
        Window.Show()
        Window.OpenMap(MapFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
        IO.File.Delete(MapFile)
    End Sub

    ''' <summary>
    ''' Tree nodes and list view items give their Text, and list box items are already strings, so
    ''' the root's nodes come out as "[bitm]", "[scnr]", "[weap]".
    ''' </summary>
    Function Texts(ByVal Items As IEnumerable) As String()
        Return (From Item In Items Select If(TypeOf Item Is String, Item, Item.Text)).Cast(Of String).ToArray()
    End Function

    ''' <summary>
    ''' ItemActivate is otherwise raised only by user input, so the protected OnItemActivate is
    ''' invoked by reflection after selecting the item that Form1 reads as SelectedItems(0).
    ''' </summary>
    Sub Activate(ByVal Index As Int32)
        Window.ListView1.Items(Index).Selected = True
        GetType(ListView).GetMethod("OnItemActivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Window.ListView1, {EventArgs.Empty})
    End Sub

    <Fact>
    Sub Start_MakesForm1TheMainForm()
        ' MainForm and ShutdownStyle are protected on the base class, so they are read by
        ' reflection after OnCreateMainForm has set the main form.
        Dim Application As New Elritix.My.MyApplication
        Dim Base As Type = GetType(ApplicationServices.WindowsFormsApplicationBase)
        Base.GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Application, Nothing)
        Assert.IsType(Of Elritix.Form1)(Base.GetProperty("MainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Application))
        Assert.True(Application.SaveMySettingsOnExit)
        Assert.Equal(ApplicationServices.ShutdownMode.AfterMainFormCloses, Base.GetProperty("ShutdownStyle", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Application))
    End Sub

    <Fact>
    Sub OpenMap_ClosesTheOpenMapAndFillsTreeAndListBox()
        ' The constructor already opened this file, so a single root node shows that OpenMap
        ' closed the first load before loading again.
        Window.OpenMap(MapFile)
        Dim Root As TreeNode = Assert.Single(Window.TreeView1.Nodes.Cast(Of TreeNode))
        Assert.Equal("Map(testmap)", Root.Text)
        Assert.Equal({"[bitm]", "[scnr]", "[weap]"}, Texts(Root.Nodes))
        ' Paths keep the null that TestMap writes after each string; the order under a class node
        ' isn't asserted, hence the sort.
        Assert.Equal({"objects\weapons\pistol" & vbNullChar, "objects\weapons\rifle" & vbNullChar}, Texts(Root.Nodes(2).Nodes).OrderBy(Function(Path) Path))
        Assert.Equal(4, Window.ListBox1.Items.Count)
    End Sub

    <Fact>
    Sub SelectingClassNode_ListsThatClass_AndRootListsEveryTag()
        ' Node 2 is [weap]; its tags come in slot order, the rifle in slot 2 before the pistol in
        ' slot 4.
        Window.TreeView1.SelectedNode = Window.TreeView1.Nodes(0).Nodes(2)
        Assert.Equal({"objects\weapons\rifle" & vbNullChar, "objects\weapons\pistol" & vbNullChar}, Texts(Window.ListBox1.Items))
        Window.TreeView1.SelectedNode = Window.TreeView1.Nodes(0)
        Assert.Equal(4, Window.ListBox1.Items.Count)
    End Sub

    <Fact>
    Sub SelectingTagPath_InTreeOrListBox_ScansThatTag()
        Window.TreeView1.SelectedNode = Window.TreeView1.Nodes(0).Nodes(2).Nodes.Cast(Of TreeNode).First(Function(Node) Node.Text.Contains("rifle"))
        Assert.Equal({"bitm  -  bitmaps\rifle" & vbNullChar}, Texts(Window.ListView1.Items))
        ' The list box still holds every tag from OpenMap, so index 0 is the scenario: ID 0 at
        ' &H920 is left out and ID -1 at &H910 shows as Null.
        Window.ListBox1.SelectedIndex = 0
        Assert.Equal({"weap  -  objects\weapons\rifle" & vbNullChar, "bitm  -  Null"}, Texts(Window.ListView1.Items))
    End Sub

    <Fact>
    Sub Selector_ChoosesTheListOfTheTagScannedLast()
        Window.ListBox1.SelectedIndex = 0
        Window.ComboBox2.SelectedIndex = 1
        Assert.Equal({"bitm  -  bitmaps\rifle" & vbNullChar}, Texts(Window.ListView1.Items))
        Window.ComboBox2.SelectedIndex = 2
        ' The word at &H938 points into the rifle's meta, outside the scenario, so only the
        ' reflexive at &H930 with count 3 is listed.
        Assert.Equal({"Location: 0x930 Count: 3 Translation: 0x938"}, Texts(Window.ListView1.Items))
        Window.ListBox1.SelectedIndex = 1
        ' The selector stays on reflexives when ScanTag reads it, and the rifle has none.
        Assert.Empty(Window.ListView1.Items)
    End Sub

    <Fact>
    Sub ActivatingReflexive_ListsItsChunks()
        Window.ComboBox2.SelectedIndex = 2
        Window.ListBox1.SelectedIndex = 0
        ' The offset passed is &H930 less the scenario's meta start &H900, and count 3 gives
        ' chunks 0 to 2.
        Activate(0)
        Assert.Equal({0, 1, 2}, Window.ComboBox1.Items.Cast(Of Int32))
    End Sub

    <Fact>
    Sub ActivatingDependancy_SelectsAndScansTheTagItNames()
        Window.ListBox1.SelectedIndex = 0
        ' Item 1 is the Null dependency, which leaves the list box as it was.
        Activate(1)
        Assert.Equal(0, Window.ListBox1.SelectedIndex)
        ' Item 0 names the rifle: the list box is refilled with the weap tags, and selecting the
        ' rifle's path scans it in turn.
        Activate(0)
        Assert.Equal({"objects\weapons\rifle" & vbNullChar, "objects\weapons\pistol" & vbNullChar}, Texts(Window.ListBox1.Items))
        Assert.Equal(0, Window.ListBox1.SelectedIndex)
        Assert.Equal({"bitm  -  bitmaps\rifle" & vbNullChar}, Texts(Window.ListView1.Items))
    End Sub

    <Fact>
    Sub Close_EmptiesTheWindow_AndTheMapOpensAgain()
        Window.ListBox1.SelectedIndex = 0
        Window.ComboBox2.SelectedIndex = 2
        Activate(0)
        Window.CloseToolStripMenuItem.PerformClick()
        ' The item counts of all four controls that CloseMap clears are summed, so any one left
        ' filled fails the test.
        Assert.Equal(0, Window.TreeView1.Nodes.Count + Window.ListBox1.Items.Count + Window.ListView1.Items.Count + Window.ComboBox1.Items.Count)
        Window.OpenMap(MapFile)
        Assert.Equal("Map(testmap)", Window.TreeView1.Nodes(0).Text)
    End Sub

    <Fact>
    Sub About_ShowsForm3()
        Window.AboutToolStripMenuItem.PerformClick()
        Dim About As Form = Assert.Single(Application.OpenForms.OfType(Of Elritix.Form3))
        ' Closing the About window keeps it out of OpenForms for later tests.
        About.Close()
    End Sub
End Class
