<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ADUtil
#Region " Windows Form Designer generated code "

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstUserId As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ADUtil))
        Me.lstUserId = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstUserId
        '
        Me.lstUserId.AccessibleDescription = resources.GetString("lstUserId.AccessibleDescription")
        Me.lstUserId.AccessibleName = resources.GetString("lstUserId.AccessibleName")
        Me.lstUserId.Anchor = CType(resources.GetObject("lstUserId.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lstUserId.BackgroundImage = CType(resources.GetObject("lstUserId.BackgroundImage"), System.Drawing.Image)
        Me.lstUserId.Dock = CType(resources.GetObject("lstUserId.Dock"), System.Windows.Forms.DockStyle)
        Me.lstUserId.Enabled = CType(resources.GetObject("lstUserId.Enabled"), Boolean)
        Me.lstUserId.Font = CType(resources.GetObject("lstUserId.Font"), System.Drawing.Font)
        Me.lstUserId.HorizontalScrollbar = CType(resources.GetObject("lstUserId.HorizontalScrollbar"), Boolean)
        Me.lstUserId.ImeMode = CType(resources.GetObject("lstUserId.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lstUserId.IntegralHeight = CType(resources.GetObject("lstUserId.IntegralHeight"), Boolean)
        Me.lstUserId.ItemHeight = CType(resources.GetObject("lstUserId.ItemHeight"), Integer)
        Me.lstUserId.Location = CType(resources.GetObject("lstUserId.Location"), System.Drawing.Point)
        Me.lstUserId.Name = "lstUserId"
        Me.lstUserId.RightToLeft = CType(resources.GetObject("lstUserId.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lstUserId.ScrollAlwaysVisible = CType(resources.GetObject("lstUserId.ScrollAlwaysVisible"), Boolean)
        Me.lstUserId.Size = CType(resources.GetObject("lstUserId.Size"), System.Drawing.Size)
        Me.lstUserId.TabIndex = CType(resources.GetObject("lstUserId.TabIndex"), Integer)
        Me.lstUserId.Visible = CType(resources.GetObject("lstUserId.Visible"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
        Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
        Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
        Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'btnAdd
        '
        Me.btnAdd.AccessibleDescription = resources.GetString("btnAdd.AccessibleDescription")
        Me.btnAdd.AccessibleName = resources.GetString("btnAdd.AccessibleName")
        Me.btnAdd.Anchor = CType(resources.GetObject("btnAdd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.BackgroundImage = CType(resources.GetObject("btnAdd.BackgroundImage"), System.Drawing.Image)
        Me.btnAdd.Dock = CType(resources.GetObject("btnAdd.Dock"), System.Windows.Forms.DockStyle)
        Me.btnAdd.Enabled = CType(resources.GetObject("btnAdd.Enabled"), Boolean)
        Me.btnAdd.FlatStyle = CType(resources.GetObject("btnAdd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnAdd.Font = CType(resources.GetObject("btnAdd.Font"), System.Drawing.Font)
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.ImageAlign = CType(resources.GetObject("btnAdd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnAdd.ImageIndex = CType(resources.GetObject("btnAdd.ImageIndex"), Integer)
        Me.btnAdd.ImeMode = CType(resources.GetObject("btnAdd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnAdd.Location = CType(resources.GetObject("btnAdd.Location"), System.Drawing.Point)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.RightToLeft = CType(resources.GetObject("btnAdd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnAdd.Size = CType(resources.GetObject("btnAdd.Size"), System.Drawing.Size)
        Me.btnAdd.TabIndex = CType(resources.GetObject("btnAdd.TabIndex"), Integer)
        Me.btnAdd.Text = resources.GetString("btnAdd.Text")
        Me.btnAdd.TextAlign = CType(resources.GetObject("btnAdd.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnAdd.Visible = CType(resources.GetObject("btnAdd.Visible"), Boolean)
        '
        'txtLastName
        '
        Me.txtLastName.AccessibleDescription = resources.GetString("txtLastName.AccessibleDescription")
        Me.txtLastName.AccessibleName = resources.GetString("txtLastName.AccessibleName")
        Me.txtLastName.Anchor = CType(resources.GetObject("txtLastName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.AutoSize = CType(resources.GetObject("txtLastName.AutoSize"), Boolean)
        Me.txtLastName.BackgroundImage = CType(resources.GetObject("txtLastName.BackgroundImage"), System.Drawing.Image)
        Me.txtLastName.Dock = CType(resources.GetObject("txtLastName.Dock"), System.Windows.Forms.DockStyle)
        Me.txtLastName.Enabled = CType(resources.GetObject("txtLastName.Enabled"), Boolean)
        Me.txtLastName.Font = CType(resources.GetObject("txtLastName.Font"), System.Drawing.Font)
        Me.txtLastName.ImeMode = CType(resources.GetObject("txtLastName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtLastName.Location = CType(resources.GetObject("txtLastName.Location"), System.Drawing.Point)
        Me.txtLastName.MaxLength = CType(resources.GetObject("txtLastName.MaxLength"), Integer)
        Me.txtLastName.MultiLine = CType(resources.GetObject("txtLastName.MultiLine"), Boolean)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.PasswordChar = CType(resources.GetObject("txtLastName.PasswordChar"), Char)
        Me.txtLastName.RightToLeft = CType(resources.GetObject("txtLastName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtLastName.ScrollBars = CType(resources.GetObject("txtLastName.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtLastName.Size = CType(resources.GetObject("txtLastName.Size"), System.Drawing.Size)
        Me.txtLastName.TabIndex = CType(resources.GetObject("txtLastName.TabIndex"), Integer)
        Me.txtLastName.Text = resources.GetString("txtLastName.Text")
        Me.txtLastName.TextAlign = CType(resources.GetObject("txtLastName.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtLastName.Visible = CType(resources.GetObject("txtLastName.Visible"), Boolean)
        Me.txtLastName.WordWrap = CType(resources.GetObject("txtLastName.WordWrap"), Boolean)
        '
        'txtFirstName
        '
        Me.txtFirstName.AccessibleDescription = resources.GetString("txtFirstName.AccessibleDescription")
        Me.txtFirstName.AccessibleName = resources.GetString("txtFirstName.AccessibleName")
        Me.txtFirstName.Anchor = CType(resources.GetObject("txtFirstName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtFirstName.AutoSize = CType(resources.GetObject("txtFirstName.AutoSize"), Boolean)
        Me.txtFirstName.BackgroundImage = CType(resources.GetObject("txtFirstName.BackgroundImage"), System.Drawing.Image)
        Me.txtFirstName.Dock = CType(resources.GetObject("txtFirstName.Dock"), System.Windows.Forms.DockStyle)
        Me.txtFirstName.Enabled = CType(resources.GetObject("txtFirstName.Enabled"), Boolean)
        Me.txtFirstName.Font = CType(resources.GetObject("txtFirstName.Font"), System.Drawing.Font)
        Me.txtFirstName.ImeMode = CType(resources.GetObject("txtFirstName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtFirstName.Location = CType(resources.GetObject("txtFirstName.Location"), System.Drawing.Point)
        Me.txtFirstName.MaxLength = CType(resources.GetObject("txtFirstName.MaxLength"), Integer)
        Me.txtFirstName.MultiLine = CType(resources.GetObject("txtFirstName.MultiLine"), Boolean)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.PasswordChar = CType(resources.GetObject("txtFirstName.PasswordChar"), Char)
        Me.txtFirstName.RightToLeft = CType(resources.GetObject("txtFirstName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtFirstName.ScrollBars = CType(resources.GetObject("txtFirstName.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtFirstName.Size = CType(resources.GetObject("txtFirstName.Size"), System.Drawing.Size)
        Me.txtFirstName.TabIndex = CType(resources.GetObject("txtFirstName.TabIndex"), Integer)
        Me.txtFirstName.Text = resources.GetString("txtFirstName.Text")
        Me.txtFirstName.TextAlign = CType(resources.GetObject("txtFirstName.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtFirstName.Visible = CType(resources.GetObject("txtFirstName.Visible"), Boolean)
        Me.txtFirstName.WordWrap = CType(resources.GetObject("txtFirstName.WordWrap"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
        Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
        Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
        Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
        Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
        Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
        Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
        Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'btnSubmit
        '
        Me.btnSubmit.AccessibleDescription = resources.GetString("btnSubmit.AccessibleDescription")
        Me.btnSubmit.AccessibleName = resources.GetString("btnSubmit.AccessibleName")
        Me.btnSubmit.Anchor = CType(resources.GetObject("btnSubmit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnSubmit.BackgroundImage = CType(resources.GetObject("btnSubmit.BackgroundImage"), System.Drawing.Image)
        Me.btnSubmit.Dock = CType(resources.GetObject("btnSubmit.Dock"), System.Windows.Forms.DockStyle)
        Me.btnSubmit.Enabled = CType(resources.GetObject("btnSubmit.Enabled"), Boolean)
        Me.btnSubmit.FlatStyle = CType(resources.GetObject("btnSubmit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnSubmit.Font = CType(resources.GetObject("btnSubmit.Font"), System.Drawing.Font)
        Me.btnSubmit.Image = CType(resources.GetObject("btnSubmit.Image"), System.Drawing.Image)
        Me.btnSubmit.ImageAlign = CType(resources.GetObject("btnSubmit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnSubmit.ImageIndex = CType(resources.GetObject("btnSubmit.ImageIndex"), Integer)
        Me.btnSubmit.ImeMode = CType(resources.GetObject("btnSubmit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnSubmit.Location = CType(resources.GetObject("btnSubmit.Location"), System.Drawing.Point)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.RightToLeft = CType(resources.GetObject("btnSubmit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnSubmit.Size = CType(resources.GetObject("btnSubmit.Size"), System.Drawing.Size)
        Me.btnSubmit.TabIndex = CType(resources.GetObject("btnSubmit.TabIndex"), Integer)
        Me.btnSubmit.Text = resources.GetString("btnSubmit.Text")
        Me.btnSubmit.TextAlign = CType(resources.GetObject("btnSubmit.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnSubmit.Visible = CType(resources.GetObject("btnSubmit.Visible"), Boolean)
        '
        'txtUserId
        '
        Me.txtUserId.AccessibleDescription = resources.GetString("txtUserId.AccessibleDescription")
        Me.txtUserId.AccessibleName = resources.GetString("txtUserId.AccessibleName")
        Me.txtUserId.Anchor = CType(resources.GetObject("txtUserId.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtUserId.AutoSize = CType(resources.GetObject("txtUserId.AutoSize"), Boolean)
        Me.txtUserId.BackgroundImage = CType(resources.GetObject("txtUserId.BackgroundImage"), System.Drawing.Image)
        Me.txtUserId.Dock = CType(resources.GetObject("txtUserId.Dock"), System.Windows.Forms.DockStyle)
        Me.txtUserId.Enabled = CType(resources.GetObject("txtUserId.Enabled"), Boolean)
        Me.txtUserId.Font = CType(resources.GetObject("txtUserId.Font"), System.Drawing.Font)
        Me.txtUserId.ImeMode = CType(resources.GetObject("txtUserId.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtUserId.Location = CType(resources.GetObject("txtUserId.Location"), System.Drawing.Point)
        Me.txtUserId.MaxLength = CType(resources.GetObject("txtUserId.MaxLength"), Integer)
        Me.txtUserId.MultiLine = CType(resources.GetObject("txtUserId.MultiLine"), Boolean)
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.PasswordChar = CType(resources.GetObject("txtUserId.PasswordChar"), Char)
        Me.txtUserId.RightToLeft = CType(resources.GetObject("txtUserId.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtUserId.ScrollBars = CType(resources.GetObject("txtUserId.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtUserId.Size = CType(resources.GetObject("txtUserId.Size"), System.Drawing.Size)
        Me.txtUserId.TabIndex = CType(resources.GetObject("txtUserId.TabIndex"), Integer)
        Me.txtUserId.Text = resources.GetString("txtUserId.Text")
        Me.txtUserId.TextAlign = CType(resources.GetObject("txtUserId.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtUserId.Visible = CType(resources.GetObject("txtUserId.Visible"), Boolean)
        Me.txtUserId.WordWrap = CType(resources.GetObject("txtUserId.WordWrap"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = resources.GetString("Label4.AccessibleDescription")
        Me.Label4.AccessibleName = resources.GetString("Label4.AccessibleName")
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
        Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
        Me.Label4.Font = CType(resources.GetObject("Label4.Font"), System.Drawing.Font)
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = CType(resources.GetObject("Label4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label4.ImageIndex = CType(resources.GetObject("Label4.ImageIndex"), Integer)
        Me.Label4.ImeMode = CType(resources.GetObject("Label4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.Point)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = CType(resources.GetObject("Label4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label4.Size = CType(resources.GetObject("Label4.Size"), System.Drawing.Size)
        Me.Label4.TabIndex = CType(resources.GetObject("Label4.TabIndex"), Integer)
        Me.Label4.Text = resources.GetString("Label4.Text")
        Me.Label4.TextAlign = CType(resources.GetObject("Label4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = resources.GetString("Label5.AccessibleDescription")
        Me.Label5.AccessibleName = resources.GetString("Label5.AccessibleName")
        Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
        Me.Label5.Dock = CType(resources.GetObject("Label5.Dock"), System.Windows.Forms.DockStyle)
        Me.Label5.Enabled = CType(resources.GetObject("Label5.Enabled"), Boolean)
        Me.Label5.Font = CType(resources.GetObject("Label5.Font"), System.Drawing.Font)
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.ImageAlign = CType(resources.GetObject("Label5.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label5.ImageIndex = CType(resources.GetObject("Label5.ImageIndex"), Integer)
        Me.Label5.ImeMode = CType(resources.GetObject("Label5.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label5.Location = CType(resources.GetObject("Label5.Location"), System.Drawing.Point)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = CType(resources.GetObject("Label5.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label5.Size = CType(resources.GetObject("Label5.Size"), System.Drawing.Size)
        Me.Label5.TabIndex = CType(resources.GetObject("Label5.TabIndex"), Integer)
        Me.Label5.Text = resources.GetString("Label5.Text")
        Me.Label5.TextAlign = CType(resources.GetObject("Label5.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label5.Visible = CType(resources.GetObject("Label5.Visible"), Boolean)
        '
        'ADUtil
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.AutoScrollPosition = CType(resources.GetObject("$this.AutoScrollPosition"), System.Drawing.Point)
        Me.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtUserId)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lstUserId)
        Me.Controls.Add(Me.btnAdd)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "ADUtil"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.WindowState = CType(resources.GetObject("$this.WindowState"), System.Windows.Forms.FormWindowState)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
