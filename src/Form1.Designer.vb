<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.List_NodeList = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Btn_AddNode = New System.Windows.Forms.Button
        Me.Btn_ScanNode = New System.Windows.Forms.Button
        Me.Btn_Remove = New System.Windows.Forms.Button
        Me.Btn_Initial = New System.Windows.Forms.Button
        Me.Btn_Shutdown = New System.Windows.Forms.Button
        Me.Combo_Node = New System.Windows.Forms.ComboBox
        Me.Combo_Baud = New System.Windows.Forms.ComboBox
        Me.Combo_Board = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'List_NodeList
        '
        Me.List_NodeList.ItemHeight = 12
        Me.List_NodeList.Location = New System.Drawing.Point(10, 154)
        Me.List_NodeList.Name = "List_NodeList"
        Me.List_NodeList.Size = New System.Drawing.Size(329, 136)
        Me.List_NodeList.TabIndex = 100
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 132)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(111, 19)
        Me.Label4.TabIndex = 101
        Me.Label4.Text = "Master Node List"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(25, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 19)
        Me.Label3.TabIndex = 102
        Me.Label3.Text = "Node ID"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(25, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 19)
        Me.Label1.TabIndex = 103
        Me.Label1.Text = "Board No"
        '
        'Btn_AddNode
        '
        Me.Btn_AddNode.Location = New System.Drawing.Point(233, 96)
        Me.Btn_AddNode.Name = "Btn_AddNode"
        Me.Btn_AddNode.Size = New System.Drawing.Size(106, 23)
        Me.Btn_AddNode.TabIndex = 95
        Me.Btn_AddNode.Text = "Add Node"
        '
        'Btn_ScanNode
        '
        Me.Btn_ScanNode.Location = New System.Drawing.Point(233, 67)
        Me.Btn_ScanNode.Name = "Btn_ScanNode"
        Me.Btn_ScanNode.Size = New System.Drawing.Size(106, 23)
        Me.Btn_ScanNode.TabIndex = 98
        Me.Btn_ScanNode.Text = "Scan Node"
        '
        'Btn_Remove
        '
        Me.Btn_Remove.Location = New System.Drawing.Point(233, 125)
        Me.Btn_Remove.Name = "Btn_Remove"
        Me.Btn_Remove.Size = New System.Drawing.Size(106, 23)
        Me.Btn_Remove.TabIndex = 97
        Me.Btn_Remove.Text = "Remove Node"
        '
        'Btn_Initial
        '
        Me.Btn_Initial.Location = New System.Drawing.Point(233, 38)
        Me.Btn_Initial.Name = "Btn_Initial"
        Me.Btn_Initial.Size = New System.Drawing.Size(106, 23)
        Me.Btn_Initial.TabIndex = 96
        Me.Btn_Initial.Text = "Initial Master"
        '
        'Btn_Shutdown
        '
        Me.Btn_Shutdown.Location = New System.Drawing.Point(233, 38)
        Me.Btn_Shutdown.Name = "Btn_Shutdown"
        Me.Btn_Shutdown.Size = New System.Drawing.Size(106, 23)
        Me.Btn_Shutdown.TabIndex = 99
        Me.Btn_Shutdown.Text = "Shutdown"
        '
        'Combo_Node
        '
        Me.Combo_Node.Location = New System.Drawing.Point(90, 96)
        Me.Combo_Node.Name = "Combo_Node"
        Me.Combo_Node.Size = New System.Drawing.Size(126, 20)
        Me.Combo_Node.TabIndex = 92
        '
        'Combo_Baud
        '
        Me.Combo_Baud.Items.AddRange(New Object() {"    10 kbps", "    20 kbps", "    50 kbps", "  125 kbps", "  250 kbps", "  500 kbps", "  800 kbps", "1000 kbps"})
        Me.Combo_Baud.Location = New System.Drawing.Point(90, 38)
        Me.Combo_Baud.Name = "Combo_Baud"
        Me.Combo_Baud.Size = New System.Drawing.Size(126, 20)
        Me.Combo_Baud.TabIndex = 93
        '
        'Combo_Board
        '
        Me.Combo_Board.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.Combo_Board.Location = New System.Drawing.Point(90, 9)
        Me.Combo_Board.Name = "Combo_Board"
        Me.Combo_Board.Size = New System.Drawing.Size(126, 20)
        Me.Combo_Board.TabIndex = 94
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(25, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 19)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = "Baud Rate"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 298)
        Me.Controls.Add(Me.List_NodeList)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Btn_AddNode)
        Me.Controls.Add(Me.Btn_ScanNode)
        Me.Controls.Add(Me.Btn_Remove)
        Me.Controls.Add(Me.Btn_Initial)
        Me.Controls.Add(Me.Btn_Shutdown)
        Me.Controls.Add(Me.Combo_Node)
        Me.Controls.Add(Me.Combo_Baud)
        Me.Controls.Add(Me.Combo_Board)
        Me.Controls.Add(Me.Label2)
        Me.Name = "Form1"
        Me.RightToLeftLayout = True
        Me.Text = "Scan_Node"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents List_NodeList As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Btn_AddNode As System.Windows.Forms.Button
    Friend WithEvents Btn_ScanNode As System.Windows.Forms.Button
    Friend WithEvents Btn_Remove As System.Windows.Forms.Button
    Friend WithEvents Btn_Initial As System.Windows.Forms.Button
    Friend WithEvents Btn_Shutdown As System.Windows.Forms.Button
    Friend WithEvents Combo_Node As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_Baud As System.Windows.Forms.ComboBox
    Friend WithEvents Combo_Board As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
