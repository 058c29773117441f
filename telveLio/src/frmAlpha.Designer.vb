<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAlpha
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lnkSettings = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.lnkRefresh = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.lnkNext = New System.Windows.Forms.LinkLabel()
        Me.lblProcessingFile = New System.Windows.Forms.Label()
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.TimerAutoMate = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(-4, 89)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(973, 1)
        Me.Label8.TabIndex = 46
        '
        'lnkSettings
        '
        Me.lnkSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkSettings.AutoSize = True
        Me.lnkSettings.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkSettings.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkSettings.Location = New System.Drawing.Point(817, 51)
        Me.lnkSettings.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkSettings.Name = "lnkSettings"
        Me.lnkSettings.Size = New System.Drawing.Size(67, 19)
        Me.lnkSettings.TabIndex = 45
        Me.lnkSettings.TabStop = True
        Me.lnkSettings.Text = "Settings"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(16, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 19)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Company"
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.txtCompany.Location = New System.Drawing.Point(180, 48)
        Me.txtCompany.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(555, 27)
        Me.txtCompany.TabIndex = 41
        '
        'chkAuto
        '
        Me.chkAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkAuto.ForeColor = System.Drawing.Color.White
        Me.chkAuto.Location = New System.Drawing.Point(764, 15)
        Me.chkAuto.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(102, 24)
        Me.chkAuto.TabIndex = 44
        Me.chkAuto.Text = "Automate"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'lnkRefresh
        '
        Me.lnkRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkRefresh.AutoSize = True
        Me.lnkRefresh.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkRefresh.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkRefresh.Location = New System.Drawing.Point(743, 52)
        Me.lnkRefresh.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkRefresh.Name = "lnkRefresh"
        Me.lnkRefresh.Size = New System.Drawing.Size(66, 19)
        Me.lnkRefresh.TabIndex = 43
        Me.lnkRefresh.TabStop = True
        Me.lnkRefresh.Text = "Refresh"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 19)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Parent Folder"
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.txtFolder.Location = New System.Drawing.Point(180, 13)
        Me.txtFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(555, 27)
        Me.txtFolder.TabIndex = 39
        '
        'lnkNext
        '
        Me.lnkNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkNext.AutoSize = True
        Me.lnkNext.Font = New System.Drawing.Font("Arial", 20.0!)
        Me.lnkNext.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkNext.Location = New System.Drawing.Point(356, 224)
        Me.lnkNext.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkNext.Name = "lnkNext"
        Me.lnkNext.Size = New System.Drawing.Size(289, 39)
        Me.lnkNext.TabIndex = 47
        Me.lnkNext.TabStop = True
        Me.lnkNext.Text = "Perform Next Task"
        '
        'lblProcessingFile
        '
        Me.lblProcessingFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProcessingFile.AutoSize = True
        Me.lblProcessingFile.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblProcessingFile.ForeColor = System.Drawing.Color.White
        Me.lblProcessingFile.Location = New System.Drawing.Point(15, 443)
        Me.lblProcessingFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProcessingFile.Name = "lblProcessingFile"
        Me.lblProcessingFile.Size = New System.Drawing.Size(105, 16)
        Me.lblProcessingFile.TabIndex = 49
        Me.lblProcessingFile.Text = "Processing File"
        '
        'lblFunction
        '
        Me.lblFunction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFunction.AutoSize = True
        Me.lblFunction.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblFunction.ForeColor = System.Drawing.Color.White
        Me.lblFunction.Location = New System.Drawing.Point(15, 422)
        Me.lblFunction.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(74, 16)
        Me.lblFunction.TabIndex = 48
        Me.lblFunction.Text = "<process>"
        '
        'TimerAutoMate
        '
        Me.TimerAutoMate.Interval = 1000
        '
        'frmAlpha
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(967, 462)
        Me.Controls.Add(Me.lblProcessingFile)
        Me.Controls.Add(Me.lblFunction)
        Me.Controls.Add(Me.lnkNext)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lnkSettings)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCompany)
        Me.Controls.Add(Me.chkAuto)
        Me.Controls.Add(Me.lnkRefresh)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFolder)
        Me.Name = "frmAlpha"
        Me.Text = "frmAlpha"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label8 As Label
    Friend WithEvents lnkSettings As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents txtCompany As TextBox
    Friend WithEvents chkAuto As CheckBox
    Friend WithEvents lnkRefresh As LinkLabel
    Friend WithEvents Label1 As Label
    Friend WithEvents txtFolder As TextBox
    Friend WithEvents lnkNext As LinkLabel
    Friend WithEvents lblProcessingFile As Label
    Friend WithEvents lblFunction As Label
    Friend WithEvents TimerAutoMate As Timer
End Class
