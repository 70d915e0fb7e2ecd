' Declares the designer half of a Windows Forms window: its disposal logic, its control fields,
' some per-instance and shared settings fields, and native entry points. The controls are declared
' WithEvents, so handlers elsewhere in the partial class can bind to them with Handles clauses.
' INI settings go through the kernel32 profile functions, and a separate DLL takes an identifier
' string and returns a string.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Text
Imports Microsoft.Office


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed even if disposing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, when disposing is True,
            ' not on the finalizer path. The null check covers a form that was never given a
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
    ''' WithEvents wraps each field in a property, so assigning a new control moves any Handles
    ''' bindings to it.
    ''' </summary>
    Friend WithEvents AddFilesDLG As System.Windows.Forms.OpenFileDialog
    Friend WithEvents WhichClientCMB As System.Windows.Forms.ComboBox
    Friend WithEvents SubmitBTN As System.Windows.Forms.Button
    Friend WithEvents SavedJobsLVW As System.Windows.Forms.ListView
    Friend WithEvents CheckHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents CNameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents JobTypeHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents UserHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents EstTokenHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents SavedJobsCNTXT As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LoadJobCNTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveJobCNTXT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadyHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FilePathHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents ADDMBTN As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents VideoBTN As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OrgLiteRDO As System.Windows.Forms.RadioButton
    Friend WithEvents OrgRDO As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LitePanel As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label


#Region "Properties"

    ''' <summary>
    ''' A Const is compiled into each caller, so changing it requires rebuilding everything that
    ''' references it.
    ''' </summary>
    Public Const TAXYEAR As String = "2014"

    ''' <summary>
    ''' The array is Nothing until assigned, so any code that reads it must check for that first.
    ''' </summary>
    Dim gwJobs() As String

    Dim login As String
    Dim pw As String

    Private gwLite As Boolean

#End Region
    ''' <summary>
    ''' Shared fields hold one copy per process, shared by every instance of this form.
    ''' </summary>
    Private Shared pdataPath As String
    Private Shared pdbfPath As String
    Private Shared pPreparerName As String
    Public Shared exeDir As String

    Private Shared pExtPath As String
    Private Shared pExtDataPath As String
    Private Shared pIntOrExt As Boolean

    Private Shared pacctNum As String
    Private Shared pBBSPass As String


#Region "Functions"
    ''' <summary>
    ''' The DLL is loaded from this fixed path on the first call. A missing file raises
    ''' DllNotFoundException only at that point, not at startup.
    ''' </summary>
    Private Declare Ansi Function EDMMGR Lib "\Belritec14\FT\EDMMGR.DLL" (ByVal idNum As String) As String

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByVal FileName As String) As Long

    ''' <summary>
    ''' Auto selects the wide-character export. The caller must size the StringBuilder to at least
    ''' nSize. The return value is the number of characters copied.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As System.Text.StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer


#End Region

End Class
