' Declares the designer-managed half of the DDM form: its disposal override, the menu items,
' buttons, labels, status bar labels and background worker that the designer creates, plus a few
' constants and fields. Two kernel32 functions for reading and writing INI-style profile files are
' declared here so that any part of the partial class can call them. The WithEvents fields let
' event handlers elsewhere in the class attach through Handles clauses. The last two fields hold
' the list view's sort state between column clicks.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms.ListView
Imports System.Net.Mime.MediaTypeNames
Imports System.Security.AccessControl
Imports System.Xml.Serialization
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Gmail.v1
Imports Google.Apis.Gmail.v1.Data
Imports System.Web
Imports Google.Apis.Auth.OAuth2.Responses
Imports Google.Apis.Util.Store
Imports Google.Apis.Services
Imports System.Net.Mail
Imports Ionic.Zip
Imports System.Xml.XPath

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form still releases its window handle and controls even
        ' if disposing the component container throws.
        Try
            ' disposing is False when called from the finalizer, where other managed objects must
            ' not be touched, and components stays Nothing if the designer never created a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field rewires its Handles-clause handlers whenever it is reassigned, so
    ''' replacing one of these controls at run time keeps its events connected.
    ''' </summary>
    Friend WithEvents LVWPasswordProtection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToCDToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpStat As System.Windows.Forms.Label
    Friend WithEvents filePathColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents DataPathStatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents FolderPathStatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSB_Copy As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents CopyToLocation_LVW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToCDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PortalDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ClientUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClientDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PortalLoginStatusLBL As System.Windows.Forms.Label
    Friend WithEvents LogInOutLink As System.Windows.Forms.LinkLabel
    Friend WithEvents UpdateStatusLBL As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' A BackgroundWorker raises DoWork on a thread-pool thread, so its DoWork handler must not
    ''' touch these controls directly; ProgressChanged and RunWorkerCompleted come back on the
    ''' creating thread when it has a message loop.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents GetUpdatesBTN As System.Windows.Forms.Button
    Friend WithEvents UploadToPortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_DorteMex As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents UploadJobTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddClientBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents BatchUploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToWebPortalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPublicPortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPrivatePortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomFoldersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmailToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_Sign As System.Windows.Forms.ToolStripButton
    Friend WithEvents CloseAllBTN As System.Windows.Forms.Button
    Friend WithEvents VideoTutorialsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintingReturnsToDDMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The A alias and the $ parameters pass ANSI strings. The call writes KeyName=keydefault under
    ''' the [AppName] section of FileName and returns nonzero on success; passing Nothing as
    ''' keydefault removes the key instead.
    ''' </summary>
    Private Declare Function WritePrivateProfileString& Lib "kernel32" _
   Alias "WritePrivateProfileStringA" _
  (ByVal AppName$, ByVal KeyName$, _
   ByVal keydefault$, ByVal FileName$)
    ''' <summary>
    ''' Auto lets the runtime choose the ANSI or Unicode entry point to match the platform. The
    ''' caller must give lpReturnedString at least nSize characters of capacity. The result is the
    ''' number of characters copied, and lpDefault is copied instead when the key is missing.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private portalLogin As String

    ''' <summary>
    ''' As a Const, this value is compiled into every place that reads it, so changing it means
    ''' rebuilding all of those users.
    ''' </summary>
    Public Const TAXYEAR As String = "2014"
    Public exeDir As String
    Private pTSUserName As String
    Private Const DAT_DESCRIPTION As Long = 1
    Private Const DAT_STATUS As Long = 2
    Private Const DAT_VERIFY As Long = 3
    ' The list's sort column and order, as the column click leaves them (DDM.4.vb).
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Until the first column click, this stays SortOrder.None and m_SortingColumn stays Nothing,
    ''' so code reading them must allow for that starting state.
    ''' </summary>
    Private m_SortOrder As SortOrder
End Class
