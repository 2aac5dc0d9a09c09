<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Alt_Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btn_altForm As System.Windows.Forms.Button
    Friend WithEvents gb_alerts As System.Windows.Forms.GroupBox
    Friend WithEvents gb_actions As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gb_LastRefresh As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_DateTime As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents spSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Alt_Form))
        Me.btn_altForm = New System.Windows.Forms.Button()
        Me.gb_alerts = New System.Windows.Forms.GroupBox()
        Me.gb_actions = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gb_LastRefresh = New System.Windows.Forms.GroupBox()
        Me.lbl_DateTime = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.spSplitter = New System.Windows.Forms.Splitter()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.gb_LastRefresh.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_altForm
        '
        Me.btn_altForm.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_altForm.Location = New System.Drawing.Point(136, 392)
        Me.btn_altForm.Name = "btn_altForm"
        Me.btn_altForm.Size = New System.Drawing.Size(75, 23)
        Me.btn_altForm.TabIndex = 1
        Me.btn_altForm.Text = "&Close"
        Me.ToolTip1.SetToolTip(Me.btn_altForm, "NOT USED ANY MORE - USE WPF ONE INSTEAD")
        '
        'gb_alerts
        '
        Me.gb_alerts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_alerts.Location = New System.Drawing.Point(0, 0)
        Me.gb_alerts.Name = "gb_alerts"
        Me.gb_alerts.Size = New System.Drawing.Size(344, 232)
        Me.gb_alerts.TabIndex = 2
        Me.gb_alerts.TabStop = False
        Me.gb_alerts.Text = "Alerts"
        '
        'gb_actions
        '
        Me.gb_actions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gb_actions.Location = New System.Drawing.Point(0, 232)
        Me.gb_actions.Name = "gb_actions"
        Me.gb_actions.Size = New System.Drawing.Size(344, 152)
        Me.gb_actions.TabIndex = 0
        Me.gb_actions.TabStop = False
        Me.gb_actions.Text = "Actions"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(7, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "High"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(219, 386)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 30)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Priority"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(86, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Low"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.Label2.Location = New System.Drawing.Point(40, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Medium"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gb_LastRefresh
        '
        Me.gb_LastRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gb_LastRefresh.Controls.Add(Me.lbl_DateTime)
        Me.gb_LastRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb_LastRefresh.Location = New System.Drawing.Point(8, 386)
        Me.gb_LastRefresh.Name = "gb_LastRefresh"
        Me.gb_LastRefresh.Size = New System.Drawing.Size(120, 32)
        Me.gb_LastRefresh.TabIndex = 8
        Me.gb_LastRefresh.TabStop = False
        Me.gb_LastRefresh.Text = " Last Refresh"
        '
        'lbl_DateTime
        '
        Me.lbl_DateTime.Location = New System.Drawing.Point(8, 12)
        Me.lbl_DateTime.Name = "lbl_DateTime"
        Me.lbl_DateTime.Size = New System.Drawing.Size(104, 12)
        Me.lbl_DateTime.TabIndex = 6
        Me.lbl_DateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.spSplitter)
        Me.Panel1.Controls.Add(Me.gb_alerts)
        Me.Panel1.Controls.Add(Me.gb_actions)
        Me.Panel1.Location = New System.Drawing.Point(2, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 384)
        Me.Panel1.TabIndex = 9
        '
        'spSplitter
        '
        Me.spSplitter.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.spSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.spSplitter.Location = New System.Drawing.Point(0, 229)
        Me.spSplitter.Name = "spSplitter"
        Me.spSplitter.Size = New System.Drawing.Size(344, 3)
        Me.spSplitter.TabIndex = 3
        Me.spSplitter.TabStop = False
        '
        'Alt_Form
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(348, 422)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_altForm)
        Me.Controls.Add(Me.gb_LastRefresh)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 350)
        Me.Name = "Alt_Form"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PNR Watcher"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.gb_LastRefresh.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
