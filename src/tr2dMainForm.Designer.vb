<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tr2dMainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tr2dMainForm))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.読み込みRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.解析AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.実行EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示編集EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.変形図ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.要素応力SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピーCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersionVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ver表示VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(740, 583)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.解析AToolStripMenuItem, Me.表示編集EToolStripMenuItem, Me.VersionVToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(740, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.読み込みRToolStripMenuItem, Me.終了EToolStripMenuItem})
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(79, 20)
        Me.ToolStripMenuItem1.Text = "ファイル(&F)"
        '
        '読み込みRToolStripMenuItem
        '
        Me.読み込みRToolStripMenuItem.Name = "読み込みRToolStripMenuItem"
        Me.読み込みRToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.読み込みRToolStripMenuItem.Text = "読み込み(&R)"
        '
        '終了EToolStripMenuItem
        '
        Me.終了EToolStripMenuItem.Name = "終了EToolStripMenuItem"
        Me.終了EToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.終了EToolStripMenuItem.Text = "終了(&E)"
        '
        '解析AToolStripMenuItem
        '
        Me.解析AToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.実行EToolStripMenuItem})
        Me.解析AToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.解析AToolStripMenuItem.Name = "解析AToolStripMenuItem"
        Me.解析AToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.解析AToolStripMenuItem.Text = "解析(&A)"
        '
        '実行EToolStripMenuItem
        '
        Me.実行EToolStripMenuItem.Name = "実行EToolStripMenuItem"
        Me.実行EToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.実行EToolStripMenuItem.Text = "実行(&E)"
        '
        '表示編集EToolStripMenuItem
        '
        Me.表示編集EToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.変形図ToolStripMenuItem, Me.要素応力SToolStripMenuItem, Me.コピーCToolStripMenuItem})
        Me.表示編集EToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.表示編集EToolStripMenuItem.Name = "表示編集EToolStripMenuItem"
        Me.表示編集EToolStripMenuItem.Size = New System.Drawing.Size(105, 20)
        Me.表示編集EToolStripMenuItem.Text = "表示・編集(&E)"
        '
        '変形図ToolStripMenuItem
        '
        Me.変形図ToolStripMenuItem.Name = "変形図ToolStripMenuItem"
        Me.変形図ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.変形図ToolStripMenuItem.Text = "変形図(&D)"
        '
        '要素応力SToolStripMenuItem
        '
        Me.要素応力SToolStripMenuItem.Name = "要素応力SToolStripMenuItem"
        Me.要素応力SToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.要素応力SToolStripMenuItem.Text = "要素応力(&S)"
        '
        'コピーCToolStripMenuItem
        '
        Me.コピーCToolStripMenuItem.Name = "コピーCToolStripMenuItem"
        Me.コピーCToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.コピーCToolStripMenuItem.Text = "コピー(&C)"
        '
        'VersionVToolStripMenuItem
        '
        Me.VersionVToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Ver表示VToolStripMenuItem})
        Me.VersionVToolStripMenuItem.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VersionVToolStripMenuItem.Name = "VersionVToolStripMenuItem"
        Me.VersionVToolStripMenuItem.Size = New System.Drawing.Size(89, 20)
        Me.VersionVToolStripMenuItem.Text = "Version(&V)"
        '
        'Ver表示VToolStripMenuItem
        '
        Me.Ver表示VToolStripMenuItem.Name = "Ver表示VToolStripMenuItem"
        Me.Ver表示VToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.Ver表示VToolStripMenuItem.Text = "Ver表示(&V)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 585)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(740, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "ToolStripStatusLabel1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(157, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'tr2dMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 607)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "tr2dMainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TR2D"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 読み込みRToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了EToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 解析AToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 実行EToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 表示編集EToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 変形図ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents コピーCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VersionVToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Ver表示VToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents 要素応力SToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
End Class
