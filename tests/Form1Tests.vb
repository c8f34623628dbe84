' Drives a real Form1, shown, as a user does, against the driver stand-in that the program references.
' Each test closes its form, which shuts the stand-in's master down for the next.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Held in a field rather than a read-only one because the closing test swaps in a second form,
    ''' and Dispose then closes whichever form is current.
    ''' </summary>
    Private Form As Form1

    Public Sub New()
        ' Slaves 5 and 42 answer on the simulated bus; the stub rereads this variable on every
        ' call, so a test can clear it after the form exists.
        Environment.SetEnvironmentVariable("PISOCANCPM_SLAVES", "5,42")
        Form = New Form1()
        Form.Show()
    End Sub

    ''' <summary>
    ''' The stub keeps its masters in one shared table for the whole process, so a master left
    ''' running would make the next test's Initial Master fail with CPM_MasterAlreadyStarted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Searches nested containers too and takes the first match; a missing name throws rather
        ' than returning Nothing.
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Private Function Items(ByVal name As String) As String()
        ' Bound late through Object, so one helper reads the Items of either a ComboBox or a
        ' ListBox.
        Dim box As Object = Form.Controls.Find(name, True)(0)
        Return (From item In CType(box.Items, IList) Select CStr(item)).ToArray()
    End Function

    ' Clicks the button and tells whether a message box appeared; a timer closes the box, which
    ' Mono shows as a form of its own.
    Private Function ClickShowsMessage(ByVal name As String) As Boolean
        Dim shown As Boolean = False
        ' PerformClick does not return until the message box closes, so the 50 ms ticks run inside
        ' the box's own message loop.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Any open form other than the test's own is taken as the
                                   ' message box; the list is copied first because closing a form
                                   ' changes Application.OpenForms.
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form).ToList()
                                       shown = True
                                       box.Close()
                                   Next
                               End Sub
        timer.Start()
        Find(Of Button)(name).PerformClick()
        ' Stops the timer so it cannot close a form that a later step opens.
        timer.Dispose()
        Return shown
    End Function

    ' Checks the controls that Initial Master locks and Shutdown frees, and the reverse.
    Private Sub AssertMasterStarted(ByVal started As Boolean)
        For Each name In {"Combo_Board", "Combo_Baud", "Btn_Initial"}
            Assert.True(Find(Of Control)(name).Enabled = Not started, name)
        Next
        Assert.True(Find(Of Control)("Btn_Initial").Visible = Not started, "Btn_Initial shown")
        For Each name In {"Combo_Node", "Btn_ScanNode", "Btn_AddNode", "Btn_Remove"}
            Assert.True(Find(Of Control)(name).Enabled = started, name)
        Next
    End Sub

    Private Sub StartAndScan()
        Assert.False(ClickShowsMessage("Btn_Initial"))
        Assert.False(ClickShowsMessage("Btn_ScanNode"))
    End Sub

    Private Sub AddBothNodes()
        StartAndScan()
        Assert.False(ClickShowsMessage("Btn_AddNode"))
        ' After a scan of 5 and 42, index 1 is node 042 and index 0 is node 005.
        Find(Of ComboBox)("Combo_Node").SelectedIndex = 1
        Assert.False(ClickShowsMessage("Btn_AddNode"))
    End Sub

    <Fact>
    Public Sub StartShowsBoardZeroAtTenKbpsWithNodeControlsDisabled()
        Assert.Equal("0", Find(Of ComboBox)("Combo_Board").Text)
        Assert.Equal("10 kbps", Find(Of ComboBox)("Combo_Baud").Text.Trim())
        AssertMasterStarted(False)
        Assert.Empty(Items("List_NodeList"))
    End Sub

    <Fact>
    Public Sub InitialMasterLocksBoardAndBaudAndEnablesNodeControls()
        Find(Of ComboBox)("Combo_Baud").SelectedIndex = 7
        Assert.False(ClickShowsMessage("Btn_Initial"))
        AssertMasterStarted(True)
        Assert.True(Find(Of Button)("Btn_Shutdown").Enabled)
    End Sub

    <Fact>
    Public Sub ScanNodeListsEveryAnsweringSlaveAndChoosesTheFirst()
        StartAndScan()
        ' Node IDs appear zero-padded to three digits, in the ascending order of the scanned bit
        ' map.
        Assert.Equal({"005", "042"}, Items("Combo_Node"))
        Assert.Equal("005", Find(Of ComboBox)("Combo_Node").Text)
    End Sub

    <Fact>
    Public Sub AddNodeListsEveryControlledNode()
        AddBothNodes()
        Assert.Equal({"Node 005 under controll", "Node 042 under controll"}, Items("List_NodeList"))
    End Sub

    ' The delay passed to CPM_AddNode follows the chosen baud; each rate is chosen after 10 kbps,
    ' so a rate that leaves the delay unset keeps 15.
    <Fact>
    Public Sub EachBaudRateSetsTheDelayThatAddNodePasses()
        ' Reads the form's private DelayTime field; if it is renamed, GetField returns Nothing and
        ' GetValue throws.
        Dim delay = GetType(Form1).GetField("DelayTime", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim expected As UInt16() = {15, 7, 3, 1, 1, 0, 0, 0}
        For baud = 0 To 7
            Find(Of ComboBox)("Combo_Baud").SelectedIndex = 0
            Find(Of ComboBox)("Combo_Baud").SelectedIndex = baud
            Assert.Equal(expected(baud), CType(delay.GetValue(Form), UInt16))
        Next
    End Sub

    <Fact>
    Public Sub RemoveNodeLeavesTheOtherNode()
        AddBothNodes()
        Find(Of ComboBox)("Combo_Node").SelectedIndex = 0
        Assert.False(ClickShowsMessage("Btn_Remove"))
        Assert.Equal({"Node 042 under controll"}, Items("List_NodeList"))
    End Sub

    <Fact>
    Public Sub ShutdownReturnsToTheStartState()
        Assert.False(ClickShowsMessage("Btn_Initial"))
        Assert.False(ClickShowsMessage("Btn_Shutdown"))
        AssertMasterStarted(False)
        ' The master is stopped, so it starts again.
        Assert.False(ClickShowsMessage("Btn_Initial"))
    End Sub

    <Fact>
    Public Sub ClosingAStartedWindowShutsTheMasterDown()
        Assert.False(ClickShowsMessage("Btn_Initial"))
        Form.Close()
        Form = New Form1()
        Form.Show()
        ' If closing had not removed the master, this second start on board 0, port 0 would be
        ' refused as already started.
        Assert.False(ClickShowsMessage("Btn_Initial"))
    End Sub

    <Fact>
    Public Sub InitialMasterOnABoardNotHeldShowsMessageAndChangesNothing()
        ' The stub answers only board 0, so the form gets CPM_BoardNotFound and must show a
        ' message without locking any control.
        Find(Of ComboBox)("Combo_Board").SelectedIndex = 3
        Assert.True(ClickShowsMessage("Btn_Initial"))
        AssertMasterStarted(False)
    End Sub

    <Fact>
    Public Sub ScanNodeWithNoSlaveShowsNoneSlaveAndDisablesNodeControls()
        ' An empty value splits into one empty part that fails to parse, so the scan returns an
        ' all-zero bit map.
        Environment.SetEnvironmentVariable("PISOCANCPM_SLAVES", "")
        StartAndScan()
        Assert.Equal({"None Slave!"}, Items("Combo_Node"))
        For Each name In {"Combo_Node", "Btn_AddNode", "Btn_Remove"}
            Assert.False(Find(Of Control)(name).Enabled, name)
        Next
    End Sub

    <Fact>
    Public Sub AddNodeThatDoesNotAnswerShowsMessageAndKeepsTheList()
        ' Before any scan the target is node 1, which is not on the bus.
        Assert.False(ClickShowsMessage("Btn_Initial"))
        ' The stub checks the bus and returns CPM_NodeNoAnswer, since node 1 is not in 5 and 42.
        Assert.True(ClickShowsMessage("Btn_AddNode"))
        Assert.Empty(Items("List_NodeList"))
    End Sub

    <Fact>
    Public Sub RemoveNodeNotUnderControlShowsMessage()
        StartAndScan()
        ' Node 005 is chosen but was never added, so CPM_RemoveNode returns CPM_NodeNotInList.
        Assert.True(ClickShowsMessage("Btn_Remove"))
    End Sub
End Class
