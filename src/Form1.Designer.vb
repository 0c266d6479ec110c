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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.srcTree = New System.Windows.Forms.TreeView()
        Me.fileList = New System.Windows.Forms.ListView()
        Me.dstTree = New System.Windows.Forms.TreeView()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.WaveFormDisplay = New System.Windows.Forms.PictureBox()
        Me.timer = New System.Windows.Forms.Timer(Me.components)
        Me.line = New System.Windows.Forms.Button()
        Me.fileName = New System.Windows.Forms.Label()
        Me.stats = New System.Windows.Forms.Label()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WaveFormDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(34, 40)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(223, 77)
        Me.AxWindowsMediaPlayer1.TabIndex = 2
        Me.AxWindowsMediaPlayer1.Visible = False
        '
        'srcTree
        '
        Me.srcTree.AllowDrop = True
        Me.srcTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.srcTree.HideSelection = False
        Me.srcTree.ItemHeight = 20
        Me.srcTree.LineColor = System.Drawing.Color.DarkGray
        Me.srcTree.Location = New System.Drawing.Point(4, 4)
        Me.srcTree.Name = "srcTree"
        Me.srcTree.Size = New System.Drawing.Size(290, 852)
        Me.srcTree.TabIndex = 1
        '
        'fileList
        '
        Me.fileList.AutoArrange = False
        Me.fileList.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.fileList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.fileList.HideSelection = False
        Me.fileList.LabelWrap = False
        Me.fileList.Location = New System.Drawing.Point(296, 119)
        Me.fileList.Name = "fileList"
        Me.fileList.ShowGroups = False
        Me.fileList.Size = New System.Drawing.Size(493, 720)
        Me.fileList.TabIndex = 3
        Me.fileList.UseCompatibleStateImageBehavior = False
        Me.fileList.View = System.Windows.Forms.View.List
        '
        'dstTree
        '
        Me.dstTree.AllowDrop = True
        Me.dstTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.dstTree.HideSelection = False
        Me.dstTree.ItemHeight = 20
        Me.dstTree.LineColor = System.Drawing.Color.DarkGray
        Me.dstTree.Location = New System.Drawing.Point(791, 4)
        Me.dstTree.Name = "dstTree"
        Me.dstTree.Size = New System.Drawing.Size(290, 852)
        Me.dstTree.TabIndex = 3
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(316, 842)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(56, 13)
        Me.LinkLabel1.TabIndex = 5
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "FaceBook"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LinkLabel2.Location = New System.Drawing.Point(581, 842)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(51, 13)
        Me.LinkLabel2.TabIndex = 5
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "YouTube"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LinkLabel3.Location = New System.Drawing.Point(444, 842)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(65, 13)
        Me.LinkLabel3.TabIndex = 5
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "SoundCloud"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LinkLabel4.Location = New System.Drawing.Point(704, 842)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(55, 13)
        Me.LinkLabel4.TabIndex = 5
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "TheDJList"
        '
        'WaveFormDisplay
        '
        Me.WaveFormDisplay.Location = New System.Drawing.Point(296, 14)
        Me.WaveFormDisplay.Name = "WaveFormDisplay"
        Me.WaveFormDisplay.Size = New System.Drawing.Size(493, 79)
        Me.WaveFormDisplay.TabIndex = 6
        Me.WaveFormDisplay.TabStop = False
        '
        'line
        '
        Me.line.BackColor = System.Drawing.Color.LightSkyBlue
        Me.line.FlatAppearance.BorderSize = 0
        Me.line.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.line.Location = New System.Drawing.Point(298, 5)
        Me.line.Name = "line"
        Me.line.Size = New System.Drawing.Size(1, 97)
        Me.line.TabIndex = 8
        Me.line.UseVisualStyleBackColor = False
        Me.line.Visible = False
        '
        'fileName
        '
        Me.fileName.AutoSize = True
        Me.fileName.BackColor = System.Drawing.Color.LightGray
        Me.fileName.ForeColor = System.Drawing.Color.Maroon
        Me.fileName.Location = New System.Drawing.Point(296, 104)
        Me.fileName.MaximumSize = New System.Drawing.Size(405, 0)
        Me.fileName.MinimumSize = New System.Drawing.Size(405, 0)
        Me.fileName.Name = "fileName"
        Me.fileName.Size = New System.Drawing.Size(405, 13)
        Me.fileName.TabIndex = 9
        '
        'stats
        '
        Me.stats.AutoSize = True
        Me.stats.BackColor = System.Drawing.Color.LightGray
        Me.stats.ForeColor = System.Drawing.Color.Maroon
        Me.stats.Location = New System.Drawing.Point(702, 104)
        Me.stats.MaximumSize = New System.Drawing.Size(87, 0)
        Me.stats.MinimumSize = New System.Drawing.Size(87, 0)
        Me.stats.Name = "stats"
        Me.stats.Size = New System.Drawing.Size(87, 13)
        Me.stats.TabIndex = 9
        Me.stats.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1084, 861)
        Me.Controls.Add(Me.stats)
        Me.Controls.Add(Me.fileName)
        Me.Controls.Add(Me.dstTree)
        Me.Controls.Add(Me.line)
        Me.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.fileList)
        Me.Controls.Add(Me.WaveFormDisplay)
        Me.Controls.Add(Me.srcTree)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Audio Sample Manager v2.3 by Example Artist"
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WaveFormDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents srcTree As System.Windows.Forms.TreeView
    Friend WithEvents fileList As System.Windows.Forms.ListView
    Friend WithEvents dstTree As System.Windows.Forms.TreeView
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents WaveFormDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents timer As System.Windows.Forms.Timer
    Friend WithEvents line As System.Windows.Forms.Button
    Friend WithEvents fileName As System.Windows.Forms.Label
    Friend WithEvents stats As System.Windows.Forms.Label
End Class
