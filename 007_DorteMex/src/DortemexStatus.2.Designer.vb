Partial Class DortemexStatus
    Inherits System.Windows.Forms.Form

    Friend WithEvents JobsLVW As System.Windows.Forms.ListView
    Friend WithEvents ClientNameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClientIDHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateSentHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ProductHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents TokensHDR As System.Windows.Forms.ColumnHeader

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensAvailableLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL As System.Windows.Forms.Label
    Friend WithEvents TokensTotalLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DownloadBTN As System.Windows.Forms.Button
    Friend WithEvents RefreshBTN As System.Windows.Forms.Button
    Friend WithEvents CheckAllCBK As System.Windows.Forms.CheckBox
    Friend WithEvents ExitBTN As System.Windows.Forms.Button
    Friend WithEvents ShowCompleteCHK As System.Windows.Forms.CheckBox
    Friend WithEvents DateDownloadedHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents FullPathHDR As System.Windows.Forms.ColumnHeader

    Friend WithEvents ReDownloadStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RedownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents StatusPAGE As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PopulateCHK As System.Windows.Forms.CheckBox
    Friend WithEvents HelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents TradesCHK As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensNeededLBL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TokensLeftLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL2 As System.Windows.Forms.Label
    Friend WithEvents TokensBoughtLBL As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ReadyBTN As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents DuplexCHK As System.Windows.Forms.CheckBox
    Friend WithEvents ScanBTN As System.Windows.Forms.Button
    Friend WithEvents EmailTXT As System.Windows.Forms.TextBox
    Friend WithEvents EmailCHK As System.Windows.Forms.CheckBox
    Friend WithEvents RemoveFilesBTN As System.Windows.Forms.Button
    Friend WithEvents AddFilesBTN As System.Windows.Forms.Button
    Friend WithEvents FilestosubmitLBX As System.Windows.Forms.ListBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
End Class
