' Drives a CAN master port through the PISOCANCPM library: the board and baud rate are chosen, the
' port is initialized, slave nodes are scanned, and nodes are added or removed, with the list
' shown refreshed after each change. BOARD, PORT, BlockMode and the derived DelayTime are shared
' by every library call, so the board and baud combos are locked once Initial succeeds and
' unlocked only after Shutdown succeeds. Add, Remove and Scan each decode the same 16-byte bitmap,
' where every set bit marks one node number from 0 to 127.
Imports PISOCANCPM_Net.PISOCANCPM

Public Class Form1
    Private BOARD As Byte
    Private PORT As Byte
    ''' <summary>
    ''' Holds the baud combo's index, passed unchanged to CPM_InitMaster and also used to choose
    ''' DelayTime.
    ''' </summary>
    Private BAUD As Byte
    Private NODE As Byte
    Private BlockMode As Byte = 1
    ''' <summary>
    ''' Counts the nodes found by the last scan; while it is zero, changing the node combo does not
    ''' update NODE.
    ''' </summary>
    Private NODE_CNT As Byte
    ''' <summary>
    ''' Set only by the baud combo handler and passed to CPM_AddNode.
    ''' </summary>
    Private DelayTime As UInt16
    Private ret As UInt16
    Private errstr As String

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BOARD = 0
        PORT = 1
        BAUD = 0
        NODE = 1
        NODE_CNT = 0
        Combo_Board.Enabled = True
        Combo_Baud.Enabled = True
        Combo_Node.Enabled = False
        ' Setting SelectedIndex from -1 to 0 raises SelectedIndexChanged, so BOARD is set and
        ' DelayTime starts at 15 before any button is used.
        Combo_Board.SelectedIndex = 0
        Combo_Baud.SelectedIndex = 0
        Btn_AddNode.Enabled = False
        Btn_Remove.Enabled = False
        Btn_ScanNode.Enabled = False
    End Sub

    Private Sub Form1_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Called whether or not the master was initialized, and its return code is ignored.
        CPM_ShutdownMaster(BOARD, PORT)
    End Sub

    Private Sub Combo_Board_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Board.SelectedIndexChanged
        BOARD = Combo_Board.SelectedIndex
    End Sub

    Private Sub Combo_Baud_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Baud.SelectedIndexChanged
        BAUD = Combo_Baud.SelectedIndex
        ' Faster baud indices get shorter delays, for example index 2 gives 3 and indices 5 to 7
        ' give 0. Any index outside 0 to 7 leaves DelayTime unchanged.
        Select Case BAUD
            Case 0
                DelayTime = 15                  'delay time    set according to PCI-8153 CPM PowerPoint
            Case 1
                DelayTime = 7
            Case 2
                DelayTime = 3
            Case 3
                DelayTime = 1
            Case 4
                DelayTime = 1
            Case 5
                DelayTime = 0
            Case 6
                DelayTime = 0
            Case 7
                DelayTime = 0
        End Select
    End Sub

    Private Sub Combo_Node_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_Node.SelectedIndexChanged
        ' Entries are three-digit node numbers such as "042", which Val turns into 42. The "None
        ' Slave!" placeholder is never parsed, because NODE_CNT is zero whenever it is shown.
        If (NODE_CNT <> 0) Then NODE = Val(Combo_Node.Text)
    End Sub
    Private Sub Btn_Initial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Initial.Click
        ret = CPM_InitMaster(BOARD, PORT, 0, BAUD, BlockMode)
        ' On failure every control stays as it was, so the board and baud can still be changed and
        ' tried again.
        If (ret <> 0) Then
            errstr = "Initial Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If
        Combo_Board.Enabled = False
        Combo_Baud.Enabled = False
        ' The node combo is enabled before any scan, so add and remove use the default NODE of 1
        ' until a scanned node is picked.
        Combo_Node.Enabled = True
        Btn_Initial.Enabled = False
        Btn_Initial.Visible = False
        Btn_Shutdown.Enabled = True
        Btn_AddNode.Enabled = True
        Btn_Remove.Enabled = True
        Btn_ScanNode.Enabled = True
    End Sub

    Private Sub Btn_Shutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Shutdown.Click
        ret = CPM_ShutdownMaster(BOARD, PORT)
        ' If shutdown fails, the form stays in its initialized state.
        If (ret <> 0) Then
            errstr = "Shutdown Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If
        Combo_Board.Enabled = True
        Combo_Baud.Enabled = True
        Combo_Node.Enabled = False
        Btn_Initial.Enabled = True
        Btn_Initial.Visible = True
        Btn_Shutdown.Enabled = False
        Btn_AddNode.Enabled = False
        Btn_Remove.Enabled = False
        Btn_ScanNode.Enabled = False
    End Sub


    Private Sub Btn_AddNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddNode.Click
        Dim BitMask As UInt16
        Dim ByteNo As UInt16
        Dim i As UInt16
        ' The array has indices 0 to 16, and the loops below read only 0 to 15, which gives 128
        ' node bits.
        Dim NodeList(16) As Byte
        Dim cnt As Byte

        cnt = 0
        BitMask = 0
        ret = CPM_AddNode(BOARD, PORT, NODE, 1, DelayTime, 200, BlockMode)
        If (ret <> 0) Then
            errstr = "AddNode Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If

        ' The list is read again after the add, so the display shows the node set the library
        ' reports, not just the added node.
        ret = CPM_GetNodeList(BOARD, PORT, NodeList, BlockMode)
        If (ret <> 0) Then
            errstr = "Node List Get Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If

        ' Cleared first so the list is rebuilt from the new bitmap instead of growing.
        List_NodeList.Items.Clear()

        'get node info. from NodeList
        For ByteNo = 0 To 15
            BitMask = 1
            For i = 0 To 7
                ' Bit i of byte ByteNo stands for node ByteNo*8+i, so byte 5 with mask 4 is node 42.
                If ((NodeList(ByteNo) And BitMask) <> 0) Then
                    List_NodeList.Items.Add("Node " + cnt.ToString("D3") + " under controll")
                End If
                cnt += 1
                ' BitMask runs 1 to 128 and reaches 256 after the last bit, which UInt16 holds,
                ' and cnt ends at 128, within Byte.
                BitMask = BitMask * 2
            Next i
        Next ByteNo

    End Sub

    Private Sub Btn_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Remove.Click
        Dim BitMask As UInt16
        Dim ByteNo As UInt16
        Dim i As UInt16
        Dim NodeList(16) As Byte
        Dim cnt As Byte

        cnt = 0
        BitMask = 0

        ret = CPM_RemoveNode(BOARD, PORT, NODE, BlockMode)
        If (ret <> 0) Then
            errstr = "RemoveNode Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If

        ' Re-reading the list after removal shows the remaining nodes, and the list ends empty if
        ' none are left.
        ret = CPM_GetNodeList(BOARD, PORT, NodeList, BlockMode)
        If (ret <> 0) Then
            errstr = "Node List Get Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If

        List_NodeList.Items.Clear()

        'get node info. from NodeList
        For ByteNo = 0 To 15
            BitMask = 1
            For i = 0 To 7
                ' The same decoding as in add: byte ByteNo, bit i gives node ByteNo*8+i, with cnt
                ' tracking that number.
                If ((NodeList(ByteNo) And BitMask) <> 0) Then
                    List_NodeList.Items.Add("Node " + cnt.ToString("D3") + " under controll")
                End If
                cnt += 1
                BitMask = BitMask * 2
            Next i
        Next ByteNo
    End Sub

    Private Sub Btn_ScanNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ScanNode.Click
        Dim BitMask As UInt16
        Dim ByteNo As UInt16
        Dim i As UInt16
        Dim NodeList(16) As Byte
        Dim cnt As Byte

        cnt = 0
        BitMask = 0

        'scan node mode

        ' Set 5 sec. timeout value for scan function
        CPM_SetFunctionTimeout(BOARD, PORT, 5000)

        ret = CPM_ScanNode(BOARD, PORT, 0, 0, NodeList, BlockMode)
        If (ret <> 0) Then
            errstr = "Node Scan Error, = " + ret.ToString("D")
            MessageBox.Show(errstr)
            Exit Sub
        End If

        ' Set 3 sec. timeout value for general functions on other addresses
        CPM_SetFunctionTimeout(BOARD, PORT, 3000)

        Combo_Node.Items.Clear()
        ' Reset before decoding so it counts only this scan. At most 128 nodes can be counted,
        ' which fits in a Byte.
        NODE_CNT = 0
        'get node info. from NodeList
        For ByteNo = 0 To 15
            BitMask = 1
            For i = 0 To 7
                If ((NodeList(ByteNo) And BitMask) <> 0) Then
                    ' Stored as three-digit text, which the node combo handler turns back into
                    ' NODE.
                    Combo_Node.Items.Add(cnt.ToString("D3"))
                    NODE_CNT += 1
                End If
                cnt += 1
                BitMask = BitMask * 2
            Next i
        Next ByteNo

        If (Combo_Node.Items.Count <> 0) Then
            Combo_Node.Enabled = True
            Btn_AddNode.Enabled = True
            Btn_Remove.Enabled = True
        Else
            ' With no slaves, a placeholder entry keeps index 0 valid for the selection below, and
            ' NODE is forced to 0 because the handler will not change it.
            Combo_Node.Items.Add("None Slave!")
            Combo_Node.Enabled = False
            Btn_AddNode.Enabled = False
            Btn_Remove.Enabled = False
            NODE = 0
        End If
        ' Selecting the first entry raises the node combo handler, so NODE becomes the lowest
        ' scanned node, for example "003" gives 3.
        Combo_Node.SelectedIndex = 0
    End Sub

End Class
