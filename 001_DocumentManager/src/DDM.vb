' Declares the designer-generated half of the DDM Windows Forms form: the control fields that
' event handlers bind to, settings values held once per process, and Win32 imports that read and
' write INI-style profile files. The Shared fields live on the type itself, so every DDM instance
' reads and writes the same paths, names and flags. Dispose releases the designer's component
' container before handing off to the base form's disposal.
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Security
Imports System.Security.Cryptography


Imports Microsoft.Office.Interop
Imports System.Threading
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports DocumentManager.DDMWebClient.WebPortalClient
Imports FENMEDEX
Imports Imapi2


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DDM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the non-visual components the designer creates; it stays Nothing when there are none,
    ''' which is why Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new control to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents LogInOutLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UploadToPortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPublicPortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPrivatePortalTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_New_Folder As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewFolderF4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PortalDropDown As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ClientUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClientDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PublicDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateUploadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrivateDownloadTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToWebPortalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowHideBTN As System.Windows.Forms.Button
    Friend WithEvents ARCHIVERBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents RefreshBTN As System.Windows.Forms.Button
    Friend WithEvents TSB_Sign As System.Windows.Forms.ToolStripButton
    Friend WithEvents VideoTutorialsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintingReturnsToDDMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSB_DorteMex As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents StatusScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchUploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadJobTSMI As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Shared fields keep one value per process, not per form instance.
    ''' </summary>
    Private Shared portalLogin As String
    Public Const TAXYEAR As String = "2014"


    Public Const LicenseKey As String = "YOUR_LICENSE_KEY"
    Public thisMutex, busyMutex As Mutex
    Private Shared pdataPath As String
    Private Shared pdbfPath As String
    Private Shared pPreparerName As String
    Public Shared exeDir As String
    Private Shared pExtPath As String
    Private Shared pIntOrExt As Boolean
    Private Shared pacctNum As String
    Private Shared pBBSPass As String
    Private Const DAT_DESCRIPTION As Long = 1
    Private Const DAT_STATUS As Long = 2
    Private Const DAT_VERIFY As Long = 3
    ''' <summary>
    ''' Without Auto, and bound to the ANSI entry point, strings are marshalled as ANSI; the
    ''' ampersand suffix makes the return type Long.
    ''' </summary>
    Private Declare Function WritePrivateProfileString& Lib "kernel32" Alias _
            "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, _
            ByVal keydefault As String, ByVal FileName As String)
    ''' <summary>
    ''' The caller must size the StringBuilder and pass that capacity as nSize, because the API
    ''' writes into that buffer and cuts off longer values.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects such as
            ' components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
