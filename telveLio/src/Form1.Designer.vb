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
        Me.progressFileList = New System.Windows.Forms.ProgressBar()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lnkStart = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.lnkAbort = New System.Windows.Forms.LinkLabel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblFolderCount = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblLAScount = New System.Windows.Forms.Label()
        Me.lnkStartLasConv = New System.Windows.Forms.LinkLabel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblPotreeZips = New System.Windows.Forms.Label()
        Me.lnkStartZIPupload = New System.Windows.Forms.LinkLabel()
        Me.lnkRefresh = New System.Windows.Forms.LinkLabel()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.TimerAutoMate = New System.Windows.Forms.Timer(Me.components)
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.PanelAdvanced = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblWMSFileCount = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lnkWMSUpload = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lnkStartVideoConversion = New System.Windows.Forms.LinkLabel()
        Me.lblSideImageCount = New System.Windows.Forms.Label()
        Me.lblSideVideoCount = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PanelSimple = New System.Windows.Forms.Panel()
        Me.lnkSimpleUpload = New System.Windows.Forms.LinkLabel()
        Me.lblSimpleFileCount = New System.Windows.Forms.Label()
        Me.lblSimpleFolderCount = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lnkSettings = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblProcessingFile = New System.Windows.Forms.Label()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAdvanced.SuspendLayout()
        Me.PanelSimple.SuspendLayout()
        Me.SuspendLayout()
        '
        'progressFileList
        '
        Me.progressFileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progressFileList.ForeColor = System.Drawing.Color.DarkOrange
        Me.progressFileList.Location = New System.Drawing.Point(25, 590)
        Me.progressFileList.Margin = New System.Windows.Forms.Padding(4)
        Me.progressFileList.Name = "progressFileList"
        Me.progressFileList.Size = New System.Drawing.Size(679, 27)
        Me.progressFileList.TabIndex = 0
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.txtFolder.Location = New System.Drawing.Point(180, 14)
        Me.txtFolder.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(388, 27)
        Me.txtFolder.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(16, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 19)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Parent Folder"
        '
        'lnkStart
        '
        Me.lnkStart.AutoSize = True
        Me.lnkStart.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkStart.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkStart.Location = New System.Drawing.Point(449, 14)
        Me.lnkStart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkStart.Name = "lnkStart"
        Me.lnkStart.Size = New System.Drawing.Size(98, 19)
        Me.lnkStart.TabIndex = 3
        Me.lnkStart.TabStop = True
        Me.lnkStart.Text = "Start Upload"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(16, 53)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 19)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Company"
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.txtCompany.Location = New System.Drawing.Point(180, 49)
        Me.txtCompany.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(272, 27)
        Me.txtCompany.TabIndex = 4
        '
        'lnkAbort
        '
        Me.lnkAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAbort.AutoSize = True
        Me.lnkAbort.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkAbort.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkAbort.Location = New System.Drawing.Point(649, 624)
        Me.lnkAbort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkAbort.Name = "lnkAbort"
        Me.lnkAbort.Size = New System.Drawing.Size(48, 19)
        Me.lnkAbort.TabIndex = 6
        Me.lnkAbort.TabStop = True
        Me.lnkAbort.Text = "Abort"
        Me.lnkAbort.Visible = False
        '
        'picPreview
        '
        Me.picPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPreview.Location = New System.Drawing.Point(166, 352)
        Me.picPreview.Margin = New System.Windows.Forms.Padding(4)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(552, 187)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPreview.TabIndex = 7
        Me.picPreview.TabStop = False
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblCount.ForeColor = System.Drawing.Color.White
        Me.lblCount.Location = New System.Drawing.Point(264, 14)
        Me.lblCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(59, 16)
        Me.lblCount.TabIndex = 8
        Me.lblCount.Text = "<count>"
        '
        'lblFolderCount
        '
        Me.lblFolderCount.AutoSize = True
        Me.lblFolderCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblFolderCount.ForeColor = System.Drawing.Color.White
        Me.lblFolderCount.Location = New System.Drawing.Point(195, 14)
        Me.lblFolderCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFolderCount.Name = "lblFolderCount"
        Me.lblFolderCount.Size = New System.Drawing.Size(59, 16)
        Me.lblFolderCount.TabIndex = 9
        Me.lblFolderCount.Text = "<count>"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(11, 11)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(119, 19)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Imagery (*.jpg)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(11, 44)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(137, 19)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "LAS Point Clouds"
        '
        'lblLAScount
        '
        Me.lblLAScount.AutoSize = True
        Me.lblLAScount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblLAScount.ForeColor = System.Drawing.Color.White
        Me.lblLAScount.Location = New System.Drawing.Point(195, 47)
        Me.lblLAScount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLAScount.Name = "lblLAScount"
        Me.lblLAScount.Size = New System.Drawing.Size(59, 16)
        Me.lblLAScount.TabIndex = 13
        Me.lblLAScount.Text = "<count>"
        '
        'lnkStartLasConv
        '
        Me.lnkStartLasConv.AutoSize = True
        Me.lnkStartLasConv.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkStartLasConv.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkStartLasConv.Location = New System.Drawing.Point(449, 49)
        Me.lnkStartLasConv.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkStartLasConv.Name = "lnkStartLasConv"
        Me.lnkStartLasConv.Size = New System.Drawing.Size(130, 19)
        Me.lnkStartLasConv.TabIndex = 11
        Me.lnkStartLasConv.TabStop = True
        Me.lnkStartLasConv.Text = "Start Conversion"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(56, 76)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 19)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Potree Clouds"
        '
        'lblPotreeZips
        '
        Me.lblPotreeZips.AutoSize = True
        Me.lblPotreeZips.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblPotreeZips.ForeColor = System.Drawing.Color.White
        Me.lblPotreeZips.Location = New System.Drawing.Point(195, 79)
        Me.lblPotreeZips.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPotreeZips.Name = "lblPotreeZips"
        Me.lblPotreeZips.Size = New System.Drawing.Size(59, 16)
        Me.lblPotreeZips.TabIndex = 17
        Me.lblPotreeZips.Text = "<count>"
        '
        'lnkStartZIPupload
        '
        Me.lnkStartZIPupload.AutoSize = True
        Me.lnkStartZIPupload.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkStartZIPupload.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkStartZIPupload.Location = New System.Drawing.Point(449, 79)
        Me.lnkStartZIPupload.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkStartZIPupload.Name = "lnkStartZIPupload"
        Me.lnkStartZIPupload.Size = New System.Drawing.Size(98, 19)
        Me.lnkStartZIPupload.TabIndex = 15
        Me.lnkStartZIPupload.TabStop = True
        Me.lnkStartZIPupload.Text = "Start Upload"
        '
        'lnkRefresh
        '
        Me.lnkRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkRefresh.AutoSize = True
        Me.lnkRefresh.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkRefresh.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkRefresh.Location = New System.Drawing.Point(461, 53)
        Me.lnkRefresh.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkRefresh.Name = "lnkRefresh"
        Me.lnkRefresh.Size = New System.Drawing.Size(66, 19)
        Me.lnkRefresh.TabIndex = 19
        Me.lnkRefresh.TabStop = True
        Me.lnkRefresh.Text = "Refresh"
        '
        'chkAuto
        '
        Me.chkAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkAuto.ForeColor = System.Drawing.Color.White
        Me.chkAuto.Location = New System.Drawing.Point(597, 16)
        Me.chkAuto.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(102, 24)
        Me.chkAuto.TabIndex = 20
        Me.chkAuto.Text = "Automate"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'TimerAutoMate
        '
        Me.TimerAutoMate.Interval = 5000
        '
        'lblFunction
        '
        Me.lblFunction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFunction.AutoSize = True
        Me.lblFunction.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblFunction.ForeColor = System.Drawing.Color.White
        Me.lblFunction.Location = New System.Drawing.Point(21, 626)
        Me.lblFunction.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(74, 16)
        Me.lblFunction.TabIndex = 21
        Me.lblFunction.Text = "<process>"
        '
        'PanelAdvanced
        '
        Me.PanelAdvanced.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelAdvanced.Controls.Add(Me.Label6)
        Me.PanelAdvanced.Controls.Add(Me.LinkLabel1)
        Me.PanelAdvanced.Controls.Add(Me.lblWMSFileCount)
        Me.PanelAdvanced.Controls.Add(Me.Label11)
        Me.PanelAdvanced.Controls.Add(Me.Label12)
        Me.PanelAdvanced.Controls.Add(Me.lnkWMSUpload)
        Me.PanelAdvanced.Controls.Add(Me.Label3)
        Me.PanelAdvanced.Controls.Add(Me.lnkStartVideoConversion)
        Me.PanelAdvanced.Controls.Add(Me.lblSideImageCount)
        Me.PanelAdvanced.Controls.Add(Me.lblSideVideoCount)
        Me.PanelAdvanced.Controls.Add(Me.LinkLabel2)
        Me.PanelAdvanced.Controls.Add(Me.Label10)
        Me.PanelAdvanced.Controls.Add(Me.lnkStart)
        Me.PanelAdvanced.Controls.Add(Me.lblCount)
        Me.PanelAdvanced.Controls.Add(Me.lblFolderCount)
        Me.PanelAdvanced.Controls.Add(Me.Label4)
        Me.PanelAdvanced.Controls.Add(Me.Label7)
        Me.PanelAdvanced.Controls.Add(Me.lnkStartLasConv)
        Me.PanelAdvanced.Controls.Add(Me.lblPotreeZips)
        Me.PanelAdvanced.Controls.Add(Me.lblLAScount)
        Me.PanelAdvanced.Controls.Add(Me.lnkStartZIPupload)
        Me.PanelAdvanced.Controls.Add(Me.Label5)
        Me.PanelAdvanced.Location = New System.Drawing.Point(5, 103)
        Me.PanelAdvanced.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelAdvanced.Name = "PanelAdvanced"
        Me.PanelAdvanced.Size = New System.Drawing.Size(719, 241)
        Me.PanelAdvanced.TabIndex = 24
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(56, 208)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 19)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Aerial WMS"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.LinkLabel1.LinkColor = System.Drawing.Color.DarkOrange
        Me.LinkLabel1.Location = New System.Drawing.Point(449, 181)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(130, 19)
        Me.LinkLabel1.TabIndex = 30
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Start Conversion"
        '
        'lblWMSFileCount
        '
        Me.lblWMSFileCount.AutoSize = True
        Me.lblWMSFileCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblWMSFileCount.ForeColor = System.Drawing.Color.White
        Me.lblWMSFileCount.Location = New System.Drawing.Point(195, 210)
        Me.lblWMSFileCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWMSFileCount.Name = "lblWMSFileCount"
        Me.lblWMSFileCount.Size = New System.Drawing.Size(59, 16)
        Me.lblWMSFileCount.TabIndex = 34
        Me.lblWMSFileCount.Text = "<count>"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(195, 178)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 16)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "<count>"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(11, 176)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(108, 19)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Aerial GeoTiff"
        '
        'lnkWMSUpload
        '
        Me.lnkWMSUpload.AutoSize = True
        Me.lnkWMSUpload.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkWMSUpload.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkWMSUpload.Location = New System.Drawing.Point(449, 209)
        Me.lnkWMSUpload.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkWMSUpload.Name = "lnkWMSUpload"
        Me.lnkWMSUpload.Size = New System.Drawing.Size(98, 19)
        Me.lnkWMSUpload.TabIndex = 29
        Me.lnkWMSUpload.TabStop = True
        Me.lnkWMSUpload.Text = "Start Upload"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(56, 139)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 19)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Side Images"
        '
        'lnkStartVideoConversion
        '
        Me.lnkStartVideoConversion.AutoSize = True
        Me.lnkStartVideoConversion.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkStartVideoConversion.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkStartVideoConversion.Location = New System.Drawing.Point(449, 112)
        Me.lnkStartVideoConversion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkStartVideoConversion.Name = "lnkStartVideoConversion"
        Me.lnkStartVideoConversion.Size = New System.Drawing.Size(130, 19)
        Me.lnkStartVideoConversion.TabIndex = 23
        Me.lnkStartVideoConversion.TabStop = True
        Me.lnkStartVideoConversion.Text = "Start Conversion"
        '
        'lblSideImageCount
        '
        Me.lblSideImageCount.AutoSize = True
        Me.lblSideImageCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblSideImageCount.ForeColor = System.Drawing.Color.White
        Me.lblSideImageCount.Location = New System.Drawing.Point(195, 142)
        Me.lblSideImageCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSideImageCount.Name = "lblSideImageCount"
        Me.lblSideImageCount.Size = New System.Drawing.Size(59, 16)
        Me.lblSideImageCount.TabIndex = 27
        Me.lblSideImageCount.Text = "<count>"
        '
        'lblSideVideoCount
        '
        Me.lblSideVideoCount.AutoSize = True
        Me.lblSideVideoCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblSideVideoCount.ForeColor = System.Drawing.Color.White
        Me.lblSideVideoCount.Location = New System.Drawing.Point(195, 110)
        Me.lblSideVideoCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSideVideoCount.Name = "lblSideVideoCount"
        Me.lblSideVideoCount.Size = New System.Drawing.Size(59, 16)
        Me.lblSideVideoCount.TabIndex = 24
        Me.lblSideVideoCount.Text = "<count>"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.LinkLabel2.LinkColor = System.Drawing.Color.DarkOrange
        Me.LinkLabel2.Location = New System.Drawing.Point(449, 142)
        Me.LinkLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(98, 19)
        Me.LinkLabel2.TabIndex = 26
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Start Upload"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(11, 107)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(97, 19)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "Side Videos"
        '
        'PanelSimple
        '
        Me.PanelSimple.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSimple.Controls.Add(Me.lnkSimpleUpload)
        Me.PanelSimple.Controls.Add(Me.lblSimpleFileCount)
        Me.PanelSimple.Controls.Add(Me.lblSimpleFolderCount)
        Me.PanelSimple.Controls.Add(Me.Label9)
        Me.PanelSimple.Location = New System.Drawing.Point(5, 375)
        Me.PanelSimple.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelSimple.Name = "PanelSimple"
        Me.PanelSimple.Size = New System.Drawing.Size(719, 62)
        Me.PanelSimple.TabIndex = 25
        Me.PanelSimple.Visible = False
        '
        'lnkSimpleUpload
        '
        Me.lnkSimpleUpload.AutoSize = True
        Me.lnkSimpleUpload.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkSimpleUpload.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkSimpleUpload.Location = New System.Drawing.Point(449, 15)
        Me.lnkSimpleUpload.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkSimpleUpload.Name = "lnkSimpleUpload"
        Me.lnkSimpleUpload.Size = New System.Drawing.Size(98, 19)
        Me.lnkSimpleUpload.TabIndex = 3
        Me.lnkSimpleUpload.TabStop = True
        Me.lnkSimpleUpload.Text = "Start Upload"
        '
        'lblSimpleFileCount
        '
        Me.lblSimpleFileCount.AutoSize = True
        Me.lblSimpleFileCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblSimpleFileCount.ForeColor = System.Drawing.Color.White
        Me.lblSimpleFileCount.Location = New System.Drawing.Point(244, 15)
        Me.lblSimpleFileCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSimpleFileCount.Name = "lblSimpleFileCount"
        Me.lblSimpleFileCount.Size = New System.Drawing.Size(59, 16)
        Me.lblSimpleFileCount.TabIndex = 8
        Me.lblSimpleFileCount.Text = "<count>"
        '
        'lblSimpleFolderCount
        '
        Me.lblSimpleFolderCount.AutoSize = True
        Me.lblSimpleFolderCount.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblSimpleFolderCount.ForeColor = System.Drawing.Color.White
        Me.lblSimpleFolderCount.Location = New System.Drawing.Point(175, 15)
        Me.lblSimpleFolderCount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSimpleFolderCount.Name = "lblSimpleFolderCount"
        Me.lblSimpleFolderCount.Size = New System.Drawing.Size(59, 16)
        Me.lblSimpleFolderCount.TabIndex = 9
        Me.lblSimpleFolderCount.Text = "<count>"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(11, 12)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 19)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Files To Load"
        '
        'lnkSettings
        '
        Me.lnkSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkSettings.AutoSize = True
        Me.lnkSettings.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lnkSettings.LinkColor = System.Drawing.Color.DarkOrange
        Me.lnkSettings.Location = New System.Drawing.Point(577, 53)
        Me.lnkSettings.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkSettings.Name = "lnkSettings"
        Me.lnkSettings.Size = New System.Drawing.Size(67, 19)
        Me.lnkSettings.TabIndex = 37
        Me.lnkSettings.TabStop = True
        Me.lnkSettings.Text = "Settings"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(-4, 90)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(740, 1)
        Me.Label8.TabIndex = 38
        '
        'lblProcessingFile
        '
        Me.lblProcessingFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProcessingFile.AutoSize = True
        Me.lblProcessingFile.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lblProcessingFile.ForeColor = System.Drawing.Color.White
        Me.lblProcessingFile.Location = New System.Drawing.Point(22, 570)
        Me.lblProcessingFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProcessingFile.Name = "lblProcessingFile"
        Me.lblProcessingFile.Size = New System.Drawing.Size(105, 16)
        Me.lblProcessingFile.TabIndex = 39
        Me.lblProcessingFile.Text = "Processing File"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(731, 655)
        Me.Controls.Add(Me.lblProcessingFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lnkSettings)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PanelSimple)
        Me.Controls.Add(Me.lblFunction)
        Me.Controls.Add(Me.txtCompany)
        Me.Controls.Add(Me.chkAuto)
        Me.Controls.Add(Me.picPreview)
        Me.Controls.Add(Me.lnkRefresh)
        Me.Controls.Add(Me.lnkAbort)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.progressFileList)
        Me.Controls.Add(Me.PanelAdvanced)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.Text = "K-MX Sync"
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAdvanced.ResumeLayout(False)
        Me.PanelAdvanced.PerformLayout()
        Me.PanelSimple.ResumeLayout(False)
        Me.PanelSimple.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents progressFileList As ProgressBar
    Friend WithEvents txtFolder As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lnkStart As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents txtCompany As TextBox
    Friend WithEvents lnkAbort As LinkLabel
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblCount As Label
    Friend WithEvents lblFolderCount As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblLAScount As Label
    Friend WithEvents lnkStartLasConv As LinkLabel
    Friend WithEvents Label7 As Label
    Friend WithEvents lblPotreeZips As Label
    Friend WithEvents lnkStartZIPupload As LinkLabel
    Friend WithEvents lnkRefresh As LinkLabel
    Friend WithEvents chkAuto As CheckBox
    Friend WithEvents TimerAutoMate As Timer
    Friend WithEvents lblFunction As Label
    Friend WithEvents PanelAdvanced As Panel
    Friend WithEvents PanelSimple As Panel
    Friend WithEvents lnkSimpleUpload As LinkLabel
    Friend WithEvents lblSimpleFileCount As Label
    Friend WithEvents lblSimpleFolderCount As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lnkStartVideoConversion As LinkLabel
    Friend WithEvents lblSideImageCount As Label
    Friend WithEvents lblSideVideoCount As Label
    Friend WithEvents LinkLabel2 As LinkLabel
    Friend WithEvents Label10 As Label
    Friend WithEvents lnkWMSUpload As LinkLabel
    Friend WithEvents Label6 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents lblWMSFileCount As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lnkSettings As LinkLabel
    Friend WithEvents Label8 As Label
    Friend WithEvents lblProcessingFile As Label
End Class
