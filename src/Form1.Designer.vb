<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.FD = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LIn = New System.Windows.Forms.Label()
        Me.BCmdIn = New System.Windows.Forms.Button()
        Me.ChAllToOne = New System.Windows.Forms.CheckBox()
        Me.BCmdAbout = New System.Windows.Forms.Button()
        Me.ChSub = New System.Windows.Forms.CheckBox()
        Me.BCmdDo = New System.Windows.Forms.Button()
        Me.ChHV = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LIn
        '
        Me.LIn.AutoSize = True
        Me.LIn.Location = New System.Drawing.Point(20, 47)
        Me.LIn.Name = "LIn"
        Me.LIn.Size = New System.Drawing.Size(23, 12)
        Me.LIn.TabIndex = 14
        Me.LIn.Text = "C:\"
        Me.ToolTip1.SetToolTip(Me.LIn, "所有的Pdf文档必须处于本主目录下的子文件夹中")
        '
        'BCmdIn
        '
        Me.BCmdIn.Location = New System.Drawing.Point(8, 7)
        Me.BCmdIn.Name = "BCmdIn"
        Me.BCmdIn.Size = New System.Drawing.Size(113, 30)
        Me.BCmdIn.TabIndex = 11
        Me.BCmdIn.Tag = "输入主目录(&I)..."
        Me.BCmdIn.Text = "输入主目录(&I)..."
        Me.ToolTip1.SetToolTip(Me.BCmdIn, "所有的Pdf文档必须处于子文件夹中")
        Me.BCmdIn.UseVisualStyleBackColor = True
        '
        'ChAllToOne
        '
        Me.ChAllToOne.AutoSize = True
        Me.ChAllToOne.Location = New System.Drawing.Point(375, 9)
        Me.ChAllToOne.Name = "ChAllToOne"
        Me.ChAllToOne.Size = New System.Drawing.Size(252, 16)
        Me.ChAllToOne.TabIndex = 13
        Me.ChAllToOne.Text = "每个子文件中所有Pdf合并成一个Pdf大文档"
        Me.ToolTip1.SetToolTip(Me.ChAllToOne, "合并后的大文档以其子文件夹名为名，保存于其上一级目录中，且同时删除源文件")
        Me.ChAllToOne.UseVisualStyleBackColor = True
        '
        'BCmdAbout
        '
        Me.BCmdAbout.Location = New System.Drawing.Point(224, 9)
        Me.BCmdAbout.Name = "BCmdAbout"
        Me.BCmdAbout.Size = New System.Drawing.Size(67, 26)
        Me.BCmdAbout.TabIndex = 15
        Me.BCmdAbout.Text = "关于..."
        Me.BCmdAbout.UseVisualStyleBackColor = True
        '
        'ChSub
        '
        Me.ChSub.AutoSize = True
        Me.ChSub.Checked = True
        Me.ChSub.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChSub.Enabled = False
        Me.ChSub.Location = New System.Drawing.Point(297, 9)
        Me.ChSub.Name = "ChSub"
        Me.ChSub.Size = New System.Drawing.Size(72, 16)
        Me.ChSub.TabIndex = 13
        Me.ChSub.Text = "含子文件"
        Me.ChSub.UseVisualStyleBackColor = True
        '
        'BCmdDo
        '
        Me.BCmdDo.BackColor = System.Drawing.Color.Fuchsia
        Me.BCmdDo.Enabled = False
        Me.BCmdDo.Location = New System.Drawing.Point(129, 7)
        Me.BCmdDo.Name = "BCmdDo"
        Me.BCmdDo.Size = New System.Drawing.Size(89, 30)
        Me.BCmdDo.TabIndex = 12
        Me.BCmdDo.Tag = "合并Pdf"
        Me.BCmdDo.Text = "合并Pdf(&M)"
        Me.BCmdDo.UseVisualStyleBackColor = False
        '
        'ChHV
        '
        Me.ChHV.AutoSize = True
        Me.ChHV.Location = New System.Drawing.Point(297, 25)
        Me.ChHV.Name = "ChHV"
        Me.ChHV.Size = New System.Drawing.Size(108, 16)
        Me.ChHV.TabIndex = 16
        Me.ChHV.Text = "横向页面转纵向"
        Me.ChHV.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 81)
        Me.Controls.Add(Me.ChHV)
        Me.Controls.Add(Me.BCmdAbout)
        Me.Controls.Add(Me.LIn)
        Me.Controls.Add(Me.ChAllToOne)
        Me.Controls.Add(Me.ChSub)
        Me.Controls.Add(Me.BCmdDo)
        Me.Controls.Add(Me.BCmdIn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(647, 115)
        Me.MinimumSize = New System.Drawing.Size(647, 115)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "示例Pdf专用合并器"
        Me.Text = "示例Pdf专用合并器"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BCmdAbout As System.Windows.Forms.Button
    Friend WithEvents LIn As System.Windows.Forms.Label
    Friend WithEvents ChSub As System.Windows.Forms.CheckBox
    Friend WithEvents BCmdDo As System.Windows.Forms.Button
    Friend WithEvents BCmdIn As System.Windows.Forms.Button
    Friend WithEvents ChAllToOne As System.Windows.Forms.CheckBox
    Friend WithEvents ChHV As System.Windows.Forms.CheckBox

End Class
