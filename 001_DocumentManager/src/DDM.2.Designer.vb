Partial Class DDM
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UserScannerBedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseDocumentFeederToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShareDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoppyToAnotherLocationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttachToEmailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPortalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasswordProtectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpSystemF1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSB_File As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents NewTextFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewWordFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewExcelFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Rename_LVW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_Backup As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Cut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Paste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Import As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Link_File As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Scan As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSB_USE_SCANNER_BED As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_USE_DOC_FEEDER As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_Email As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Drag_Off As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Drag_On As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Exit As System.Windows.Forms.ToolStripButton

End Class
