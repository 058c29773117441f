<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.chkLASsync = New System.Windows.Forms.CheckBox()
        Me.chklasRGB = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lnkConnTest = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.proxyAddress = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.proxyUserName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.proxyPassword = New System.Windows.Forms.TextBox()
        Me.chkLASEle = New System.Windows.Forms.CheckBox()
        Me.chkPannos = New System.Windows.Forms.CheckBox()
        Me.chkAssets = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLocalPotree = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'chkLASsync
        '
        Me.chkLASsync.AutoSize = True
        Me.chkLASsync.Location = New System.Drawing.Point(13, 13)
        Me.chkLASsync.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLASsync.Name = "chkLASsync"
        Me.chkLASsync.Size = New System.Drawing.Size(273, 21)
        Me.chkLASsync.TabIndex = 1
        Me.chkLASsync.Text = "LAS Point Cloud Processing && Syncing"
        Me.chkLASsync.UseVisualStyleBackColor = True
        '
        'chklasRGB
        '
        Me.chklasRGB.AutoSize = True
        Me.chklasRGB.Location = New System.Drawing.Point(41, 40)
        Me.chklasRGB.Margin = New System.Windows.Forms.Padding(4)
        Me.chklasRGB.Name = "chklasRGB"
        Me.chklasRGB.Size = New System.Drawing.Size(127, 21)
        Me.chklasRGB.TabIndex = 4
        Me.chklasRGB.Text = "RGB Color LAS"
        Me.chklasRGB.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(13, 345)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(441, 30)
        Me.btnSave.TabIndex = 52
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lnkConnTest
        '
        Me.lnkConnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkConnTest.AutoSize = True
        Me.lnkConnTest.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkConnTest.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkConnTest.Location = New System.Drawing.Point(171, 321)
        Me.lnkConnTest.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkConnTest.Name = "lnkConnTest"
        Me.lnkConnTest.Size = New System.Drawing.Size(120, 19)
        Me.lnkConnTest.TabIndex = 51
        Me.lnkConnTest.TabStop = True
        Me.lnkConnTest.Text = "ConnectionTest"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(13, 204)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 17)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Address:Port"
        '
        'proxyAddress
        '
        Me.proxyAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.proxyAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.proxyAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.proxyAddress.Location = New System.Drawing.Point(111, 201)
        Me.proxyAddress.Margin = New System.Windows.Forms.Padding(4)
        Me.proxyAddress.Name = "proxyAddress"
        Me.proxyAddress.Size = New System.Drawing.Size(344, 22)
        Me.proxyAddress.TabIndex = 39
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(13, 234)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Username"
        '
        'proxyUserName
        '
        Me.proxyUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.proxyUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.proxyUserName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.proxyUserName.Location = New System.Drawing.Point(111, 231)
        Me.proxyUserName.Margin = New System.Windows.Forms.Padding(4)
        Me.proxyUserName.Name = "proxyUserName"
        Me.proxyUserName.Size = New System.Drawing.Size(207, 22)
        Me.proxyUserName.TabIndex = 41
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 266)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 17)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Password"
        '
        'proxyPassword
        '
        Me.proxyPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.proxyPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.proxyPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.proxyPassword.Location = New System.Drawing.Point(111, 263)
        Me.proxyPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.proxyPassword.Name = "proxyPassword"
        Me.proxyPassword.Size = New System.Drawing.Size(207, 22)
        Me.proxyPassword.TabIndex = 43
        '
        'chkLASEle
        '
        Me.chkLASEle.AutoSize = True
        Me.chkLASEle.Location = New System.Drawing.Point(41, 65)
        Me.chkLASEle.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLASEle.Name = "chkLASEle"
        Me.chkLASEle.Size = New System.Drawing.Size(118, 21)
        Me.chkLASEle.TabIndex = 53
        Me.chkLASEle.Text = "Elevation LAS"
        Me.chkLASEle.UseVisualStyleBackColor = True
        '
        'chkPannos
        '
        Me.chkPannos.AutoSize = True
        Me.chkPannos.Location = New System.Drawing.Point(13, 94)
        Me.chkPannos.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPannos.Name = "chkPannos"
        Me.chkPannos.Size = New System.Drawing.Size(213, 21)
        Me.chkPannos.TabIndex = 54
        Me.chkPannos.Text = "Panoramic Image Processing"
        Me.chkPannos.UseVisualStyleBackColor = True
        '
        'chkAssets
        '
        Me.chkAssets.AutoSize = True
        Me.chkAssets.Location = New System.Drawing.Point(13, 123)
        Me.chkAssets.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAssets.Name = "chkAssets"
        Me.chkAssets.Size = New System.Drawing.Size(139, 21)
        Me.chkAssets.TabIndex = 55
        Me.chkAssets.Text = "Asset Processing"
        Me.chkAssets.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(13, 155)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 17)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Local Potree Folder"
        '
        'txtLocalPotree
        '
        Me.txtLocalPotree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocalPotree.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.txtLocalPotree.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtLocalPotree.Location = New System.Drawing.Point(175, 152)
        Me.txtLocalPotree.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLocalPotree.Name = "txtLocalPotree"
        Me.txtLocalPotree.Size = New System.Drawing.Size(280, 22)
        Me.txtLocalPotree.TabIndex = 56
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(468, 401)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtLocalPotree)
        Me.Controls.Add(Me.chkAssets)
        Me.Controls.Add(Me.chkPannos)
        Me.Controls.Add(Me.chkLASEle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.proxyPassword)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.proxyUserName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.proxyAddress)
        Me.Controls.Add(Me.lnkConnTest)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chklasRGB)
        Me.Controls.Add(Me.chkLASsync)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.Text = "Options - Ver 3.0"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkLASsync As System.Windows.Forms.CheckBox
    Friend WithEvents chklasRGB As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lnkConnTest As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents proxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents proxyUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents proxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkLASEle As System.Windows.Forms.CheckBox
    Friend WithEvents chkPannos As System.Windows.Forms.CheckBox
    Friend WithEvents chkAssets As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtLocalPotree As System.Windows.Forms.TextBox
End Class
