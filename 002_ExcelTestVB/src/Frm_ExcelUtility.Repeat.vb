' Declares Win32 calls for finding, showing and foregrounding windows and for setting the process
' working set, and holds form-level counters and two DataTables. The constructor builds the
' designer controls, and Dispose releases the component container before the base Form cleanup.
Imports unvell.ReoGrid
Imports System.Net.Mail

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "API DECLERATON"
    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' Declared Private, so only code inside this class can call it.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" Alias "SetProcessWorkingSetSize" (ByVal hProcess As IntPtr, _
            ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Integer
    Public Declare Function ShowWindow Lib "user32" Alias "ShowWindow" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Long
    ''' <summary>
    ''' The Unicode charset binds this to FindWindowW, and a Nothing name leaves that criterion
    ''' unchecked. IntPtr.Zero comes back when no window matches.
    ''' </summary>
    <Runtime.InteropServices.DllImport("USER32.DLL", EntryPoint:="FindWindow", CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' Value 1 is the nCmdShow code that tells ShowWindow to activate and display a window
    ''' normally.
    ''' </summary>
    Public Const SW_SHOWNORMAL As Short = 1
#End Region
    Dim NewSectionColno As Integer = 0
    Dim CountLimit As Integer = 500
    Dim tmpExptDeducteeSrNo As Integer = 0
    Dim TotalChallan As Integer = 0
    Dim TotalDeductee As Integer = 0
    ''' <summary>
    ''' Both tables are created with the form, so they are never Nothing but start with no columns
    ''' or rows.
    ''' </summary>
    Dim dtPaymentHistory As New DataTable
    Dim dtChallanListDownload As New DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base Form cleanup still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
