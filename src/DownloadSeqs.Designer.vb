<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadSeqs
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
        Me.ComGB = New System.Windows.Forms.GroupBox()
        Me.ComLB = New System.Windows.Forms.ComboBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Browse = New System.Windows.Forms.Button()
        Me.FileName = New System.Windows.Forms.TextBox()
        Me.Download = New System.Windows.Forms.Button()
        Me.ReadSeqs = New System.Windows.Forms.Button()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.CPBtn = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.LVSeqHeaders = New System.Windows.Forms.ListView()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.LVSeqDetails = New System.Windows.Forms.ListView()
        Me.LBTerminal = New System.Windows.Forms.ListBox()
        Me.PMTerminal = New System.Windows.Forms.ContextMenuStrip()
        Me.LBTerminalClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.LBTerminalSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.LBTerminalCopytoClipBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.BTTerminal = New System.Windows.Forms.Button()
        Me.TBTerminal = New System.Windows.Forms.TextBox()
        Me.CommThread = New System.ComponentModel.BackgroundWorker()
        Me.ComGB.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.PMTerminal.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComGB
        '
        Me.ComGB.Controls.Add(Me.ComLB)
        Me.ComGB.Location = New System.Drawing.Point(14, 131)
        Me.ComGB.Name = "ComGB"
        Me.ComGB.Size = New System.Drawing.Size(164, 47)
        Me.ComGB.TabIndex = 13
        Me.ComGB.TabStop = False
        Me.ComGB.Text = "Comm Port"
        '
        'ComLB
        '
        Me.ComLB.FormattingEnabled = True
        Me.ComLB.Location = New System.Drawing.Point(6, 19)
        Me.ComLB.Name = "ComLB"
        Me.ComLB.Size = New System.Drawing.Size(122, 21)
        Me.ComLB.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "EEP"
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Browse
        '
        Me.Browse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Browse.Location = New System.Drawing.Point(657, 22)
        Me.Browse.Name = "Browse"
        Me.Browse.Size = New System.Drawing.Size(75, 23)
        Me.Browse.TabIndex = 14
        Me.Browse.Text = "Browse"
        Me.Browse.UseVisualStyleBackColor = True
        '
        'FileName
        '
        Me.FileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileName.Location = New System.Drawing.Point(12, 25)
        Me.FileName.Name = "FileName"
        Me.FileName.Size = New System.Drawing.Size(639, 20)
        Me.FileName.TabIndex = 15
        '
        'Download
        '
        Me.Download.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Download.Enabled = False
        Me.Download.Location = New System.Drawing.Point(14, 232)
        Me.Download.Name = "Download"
        Me.Download.Size = New System.Drawing.Size(149, 23)
        Me.Download.TabIndex = 16
        Me.Download.Text = "Down load"
        Me.Download.UseVisualStyleBackColor = True
        '
        'ReadSeqs
        '
        Me.ReadSeqs.Location = New System.Drawing.Point(14, 60)
        Me.ReadSeqs.Name = "ReadSeqs"
        Me.ReadSeqs.Size = New System.Drawing.Size(149, 23)
        Me.ReadSeqs.TabIndex = 16
        Me.ReadSeqs.Text = "Read Sequences"
        Me.ReadSeqs.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar.Location = New System.Drawing.Point(14, 307)
        Me.ProgressBar.MaximumSize = New System.Drawing.Size(150, 25)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(150, 25)
        Me.ProgressBar.TabIndex = 18
        '
        'CPBtn
        '
        Me.CPBtn.Location = New System.Drawing.Point(14, 98)
        Me.CPBtn.Name = "CPBtn"
        Me.CPBtn.Size = New System.Drawing.Size(149, 23)
        Me.CPBtn.TabIndex = 21
        Me.CPBtn.Text = "Update Pins..."
        Me.CPBtn.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(196, 61)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LVSeqHeaders)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(536, 246)
        Me.SplitContainer1.SplitterDistance = 73
        Me.SplitContainer1.TabIndex = 24
        '
        'LVSeqHeaders
        '
        Me.LVSeqHeaders.CheckBoxes = True
        Me.LVSeqHeaders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVSeqHeaders.FullRowSelect = True
        Me.LVSeqHeaders.HideSelection = False
        Me.LVSeqHeaders.Location = New System.Drawing.Point(0, 0)
        Me.LVSeqHeaders.Name = "LVSeqHeaders"
        Me.LVSeqHeaders.Size = New System.Drawing.Size(532, 69)
        Me.LVSeqHeaders.TabIndex = 24
        Me.LVSeqHeaders.UseCompatibleStateImageBehavior = False
        Me.LVSeqHeaders.View = System.Windows.Forms.View.Details
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.LVSeqDetails)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.LBTerminal)
        Me.SplitContainer2.Size = New System.Drawing.Size(536, 169)
        Me.SplitContainer2.SplitterDistance = 84
        Me.SplitContainer2.TabIndex = 0
        '
        'LVSeqDetails
        '
        Me.LVSeqDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVSeqDetails.Location = New System.Drawing.Point(0, 0)
        Me.LVSeqDetails.Name = "LVSeqDetails"
        Me.LVSeqDetails.Size = New System.Drawing.Size(532, 80)
        Me.LVSeqDetails.TabIndex = 0
        Me.LVSeqDetails.UseCompatibleStateImageBehavior = False
        Me.LVSeqDetails.View = System.Windows.Forms.View.Details
        '
        'LBTerminal
        '
        Me.LBTerminal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBTerminal.FormattingEnabled = True
        Me.LBTerminal.Location = New System.Drawing.Point(0, 0)
        Me.LBTerminal.Name = "LBTerminal"
        Me.LBTerminal.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LBTerminal.Size = New System.Drawing.Size(532, 77)
        Me.LBTerminal.TabIndex = 0
        '
        'PMTerminal
        '
        Me.PMTerminal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LBTerminalClear, Me.LBTerminalSelectAll, Me.LBTerminalCopytoClipBoard})
        Me.PMTerminal.Name = "PMTerminal"
        Me.PMTerminal.Size = New System.Drawing.Size(153, 92)
        '
        'LBTerminalClear
        '
        Me.LBTerminalClear.Name = "LBTerminalClear"
        Me.LBTerminalClear.Size = New System.Drawing.Size(152, 22)
        Me.LBTerminalClear.Text = "Clear"
        '
        'LBTerminalSelectAll
        '
        Me.LBTerminalSelectAll.Name = "LBTerminalSelectAll"
        Me.LBTerminalSelectAll.Size = New System.Drawing.Size(152, 22)
        Me.LBTerminalSelectAll.Text = "Select All"
        '
        'LBTerminalCopytoClipBoard
        '
        Me.LBTerminalCopytoClipBoard.Name = "LBTerminalCopytoClipBoard"
        Me.LBTerminalCopytoClipBoard.Size = New System.Drawing.Size(152, 22)
        Me.LBTerminalCopytoClipBoard.Text = "Copy"
        '
        'BTTerminal
        '
        Me.BTTerminal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTTerminal.Location = New System.Drawing.Point(12, 203)
        Me.BTTerminal.Name = "BTTerminal"
        Me.BTTerminal.Size = New System.Drawing.Size(151, 23)
        Me.BTTerminal.TabIndex = 25
        Me.BTTerminal.Text = "Connect"
        Me.BTTerminal.UseVisualStyleBackColor = True
        '
        'TBTerminal
        '
        Me.TBTerminal.AcceptsReturn = True
        Me.TBTerminal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TBTerminal.Location = New System.Drawing.Point(196, 317)
        Me.TBTerminal.Name = "TBTerminal"
        Me.TBTerminal.Size = New System.Drawing.Size(627, 20)
        Me.TBTerminal.TabIndex = 26
        '
        'CommThread
        '
        Me.CommThread.WorkerReportsProgress = True
        Me.CommThread.WorkerSupportsCancellation = True
        '
        'DownloadSeqs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 350)
        Me.Controls.Add(Me.TBTerminal)
        Me.Controls.Add(Me.ReadSeqs)
        Me.Controls.Add(Me.BTTerminal)
        Me.Controls.Add(Me.CPBtn)
        Me.Controls.Add(Me.Download)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.FileName)
        Me.Controls.Add(Me.Browse)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ComGB)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "MainFormLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Location = My.MySettings.Default.MainFormLocation
        Me.MinimumSize = New System.Drawing.Size(360, 360)
        Me.Name = "DownloadSeqs"
        Me.Text = "Download Sequences"
        Me.ComGB.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.PMTerminal.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComGB As System.Windows.Forms.GroupBox
    Friend WithEvents ComLB As System.Windows.Forms.ComboBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Browse As System.Windows.Forms.Button
    Friend WithEvents FileName As System.Windows.Forms.TextBox
    Friend WithEvents Download As System.Windows.Forms.Button
    Friend WithEvents ReadSeqs As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents CPBtn As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents LVSeqDetails As System.Windows.Forms.ListView
    Friend WithEvents LBTerminal As System.Windows.Forms.ListBox
    Friend WithEvents LVSeqHeaders As System.Windows.Forms.ListView
    Friend WithEvents PMTerminal As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LBTerminalClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BTTerminal As System.Windows.Forms.Button
    Friend WithEvents TBTerminal As System.Windows.Forms.TextBox
    Friend WithEvents CommThread As System.ComponentModel.BackgroundWorker
    Friend WithEvents LBTerminalSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LBTerminalCopytoClipBoard As System.Windows.Forms.ToolStripMenuItem

End Class
