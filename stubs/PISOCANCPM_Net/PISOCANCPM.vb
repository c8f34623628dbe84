' Stand-in for the driver library of the CAN master board (PISOCANCPM_Net); no board or bus is here.
' It simulates one board, board 0, whose masters (one per port) keep their baud, function timeout
' and node list in memory for the life of the process, and a CAN bus whose answering slave node IDs
' (1 to 127) are read at each call from the environment variable PISOCANCPM_SLAVES, comma-separated
' (for example "5,42"); unset or empty means that no slave answers.
' Node lists are bit maps: node ID n is bit (n Mod 8) of byte (n \ 8).
Namespace PISOCANCPM_Net
    Public Class PISOCANCPM
        Public Const CPM_NoError As UInt16 = 0
        Public Const CPM_BoardNotFound As UInt16 = 1
        Public Const CPM_MasterAlreadyStarted As UInt16 = 2
        Public Const CPM_MasterNotStarted As UInt16 = 3
        Public Const CPM_NodeNoAnswer As UInt16 = 4
        Public Const CPM_NodeNotInList As UInt16 = 5

        Private Class Master
            Public Baud As Byte
            Public Timeout As UInt16
            Public ReadOnly Nodes As New SortedSet(Of Byte)
        End Class

        ' The started masters, keyed by board and port.
        Private Shared ReadOnly Masters As New Dictionary(Of Integer, Master)

        Private Shared Function Key(ByVal board As Byte, ByVal port As Byte) As Integer
            Return board * 256 + port
        End Function

        Private Shared Function StartedMaster(ByVal board As Byte, ByVal port As Byte) As Master
            Dim m As Master = Nothing
            Masters.TryGetValue(Key(board, port), m)
            Return m
        End Function

        Private Shared Function BusSlaves() As SortedSet(Of Byte)
            Dim ids As New SortedSet(Of Byte)
            For Each part As String In If(Environment.GetEnvironmentVariable("PISOCANCPM_SLAVES"), "").Split(","c)
                Dim id As Integer
                If Integer.TryParse(part.Trim(), id) AndAlso id >= 1 AndAlso id <= 127 Then ids.Add(CByte(id))
            Next
            Return ids
        End Function

        Private Shared Sub WriteBitMap(ByVal ids As SortedSet(Of Byte), ByVal nodeList As Byte())
            Array.Clear(nodeList, 0, nodeList.Length)
            For Each id As Byte In ids
                nodeList(id \ 8) = nodeList(id \ 8) Or CByte(1 << (id Mod 8))
            Next
        End Sub

        Public Shared Function CPM_InitMaster(ByVal board As Byte, ByVal port As Byte, ByVal masterId As Byte, ByVal baud As Byte, ByVal blockMode As Byte) As UInt16
            If board <> 0 Then Return CPM_BoardNotFound
            If StartedMaster(board, port) IsNot Nothing Then Return CPM_MasterAlreadyStarted
            Masters(Key(board, port)) = New Master With {.Baud = baud}
            Return CPM_NoError
        End Function

        Public Shared Function CPM_ShutdownMaster(ByVal board As Byte, ByVal port As Byte) As UInt16
            If Not Masters.Remove(Key(board, port)) Then Return CPM_MasterNotStarted
            Return CPM_NoError
        End Function

        Public Shared Function CPM_SetFunctionTimeout(ByVal board As Byte, ByVal port As Byte, ByVal timeout As UInt16) As UInt16
            Dim m As Master = StartedMaster(board, port)
            If m Is Nothing Then Return CPM_MasterNotStarted
            m.Timeout = timeout
            Return CPM_NoError
        End Function

        ' The form passes 0, 0 for the range of node IDs, which scans the whole bus.
        Public Shared Function CPM_ScanNode(ByVal board As Byte, ByVal port As Byte, ByVal startNode As Byte, ByVal endNode As Byte, ByVal nodeList As Byte(), ByVal blockMode As Byte) As UInt16
            If StartedMaster(board, port) Is Nothing Then Return CPM_MasterNotStarted
            WriteBitMap(BusSlaves(), nodeList)
            Return CPM_NoError
        End Function

        Public Shared Function CPM_AddNode(ByVal board As Byte, ByVal port As Byte, ByVal node As Byte, ByVal nodeMode As Byte, ByVal delayTime As UInt16, ByVal guardTime As UInt16, ByVal blockMode As Byte) As UInt16
            Dim m As Master = StartedMaster(board, port)
            If m Is Nothing Then Return CPM_MasterNotStarted
            If Not BusSlaves().Contains(node) Then Return CPM_NodeNoAnswer
            m.Nodes.Add(node)
            Return CPM_NoError
        End Function

        Public Shared Function CPM_RemoveNode(ByVal board As Byte, ByVal port As Byte, ByVal node As Byte, ByVal blockMode As Byte) As UInt16
            Dim m As Master = StartedMaster(board, port)
            If m Is Nothing Then Return CPM_MasterNotStarted
            If Not m.Nodes.Remove(node) Then Return CPM_NodeNotInList
            Return CPM_NoError
        End Function

        Public Shared Function CPM_GetNodeList(ByVal board As Byte, ByVal port As Byte, ByVal nodeList As Byte(), ByVal blockMode As Byte) As UInt16
            Dim m As Master = StartedMaster(board, port)
            If m Is Nothing Then Return CPM_MasterNotStarted
            WriteBitMap(m.Nodes, nodeList)
            Return CPM_NoError
        End Function
    End Class
End Namespace
