Partial Class DDM
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DDM))
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.NewFolderF4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LinkDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.UserScannerBedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseDocumentFeederToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShareDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CoppyToAnotherLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AttachToEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadToPortalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RenameDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasswordProtectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpSystemF1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VideoTutorialsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintingReturnsToDDMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSB_New_Folder = New System.Windows.Forms.ToolStripButton
        Me.TSB_Backup = New System.Windows.Forms.ToolStripButton
        Me.ARCHIVERBTN = New System.Windows.Forms.ToolStripButton
        Me.TSB_DorteMex = New System.Windows.Forms.ToolStripDropDownButton
        Me.StatusScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BatchUploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadJobTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.TSB_File = New System.Windows.Forms.ToolStripDropDownButton
        Me.NewTextFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewWordFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewExcelFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Rename_LVW = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Copy = New System.Windows.Forms.ToolStripSplitButton
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToLocation_LVW = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TSB_Cut = New System.Windows.Forms.ToolStripButton
        Me.TSB_Paste = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Sign = New System.Windows.Forms.ToolStripButton
        Me.PortalDropDown = New System.Windows.Forms.ToolStripDropDownButton
        Me.ClientUploadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.ClientDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PublicTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PublicUploadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PublicDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PrivateTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PrivateUploadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.PrivateDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.GoToWebPortalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TSB_Import = New System.Windows.Forms.ToolStripButton
        Me.TSB_Link_File = New System.Windows.Forms.ToolStripButton
        Me.TSB_Scan = New System.Windows.Forms.ToolStripDropDownButton
        Me.TSB_USE_SCANNER_BED = New System.Windows.Forms.ToolStripMenuItem
        Me.TSB_USE_DOC_FEEDER = New System.Windows.Forms.ToolStripMenuItem
        Me.TSB_Email = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Drag_Off = New System.Windows.Forms.ToolStripButton
        Me.TSB_Drag_On = New System.Windows.Forms.ToolStripButton
        Me.TSB_Help = New System.Windows.Forms.ToolStripButton
        Me.TSB_Exit = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.DataPathStatusBar = New System.Windows.Forms.ToolStripStatusLabel
        Me.FolderPathStatusBar = New System.Windows.Forms.ToolStripStatusLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DdmTree1 = New DocumentManager.DDMTree
        Me.TVWContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewFolderForToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.RenameToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PortalLoginStatusLBL = New System.Windows.Forms.Label
        Me.LogInOutLink = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.RefreshBTN = New System.Windows.Forms.Button
        Me.ShowHideBTN = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.LVWContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RenameToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ExportToNewLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MergeFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AppendToPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseScannerBedToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.UseDocumentFeederToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.EmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.LVWPasswordProtection = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToCDToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadToPortalTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadToPublicPortalTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadToPrivatePortalTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.DdmListView1 = New DocumentManager.DDMListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.filePathColumn = New System.Windows.Forms.ColumnHeader
        Me.MenuStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TVWContextMenu.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.LVWContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SetupToolStripMenuItem, Me.DocumentsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Size = New System.Drawing.Size(920, 24)
        Me.MenuStrip2.TabIndex = 1
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionToolStripMenuItem, Me.ToolStripSeparator1, Me.NewFolderF4ToolStripMenuItem})
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.SetupToolStripMenuItem.Text = "&Setup"
        '
        'OptionToolStripMenuItem
        '
        Me.OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        Me.OptionToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.OptionToolStripMenuItem.Text = "&Options"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(164, 6)
        '
        'NewFolderF4ToolStripMenuItem
        '
        Me.NewFolderF4ToolStripMenuItem.Name = "NewFolderF4ToolStripMenuItem"
        Me.NewFolderF4ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.NewFolderF4ToolStripMenuItem.Text = "New &Folder       F4"
        '
        'DocumentsToolStripMenuItem
        '
        Me.DocumentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenDocumentToolStripMenuItem, Me.AddDocumentToolStripMenuItem, Me.ShareDocumentToolStripMenuItem, Me.RenameDocumentToolStripMenuItem, Me.DeleteDocumentToolStripMenuItem, Me.PasswordProtectionToolStripMenuItem})
        Me.DocumentsToolStripMenuItem.Name = "DocumentsToolStripMenuItem"
        Me.DocumentsToolStripMenuItem.Size = New System.Drawing.Size(80, 20)
        Me.DocumentsToolStripMenuItem.Text = "&Documents"
        '
        'OpenDocumentToolStripMenuItem
        '
        Me.OpenDocumentToolStripMenuItem.Name = "OpenDocumentToolStripMenuItem"
        Me.OpenDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.OpenDocumentToolStripMenuItem.Text = "&Open Document"
        '
        'AddDocumentToolStripMenuItem
        '
        Me.AddDocumentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportDocumentToolStripMenuItem, Me.LinkDocumentToolStripMenuItem, Me.ToolStripSeparator2, Me.UserScannerBedToolStripMenuItem, Me.UseDocumentFeederToolStripMenuItem})
        Me.AddDocumentToolStripMenuItem.Name = "AddDocumentToolStripMenuItem"
        Me.AddDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.AddDocumentToolStripMenuItem.Text = "&Add Document"
        '
        'ImportDocumentToolStripMenuItem
        '
        Me.ImportDocumentToolStripMenuItem.Name = "ImportDocumentToolStripMenuItem"
        Me.ImportDocumentToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ImportDocumentToolStripMenuItem.Text = "&Import Document..."
        '
        'LinkDocumentToolStripMenuItem
        '
        Me.LinkDocumentToolStripMenuItem.Name = "LinkDocumentToolStripMenuItem"
        Me.LinkDocumentToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LinkDocumentToolStripMenuItem.Text = "&Link Document..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(196, 6)
        '
        'UserScannerBedToolStripMenuItem
        '
        Me.UserScannerBedToolStripMenuItem.Name = "UserScannerBedToolStripMenuItem"
        Me.UserScannerBedToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.UserScannerBedToolStripMenuItem.Text = "Use Scanner &Bed..."
        '
        'UseDocumentFeederToolStripMenuItem
        '
        Me.UseDocumentFeederToolStripMenuItem.Name = "UseDocumentFeederToolStripMenuItem"
        Me.UseDocumentFeederToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.UseDocumentFeederToolStripMenuItem.Text = "Use Document &Feeder..."
        '
        'ShareDocumentToolStripMenuItem
        '
        Me.ShareDocumentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CoppyToAnotherLocationToolStripMenuItem, Me.AttachToEmailToolStripMenuItem, Me.UploadToPortalToolStripMenuItem})
        Me.ShareDocumentToolStripMenuItem.Name = "ShareDocumentToolStripMenuItem"
        Me.ShareDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ShareDocumentToolStripMenuItem.Text = "&Share Document"
        '
        'CoppyToAnotherLocationToolStripMenuItem
        '
        Me.CoppyToAnotherLocationToolStripMenuItem.Name = "CoppyToAnotherLocationToolStripMenuItem"
        Me.CoppyToAnotherLocationToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CoppyToAnotherLocationToolStripMenuItem.Text = "&Copy To Location..."
        '
        'AttachToEmailToolStripMenuItem
        '
        Me.AttachToEmailToolStripMenuItem.Name = "AttachToEmailToolStripMenuItem"
        Me.AttachToEmailToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.AttachToEmailToolStripMenuItem.Text = "&Attach To Email"
        '
        'UploadToPortalToolStripMenuItem
        '
        Me.UploadToPortalToolStripMenuItem.Name = "UploadToPortalToolStripMenuItem"
        Me.UploadToPortalToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.UploadToPortalToolStripMenuItem.Text = "&Upload To Portal"
        '
        'RenameDocumentToolStripMenuItem
        '
        Me.RenameDocumentToolStripMenuItem.Name = "RenameDocumentToolStripMenuItem"
        Me.RenameDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.RenameDocumentToolStripMenuItem.Text = "&Rename Document..."
        '
        'DeleteDocumentToolStripMenuItem
        '
        Me.DeleteDocumentToolStripMenuItem.Name = "DeleteDocumentToolStripMenuItem"
        Me.DeleteDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DeleteDocumentToolStripMenuItem.Text = "&Delete Document"
        '
        'PasswordProtectionToolStripMenuItem
        '
        Me.PasswordProtectionToolStripMenuItem.Name = "PasswordProtectionToolStripMenuItem"
        Me.PasswordProtectionToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.PasswordProtectionToolStripMenuItem.Text = "&Password Protection"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpSystemF1ToolStripMenuItem, Me.VideoTutorialsToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpSystemF1ToolStripMenuItem
        '
        Me.HelpSystemF1ToolStripMenuItem.Name = "HelpSystemF1ToolStripMenuItem"
        Me.HelpSystemF1ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.HelpSystemF1ToolStripMenuItem.Text = "&Help System     F1"
        '
        'VideoTutorialsToolStripMenuItem
        '
        Me.VideoTutorialsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintingReturnsToDDMToolStripMenuItem})
        Me.VideoTutorialsToolStripMenuItem.Name = "VideoTutorialsToolStripMenuItem"
        Me.VideoTutorialsToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.VideoTutorialsToolStripMenuItem.Text = "&Video Tutorials"
        '
        'PrintingReturnsToDDMToolStripMenuItem
        '
        Me.PrintingReturnsToDDMToolStripMenuItem.Name = "PrintingReturnsToDDMToolStripMenuItem"
        Me.PrintingReturnsToDDMToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.PrintingReturnsToDDMToolStripMenuItem.Text = "&Printing Returns To DDM"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_New_Folder, Me.TSB_Backup, Me.ARCHIVERBTN, Me.TSB_DorteMex, Me.TSB_File, Me.ToolStripSeparator4, Me.TSB_Copy, Me.TSB_Cut, Me.TSB_Paste, Me.ToolStripSeparator5, Me.TSB_Sign, Me.PortalDropDown, Me.TSB_Import, Me.TSB_Link_File, Me.TSB_Scan, Me.TSB_Email, Me.ToolStripSeparator6, Me.TSB_Drag_Off, Me.TSB_Drag_On, Me.TSB_Help, Me.TSB_Exit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.ShowItemToolTips = False
        Me.ToolStrip1.Size = New System.Drawing.Size(920, 54)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSB_New_Folder
        '
        Me.TSB_New_Folder.Image = My.Resources.Resources.NewFolder_32x32
        Me.TSB_New_Folder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_New_Folder.Name = "TSB_New_Folder"
        Me.TSB_New_Folder.Size = New System.Drawing.Size(71, 51)
        Me.TSB_New_Folder.Text = "New Folder"
        Me.TSB_New_Folder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Backup
        '
        Me.TSB_Backup.Image = My.Resources.Resources.BackUp_32x32
        Me.TSB_Backup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Backup.Name = "TSB_Backup"
        Me.TSB_Backup.Size = New System.Drawing.Size(50, 51)
        Me.TSB_Backup.Text = "Backup"
        Me.TSB_Backup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSB_Backup.Visible = False
        '
        'ARCHIVERBTN
        '
        Me.ARCHIVERBTN.Image = CType(resources.GetObject("ARCHIVERBTN.Image"), System.Drawing.Image)
        Me.ARCHIVERBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ARCHIVERBTN.Name = "ARCHIVERBTN"
        Me.ARCHIVERBTN.Size = New System.Drawing.Size(51, 51)
        Me.ARCHIVERBTN.Text = "Archive"
        Me.ARCHIVERBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_DorteMex
        '
        Me.TSB_DorteMex.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusScreenToolStripMenuItem, Me.BatchUploadToolStripMenuItem, Me.UploadJobTSMI})
        Me.TSB_DorteMex.Image = CType(resources.GetObject("TSB_DorteMex.Image"), System.Drawing.Image)
        Me.TSB_DorteMex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_DorteMex.Name = "TSB_DorteMex"
        Me.TSB_DorteMex.ShowDropDownArrow = False
        Me.TSB_DorteMex.Size = New System.Drawing.Size(68, 51)
        Me.TSB_DorteMex.Text = "DorteMex"
        Me.TSB_DorteMex.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'StatusScreenToolStripMenuItem
        '
        Me.StatusScreenToolStripMenuItem.Name = "StatusScreenToolStripMenuItem"
        Me.StatusScreenToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.StatusScreenToolStripMenuItem.Text = "Check Job Status"
        Me.StatusScreenToolStripMenuItem.Visible = False
        '
        'BatchUploadToolStripMenuItem
        '
        Me.BatchUploadToolStripMenuItem.Name = "BatchUploadToolStripMenuItem"
        Me.BatchUploadToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.BatchUploadToolStripMenuItem.Text = "Process Multiple Jobs"
        Me.BatchUploadToolStripMenuItem.Visible = False
        '
        'UploadJobTSMI
        '
        Me.UploadJobTSMI.Name = "UploadJobTSMI"
        Me.UploadJobTSMI.Size = New System.Drawing.Size(228, 22)
        Me.UploadJobTSMI.Text = "Upload Single GrutnWorx Job"
        Me.UploadJobTSMI.Visible = False
        '
        'TSB_File
        '
        Me.TSB_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTextFileToolStripMenuItem, Me.NewWordFileToolStripMenuItem, Me.NewExcelFileToolStripMenuItem, Me.ToolStripSeparator3, Me.OpenToolStripMenuItem, Me.Rename_LVW, Me.DeleteToolStripMenuItem})
        Me.TSB_File.Image = My.Resources.Resources.File_32x32
        Me.TSB_File.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_File.Name = "TSB_File"
        Me.TSB_File.Size = New System.Drawing.Size(47, 51)
        Me.TSB_File.Text = "File..."
        Me.TSB_File.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'NewTextFileToolStripMenuItem
        '
        Me.NewTextFileToolStripMenuItem.Name = "NewTextFileToolStripMenuItem"
        Me.NewTextFileToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.NewTextFileToolStripMenuItem.Text = "New Text File"
        '
        'NewWordFileToolStripMenuItem
        '
        Me.NewWordFileToolStripMenuItem.Name = "NewWordFileToolStripMenuItem"
        Me.NewWordFileToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.NewWordFileToolStripMenuItem.Text = "New Word Document"
        '
        'NewExcelFileToolStripMenuItem
        '
        Me.NewExcelFileToolStripMenuItem.Name = "NewExcelFileToolStripMenuItem"
        Me.NewExcelFileToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.NewExcelFileToolStripMenuItem.Text = "New Excel Spreadsheet"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(191, 6)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'Rename_LVW
        '
        Me.Rename_LVW.Name = "Rename_LVW"
        Me.Rename_LVW.Size = New System.Drawing.Size(194, 22)
        Me.Rename_LVW.Text = "Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Copy
        '
        Me.TSB_Copy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem, Me.CopyToLocation_LVW, Me.CopyToCDToolStripMenuItem})
        Me.TSB_Copy.Image = My.Resources.Resources.Copy_32x32
        Me.TSB_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Copy.Name = "TSB_Copy"
        Me.TSB_Copy.Size = New System.Drawing.Size(51, 51)
        Me.TSB_Copy.Text = "Copy"
        Me.TSB_Copy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'CopyToLocation_LVW
        '
        Me.CopyToLocation_LVW.Name = "CopyToLocation_LVW"
        Me.CopyToLocation_LVW.Size = New System.Drawing.Size(171, 22)
        Me.CopyToLocation_LVW.Text = "Copy to Location"
        '
        'CopyToCDToolStripMenuItem
        '
        Me.CopyToCDToolStripMenuItem.Name = "CopyToCDToolStripMenuItem"
        Me.CopyToCDToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToCDToolStripMenuItem.Text = "Copy to CD"
        '
        'TSB_Cut
        '
        Me.TSB_Cut.Image = My.Resources.Resources.Cut_32x32
        Me.TSB_Cut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Cut.Name = "TSB_Cut"
        Me.TSB_Cut.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Cut.Text = "Cut"
        Me.TSB_Cut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Paste
        '
        Me.TSB_Paste.Image = My.Resources.Resources.Paste_32x32
        Me.TSB_Paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Paste.Name = "TSB_Paste"
        Me.TSB_Paste.Size = New System.Drawing.Size(39, 51)
        Me.TSB_Paste.Text = "Paste"
        Me.TSB_Paste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Sign
        '
        Me.TSB_Sign.Image = CType(resources.GetObject("TSB_Sign.Image"), System.Drawing.Image)
        Me.TSB_Sign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Sign.Name = "TSB_Sign"
        Me.TSB_Sign.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Sign.Text = "Sign"
        Me.TSB_Sign.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'PortalDropDown
        '
        Me.PortalDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClientUploadTSMI, Me.ClientDownloadTSMI, Me.PublicTSMI, Me.PrivateTSMI, Me.GoToWebPortalToolStripMenuItem})
        Me.PortalDropDown.Image = My.Resources.Resources.Portal_32x32
        Me.PortalDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PortalDropDown.Name = "PortalDropDown"
        Me.PortalDropDown.Size = New System.Drawing.Size(51, 51)
        Me.PortalDropDown.Text = "Portal"
        Me.PortalDropDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ClientUploadTSMI
        '
        Me.ClientUploadTSMI.Name = "ClientUploadTSMI"
        Me.ClientUploadTSMI.Size = New System.Drawing.Size(167, 22)
        Me.ClientUploadTSMI.Text = "Upload..."
        '
        'ClientDownloadTSMI
        '
        Me.ClientDownloadTSMI.Name = "ClientDownloadTSMI"
        Me.ClientDownloadTSMI.Size = New System.Drawing.Size(167, 22)
        Me.ClientDownloadTSMI.Text = "Download..."
        '
        'PublicTSMI
        '
        Me.PublicTSMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PublicUploadTSMI, Me.PublicDownloadTSMI})
        Me.PublicTSMI.Name = "PublicTSMI"
        Me.PublicTSMI.Size = New System.Drawing.Size(167, 22)
        Me.PublicTSMI.Text = "Public"
        '
        'PublicUploadTSMI
        '
        Me.PublicUploadTSMI.Name = "PublicUploadTSMI"
        Me.PublicUploadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PublicUploadTSMI.Text = "Upload..."
        '
        'PublicDownloadTSMI
        '
        Me.PublicDownloadTSMI.Name = "PublicDownloadTSMI"
        Me.PublicDownloadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PublicDownloadTSMI.Text = "Download..."
        '
        'PrivateTSMI
        '
        Me.PrivateTSMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrivateUploadTSMI, Me.PrivateDownloadTSMI})
        Me.PrivateTSMI.Name = "PrivateTSMI"
        Me.PrivateTSMI.Size = New System.Drawing.Size(167, 22)
        Me.PrivateTSMI.Text = "Private"
        '
        'PrivateUploadTSMI
        '
        Me.PrivateUploadTSMI.Name = "PrivateUploadTSMI"
        Me.PrivateUploadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PrivateUploadTSMI.Text = "Upload..."
        '
        'PrivateDownloadTSMI
        '
        Me.PrivateDownloadTSMI.Name = "PrivateDownloadTSMI"
        Me.PrivateDownloadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PrivateDownloadTSMI.Text = "Download..."
        '
        'GoToWebPortalToolStripMenuItem
        '
        Me.GoToWebPortalToolStripMenuItem.Name = "GoToWebPortalToolStripMenuItem"
        Me.GoToWebPortalToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.GoToWebPortalToolStripMenuItem.Text = "Go To Web Portal"
        '
        'TSB_Import
        '
        Me.TSB_Import.Image = My.Resources.Resources.Import_32x32
        Me.TSB_Import.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Import.Name = "TSB_Import"
        Me.TSB_Import.Size = New System.Drawing.Size(47, 51)
        Me.TSB_Import.Text = "Import"
        Me.TSB_Import.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Link_File
        '
        Me.TSB_Link_File.Image = My.Resources.Resources.Link_32x32
        Me.TSB_Link_File.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Link_File.Name = "TSB_Link_File"
        Me.TSB_Link_File.Size = New System.Drawing.Size(54, 51)
        Me.TSB_Link_File.Text = "Link File"
        Me.TSB_Link_File.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Scan
        '
        Me.TSB_Scan.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_USE_SCANNER_BED, Me.TSB_USE_DOC_FEEDER})
        Me.TSB_Scan.Image = My.Resources.Resources.Scan_32x32
        Me.TSB_Scan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Scan.Name = "TSB_Scan"
        Me.TSB_Scan.Size = New System.Drawing.Size(54, 51)
        Me.TSB_Scan.Text = "Scan..."
        Me.TSB_Scan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_USE_SCANNER_BED
        '
        Me.TSB_USE_SCANNER_BED.Name = "TSB_USE_SCANNER_BED"
        Me.TSB_USE_SCANNER_BED.Size = New System.Drawing.Size(190, 22)
        Me.TSB_USE_SCANNER_BED.Text = "Use Scanner Bed"
        '
        'TSB_USE_DOC_FEEDER
        '
        Me.TSB_USE_DOC_FEEDER.Name = "TSB_USE_DOC_FEEDER"
        Me.TSB_USE_DOC_FEEDER.Size = New System.Drawing.Size(190, 22)
        Me.TSB_USE_DOC_FEEDER.Text = "Use Document Feeder"
        '
        'TSB_Email
        '
        Me.TSB_Email.Image = My.Resources.Resources.EMail_32x32
        Me.TSB_Email.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Email.Name = "TSB_Email"
        Me.TSB_Email.Size = New System.Drawing.Size(45, 51)
        Me.TSB_Email.Text = "E-mail"
        Me.TSB_Email.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Drag_Off
        '
        Me.TSB_Drag_Off.Image = My.Resources.Resources.DragOff_32x32
        Me.TSB_Drag_Off.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Drag_Off.Name = "TSB_Drag_Off"
        Me.TSB_Drag_Off.Size = New System.Drawing.Size(56, 51)
        Me.TSB_Drag_Off.Text = "Drag Off"
        Me.TSB_Drag_Off.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Drag_On
        '
        Me.TSB_Drag_On.Image = My.Resources.Resources.DragOn_32x32
        Me.TSB_Drag_On.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Drag_On.Name = "TSB_Drag_On"
        Me.TSB_Drag_On.Size = New System.Drawing.Size(55, 51)
        Me.TSB_Drag_On.Text = "Drag On"
        Me.TSB_Drag_On.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSB_Drag_On.Visible = False
        '
        'TSB_Help
        '
        Me.TSB_Help.Image = My.Resources.Resources.Help_32x32
        Me.TSB_Help.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Help.Name = "TSB_Help"
        Me.TSB_Help.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Help.Text = "Help"
        Me.TSB_Help.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Exit
        '
        Me.TSB_Exit.Image = My.Resources.Resources.Exit_32x32
        Me.TSB_Exit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Exit.Name = "TSB_Exit"
        Me.TSB_Exit.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Exit.Text = "Exit"
        Me.TSB_Exit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DataPathStatusBar, Me.FolderPathStatusBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 578)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(920, 24)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'DataPathStatusBar
        '
        Me.DataPathStatusBar.AutoSize = False
        Me.DataPathStatusBar.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.DataPathStatusBar.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.DataPathStatusBar.Name = "DataPathStatusBar"
        Me.DataPathStatusBar.Size = New System.Drawing.Size(225, 19)
        Me.DataPathStatusBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FolderPathStatusBar
        '
        Me.FolderPathStatusBar.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.FolderPathStatusBar.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.FolderPathStatusBar.Name = "FolderPathStatusBar"
        Me.FolderPathStatusBar.Size = New System.Drawing.Size(680, 19)
        Me.FolderPathStatusBar.Spring = True
        Me.FolderPathStatusBar.Text = "Client\S\Sample, Joe(6789)\Tax\2011"
        Me.FolderPathStatusBar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.DdmTree1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 78)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(226, 500)
        Me.Panel1.TabIndex = 1
        '
        'DdmTree1
        '
        Me.DdmTree1.AllowDrop = True
        Me.DdmTree1.ContextMenuStrip = Me.TVWContextMenu
        Me.DdmTree1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DdmTree1.HideSelection = False
        Me.DdmTree1.ImageIndex = 0
        Me.DdmTree1.Location = New System.Drawing.Point(0, 51)
        Me.DdmTree1.Name = "DdmTree1"
        Me.DdmTree1.rightButton = False
        Me.DdmTree1.SelectedImageIndex = 0
        Me.DdmTree1.Size = New System.Drawing.Size(226, 382)
        Me.DdmTree1.Sorted = True
        Me.DdmTree1.TabIndex = 4
        '
        'TVWContextMenu
        '
        Me.TVWContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewFolderForToolStripMenuItem, Me.ToolStripSeparator7, Me.RenameToolStripMenuItem1, Me.DeleteToolStripMenuItem1, Me.BackupToolStripMenuItem})
        Me.TVWContextMenu.Name = "ContextMenuStrip1"
        Me.TVWContextMenu.Size = New System.Drawing.Size(135, 98)
        '
        'NewFolderForToolStripMenuItem
        '
        Me.NewFolderForToolStripMenuItem.Name = "NewFolderForToolStripMenuItem"
        Me.NewFolderForToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.NewFolderForToolStripMenuItem.Text = "New Folder"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(131, 6)
        '
        'RenameToolStripMenuItem1
        '
        Me.RenameToolStripMenuItem1.Name = "RenameToolStripMenuItem1"
        Me.RenameToolStripMenuItem1.Size = New System.Drawing.Size(134, 22)
        Me.RenameToolStripMenuItem1.Text = "Rename..."
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        Me.DeleteToolStripMenuItem1.Size = New System.Drawing.Size(134, 22)
        Me.DeleteToolStripMenuItem1.Text = "Delete"
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.BackupToolStripMenuItem.Text = "Backup"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PortalLoginStatusLBL)
        Me.Panel2.Controls.Add(Me.LogInOutLink)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 433)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(226, 67)
        Me.Panel2.TabIndex = 6
        '
        'PortalLoginStatusLBL
        '
        Me.PortalLoginStatusLBL.AutoSize = True
        Me.PortalLoginStatusLBL.Location = New System.Drawing.Point(85, 4)
        Me.PortalLoginStatusLBL.Name = "PortalLoginStatusLBL"
        Me.PortalLoginStatusLBL.Size = New System.Drawing.Size(61, 13)
        Me.PortalLoginStatusLBL.TabIndex = 14
        Me.PortalLoginStatusLBL.Text = "Logged out"
        '
        'LogInOutLink
        '
        Me.LogInOutLink.AutoSize = True
        Me.LogInOutLink.Location = New System.Drawing.Point(146, 4)
        Me.LogInOutLink.Name = "LogInOutLink"
        Me.LogInOutLink.Size = New System.Drawing.Size(37, 13)
        Me.LogInOutLink.TabIndex = 7
        Me.LogInOutLink.TabStop = True
        Me.LogInOutLink.Text = "Log In"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Portal Login:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.RefreshBTN)
        Me.Panel3.Controls.Add(Me.ShowHideBTN)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(226, 51)
        Me.Panel3.TabIndex = 1
        '
        'RefreshBTN
        '
        Me.RefreshBTN.Location = New System.Drawing.Point(64, 26)
        Me.RefreshBTN.Name = "RefreshBTN"
        Me.RefreshBTN.Size = New System.Drawing.Size(75, 23)
        Me.RefreshBTN.TabIndex = 5
        Me.RefreshBTN.Text = "&Refresh"
        Me.RefreshBTN.UseVisualStyleBackColor = True
        '
        'ShowHideBTN
        '
        Me.ShowHideBTN.Location = New System.Drawing.Point(145, 26)
        Me.ShowHideBTN.Name = "ShowHideBTN"
        Me.ShowHideBTN.Size = New System.Drawing.Size(75, 23)
        Me.ShowHideBTN.TabIndex = 4
        Me.ShowHideBTN.Text = "Hide"
        Me.ShowHideBTN.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(145, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Find"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.CausesValidation = False
        Me.TextBox1.Location = New System.Drawing.Point(3, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(136, 20)
        Me.TextBox1.TabIndex = 2
        '
        'LVWContextMenu
        '
        Me.LVWContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem1, Me.RenameToolStripMenuItem2, Me.DeleteToolStripMenuItem2, Me.ToolStripSeparator8, Me.ExportToNewLocationToolStripMenuItem, Me.MergeFilesToolStripMenuItem, Me.AppendToPDFToolStripMenuItem, Me.ToolStripSeparator9, Me.EmailToolStripMenuItem, Me.ToolStripSeparator10, Me.PropertiesToolStripMenuItem, Me.StatusToolStripMenuItem, Me.ToolStripSeparator11, Me.LVWPasswordProtection, Me.CopyToolStripMenuItem, Me.CutToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator12, Me.CopyToCDToolStripMenuItem1, Me.UploadToPortalTSMI, Me.UploadToPublicPortalTSMI, Me.UploadToPrivatePortalTSMI})
        Me.LVWContextMenu.Name = "ContextMenuStrip2"
        Me.LVWContextMenu.Size = New System.Drawing.Size(221, 408)
        '
        'OpenToolStripMenuItem1
        '
        Me.OpenToolStripMenuItem1.Name = "OpenToolStripMenuItem1"
        Me.OpenToolStripMenuItem1.Size = New System.Drawing.Size(220, 22)
        Me.OpenToolStripMenuItem1.Text = "&Open"
        '
        'RenameToolStripMenuItem2
        '
        Me.RenameToolStripMenuItem2.Name = "RenameToolStripMenuItem2"
        Me.RenameToolStripMenuItem2.Size = New System.Drawing.Size(220, 22)
        Me.RenameToolStripMenuItem2.Text = "&Rename...                           F6"
        '
        'DeleteToolStripMenuItem2
        '
        Me.DeleteToolStripMenuItem2.Name = "DeleteToolStripMenuItem2"
        Me.DeleteToolStripMenuItem2.Size = New System.Drawing.Size(220, 22)
        Me.DeleteToolStripMenuItem2.Text = "&Delete"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(217, 6)
        '
        'ExportToNewLocationToolStripMenuItem
        '
        Me.ExportToNewLocationToolStripMenuItem.Name = "ExportToNewLocationToolStripMenuItem"
        Me.ExportToNewLocationToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ExportToNewLocationToolStripMenuItem.Text = "Export to new &location...  F7"
        '
        'MergeFilesToolStripMenuItem
        '
        Me.MergeFilesToolStripMenuItem.Name = "MergeFilesToolStripMenuItem"
        Me.MergeFilesToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.MergeFilesToolStripMenuItem.Text = "&Merge Files"
        Me.MergeFilesToolStripMenuItem.Visible = False
        '
        'AppendToPDFToolStripMenuItem
        '
        Me.AppendToPDFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseScannerBedToolStripMenuItem1, Me.UseDocumentFeederToolStripMenuItem2})
        Me.AppendToPDFToolStripMenuItem.Name = "AppendToPDFToolStripMenuItem"
        Me.AppendToPDFToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.AppendToPDFToolStripMenuItem.Text = "&Append to PDF"
        Me.AppendToPDFToolStripMenuItem.Visible = False
        '
        'UseScannerBedToolStripMenuItem1
        '
        Me.UseScannerBedToolStripMenuItem1.Name = "UseScannerBedToolStripMenuItem1"
        Me.UseScannerBedToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.UseScannerBedToolStripMenuItem1.Text = "Use Scanner &Bed..."
        '
        'UseDocumentFeederToolStripMenuItem2
        '
        Me.UseDocumentFeederToolStripMenuItem2.Name = "UseDocumentFeederToolStripMenuItem2"
        Me.UseDocumentFeederToolStripMenuItem2.Size = New System.Drawing.Size(199, 22)
        Me.UseDocumentFeederToolStripMenuItem2.Text = "Use Document &Feeder..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(217, 6)
        '
        'EmailToolStripMenuItem
        '
        Me.EmailToolStripMenuItem.Name = "EmailToolStripMenuItem"
        Me.EmailToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.EmailToolStripMenuItem.Text = "&Email                                   F8"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(217, 6)
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.PropertiesToolStripMenuItem.Text = "Proper&ties                           F9"
        '
        'StatusToolStripMenuItem
        '
        Me.StatusToolStripMenuItem.Name = "StatusToolStripMenuItem"
        Me.StatusToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.StatusToolStripMenuItem.Text = "&Status"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(217, 6)
        '
        'LVWPasswordProtection
        '
        Me.LVWPasswordProtection.Name = "LVWPasswordProtection"
        Me.LVWPasswordProtection.Size = New System.Drawing.Size(220, 22)
        Me.LVWPasswordProtection.Text = "&Password Protection"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy                           Ctrl+C"
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.CutToolStripMenuItem.Text = "Cut                              Ctrl+X"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.PasteToolStripMenuItem.Text = "Paste                           Ctrl+V"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(217, 6)
        '
        'CopyToCDToolStripMenuItem1
        '
        Me.CopyToCDToolStripMenuItem1.Name = "CopyToCDToolStripMenuItem1"
        Me.CopyToCDToolStripMenuItem1.Size = New System.Drawing.Size(220, 22)
        Me.CopyToCDToolStripMenuItem1.Text = "Copy to CD"
        '
        'UploadToPortalTSMI
        '
        Me.UploadToPortalTSMI.Name = "UploadToPortalTSMI"
        Me.UploadToPortalTSMI.Size = New System.Drawing.Size(220, 22)
        Me.UploadToPortalTSMI.Text = "&Upload to Portal"
        '
        'UploadToPublicPortalTSMI
        '
        Me.UploadToPublicPortalTSMI.Name = "UploadToPublicPortalTSMI"
        Me.UploadToPublicPortalTSMI.Size = New System.Drawing.Size(220, 22)
        Me.UploadToPublicPortalTSMI.Text = "Upload to Public Portal"
        '
        'UploadToPrivatePortalTSMI
        '
        Me.UploadToPrivatePortalTSMI.Name = "UploadToPrivatePortalTSMI"
        Me.UploadToPrivatePortalTSMI.Size = New System.Drawing.Size(220, 22)
        Me.UploadToPrivatePortalTSMI.Text = "Upload to Private Portal"
        '
        'DdmListView1
        '
        Me.DdmListView1.AllowDrop = True
        Me.DdmListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.filePathColumn})
        Me.DdmListView1.ContextMenuStrip = Me.LVWContextMenu
        Me.DdmListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DdmListView1.FullRowSelect = True
        Me.DdmListView1.GridLines = True
        Me.DdmListView1.HideSelection = False
        Me.DdmListView1.Location = New System.Drawing.Point(226, 78)
        Me.DdmListView1.moveFlag = False
        Me.DdmListView1.Name = "DdmListView1"
        Me.DdmListView1.rightButton = False
        Me.DdmListView1.Size = New System.Drawing.Size(694, 500)
        Me.DdmListView1.TabIndex = 1
        Me.DdmListView1.UseCompatibleStateImageBehavior = False
        Me.DdmListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Document Name"
        Me.ColumnHeader1.Width = 162
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 50
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Last Modified"
        Me.ColumnHeader3.Width = 130
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Description"
        Me.ColumnHeader4.Width = 287
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Status"
        '
        'filePathColumn
        '
        Me.filePathColumn.Text = "Full Path"
        Me.filePathColumn.Width = 0
        '
        'DDM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 602)
        Me.Controls.Add(Me.DdmListView1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip2)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(680, 480)
        Me.Name = "DDM"
        Me.Text = "Belritec Document Manager 2014 - Working Cabinet"
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TVWContextMenu.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.LVWContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
