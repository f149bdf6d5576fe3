#Region "import namespaces"
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO.Compression
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WatiN.Core
Imports WebControlCS
Imports System.Web
Imports System.Web.Services
Imports DevExpress.XtraSpreadsheet
Imports uc = DevExpress.Utils
Imports DevExpress.Spreadsheet
Imports System.Net.Http
Imports System.Runtime.InteropServices
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SearchDeducteeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cboDeductee As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' RadioButtons that share a parent container exclude each other automatically, so checking
    ''' one clears the others in that container. Buttons in different containers do not affect
    ''' each other.
    ''' </summary>
    Friend WithEvents rdoNameofParty As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPAN As System.Windows.Forms.RadioButton
    Friend WithEvents cboChallanNo As System.Windows.Forms.ComboBox
    Friend WithEvents rbochallanno As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSearch As System.Windows.Forms.Button
    Friend WithEvents BtnClearSearch As System.Windows.Forms.Button
    Friend WithEvents txtPan As System.Windows.Forms.TextBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a thread-pool thread, so that handler must not read or
    ''' write controls. When RunWorkerAsync is called from the UI thread, ProgressChanged and
    ''' RunWorkerCompleted are raised back on the UI thread. Calling RunWorkerAsync while IsBusy
    ''' is True throws InvalidOperationException, and the same applies to the other workers
    ''' here.
    ''' </summary>
    Friend WithEvents bwLiveUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents BkgdWrkrOfflineMode As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer_OfflineMode As System.Windows.Forms.Timer
    ''' <summary>
    ''' savedailog is a SaveFileDialog, while savedailog2 is an OpenFileDialog. ShowDialog on
    ''' savedailog2 therefore only lets the user choose a file to open, not a new save target.
    ''' Both dialogs return DialogResult.OK only when the user confirms, and only then does
    ''' FileName hold the chosen path.
    ''' </summary>
    Friend WithEvents savedailog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents savedailog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BkgdworkerBlockCd As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents BtnCertificateDetail As System.Windows.Forms.Button
    ''' <summary>
    ''' The spreadsheet control exposes its workbook through its Document property. Cell reads
    ''' and writes go through that workbook's worksheets, so edits made there show up in the
    ''' control.
    ''' </summary>
    Friend WithEvents SpreadsheetControl1 As DevExpress.XtraSpreadsheet.SpreadsheetControl
    Friend WithEvents BtnImportChallanfromITPortal As System.Windows.Forms.Button
    Friend WithEvents BtnViewReturn As System.Windows.Forms.Button
    Friend WithEvents ViewReturnMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebLogin As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' SetForegroundWindow returns nonzero when Windows brings the given window to the front.
    ''' Windows may refuse the request when the calling process is not allowed to change the
    ''' foreground, and the call then returns zero.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As System.IntPtr) As Integer

    ''' <summary>
    ''' SetProcessWorkingSetSize sets the minimum and maximum working-set sizes for the process
    ''' handle passed in. It returns zero when the call fails.
    ''' </summary>
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    ''' <summary>
    ''' dtChallanDeposit starts as Nothing. Unlike dtPaymentHistory, it must be assigned before
    ''' its Rows or Columns are read, or a NullReferenceException follows.
    ''' </summary>
    Private dtChallanDeposit As DataTable
    ''' <summary>
    ''' ChallanNoList is created empty, so it is never Nothing. Its string keys compare
    ''' case-sensitively by default, and Add with a key already present throws
    ''' ArgumentException, whereas assigning through the indexer overwrites the existing entry.
    ''' Looking up a missing key through the indexer throws KeyNotFoundException, so TryGetValue
    ''' or ContainsKey is needed first.
    ''' </summary>
    Private ChallanNoList As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' This worker is created with New rather than declared WithEvents, so Handles clauses
    ''' cannot bind to it. Its DoWork and completion handlers must be attached with AddHandler
    ''' before RunWorkerAsync is called.
    ''' </summary>
    Private SystemDetailsOnlineBGWorker As New System.ComponentModel.BackgroundWorker
    Private ExcelUpdated As Boolean = False

    ''' <summary>
    ''' A value of 1 for nCmdShow tells ShowWindow to activate and display the window at its
    ''' normal size and position, restoring it if it is minimized or maximized.
    ''' </summary>
    Public Const SW_SHOWNORMAL As Int16 = 1
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Long

    Private IsOfflineModeEnable As Boolean
    Private getSectionData As String
    Private glbRemainingHours As Long = 0
    Private RemittanceflagforPAN As Boolean = False
    Private IsDownloadFail As Boolean = False

    Private tmpExptDeducteeSrNo As Int32 = 0
    Private NewSectionColno As Int32 = 0
    Private IsDeducteeExcess1Lakh As Boolean = False
    Private IsClickonExportbutton As Boolean = False

    ''' <summary>
    ''' With CharSet.Unicode, FindWindow binds to the wide-character FindWindowW export. Passing
    ''' Nothing for either argument makes that argument match any value. The function returns
    ''' IntPtr.Zero when no top-level window matches, so callers must check for Zero before
    ''' passing the handle to SetForegroundWindow.
    ''' </summary>
    <DllImport("USER32.DLL", CharSet:=CharSet.Unicode)> _
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As System.IntPtr
    End Function

    Private CountLimit As Int32 = 500
    ''' <summary>
    ''' strSheetname starts as an empty string while CurrentVal and several other strings start
    ''' as Nothing. VB's = operator treats Nothing and "" as equal, so strSheetname = "" is True
    ''' in both cases, but calling a method such as .Trim on a Nothing string throws.
    ''' </summary>
    Private strSheetname As String = ""
    Private GetQuarterPeriodFrom As String
    Private GetQuarterPeriodTo As String
    Private dblTotalNoSalary As Double
    Private salaryiLineCount As Double
    Private isSalaryDetailsfound As Boolean
    Private var_Temp1 As Double = 0

    Private WebApp As Boolean = False

    Private ReturnNilChallan As Boolean = False
    Private varsion_config1 As Double = 0
    Private username As String = ""
    Private password As String = ""
    Private str_Url As String = ""
    Private SaveWhereFile As String = ""

    Private TotalChallan As Int32 = 0
    Private TotalDeductee As Int32 = 0

    ''' <summary>
    ''' j is a form-level counter, not a local one. Every method that loops with it shares the
    ''' same value, so a method that changes j while another method's loop over j is still
    ''' running moves that loop's position too.
    ''' </summary>
    Private j As Int32
    Private SalaryRows As Double
    Private VerifySuccessfully As Boolean = False

    ''' <summary>
    ''' These arrays have no size until ReDim or an assignment gives them one. Before that they
    ''' are Nothing, so UBound or Length on them throws. ReDim without Preserve discards any
    ''' rows already stored.
    ''' </summary>
    Private aDeducteeInfo() As DeducteeInfo
    Private aChallanInfo() As ChallanInfo
    Private AutoChallan() As AutoChallanInfo
    Private aNilChallan() As dtNilChallan

    Private aaNilChallan As dtNilChallan
    Private SalaryInf() As SalaryDetail
    Private totalrows As Integer = 3
    Private totalCol As Integer = 31

    Private bAbondon As Boolean = False
    ''' <summary>
    ''' ANS starts as DialogResult.None and keeps whatever result was last assigned to it until
    ''' it is assigned again.
    ''' </summary>
    Private ANS As System.Windows.Forms.DialogResult
    Private DT As DataTable
    ''' <summary>
    ''' These DataRow arrays are Nothing until assigned. An empty result is a zero-length array,
    ''' not Nothing, so a Length check does not cover the unassigned case.
    ''' </summary>
    Private DDPanAvblCheck_Challan_C5() As DataRow
    Private DRChallanAdd_C9() As DataRow
    Private DT_SalarySection194P As DataTable

    Private CurrentVal As String

    ''' <summary>
    ''' dtPaymentHistory and dtChallanListDownload are created empty at construction. They have
    ''' no columns until some code adds them, so adding rows or reading columns by name before
    ''' that fails.
    ''' </summary>
    Private dtPaymentHistory As New Data.DataTable
    Private dtChallanListDownload As New Data.DataTable
    Private dlTotalAmountofPayment As Double
    Private dtSheets As DataTable
    Private iNilChallan As Double
    Private isNilChallan As Boolean
    Private isChallanWithNil As Boolean
    Private dlDeducteeCount As Double
    Private SalaryFormula As Boolean = False
    Private DeducteeFormula As Boolean = False
    Private savewhere1 As String
    Private ospath As String
    Private TdsFilePath As String
    Private VerifyTrue As Boolean
    Private T_ospath As String
    ''' <summary>
    ''' dectwo is a custom numeric format: at least one integer digit and exactly two decimals,
    ''' rounded. For example, 5 formats as "5.00", 0.456 as "0.46", and 1234.5 as "1234.50",
    ''' with no thousands separator.
    ''' </summary>
    Private dectwo As String = "#0.00"

    ''' <summary>
    ''' FH(50), BH(100) and DD(100) declare upper bounds, so they hold 51, 101 and 101 elements,
    ''' indexed from 0. Every element starts as Nothing.
    ''' </summary>
    Private FH(50) As String
    Private BH(100) As String
    Private DD(100) As String
    ''' <summary>
    ''' Totals kept in Double carry binary rounding. For example, 0.1 + 0.2 gives
    ''' 0.30000000000000004, which the dectwo format still shows as "0.30".
    ''' </summary>
    Private iDeducteeInfo As Double
    Private dlChallanTotal As Double = 0
    Private iChallanInfo As Double = 0
    Private iTotalChallan As Double
    Private Remittanceflag As Boolean = False
    ''' <summary>
    ''' FH1 to FH12 start as Nothing. In VB, joining Nothing with the &amp; operator yields an
    ''' empty string, so "A" &amp; FH1 &amp; "B" gives "AB" until FH1 is assigned. Calling a
    ''' string method such as .Length on FH1 before then throws.
    ''' </summary>
    Private FH1 As String
    Private FH2 As String
    Private FH3 As String
    Private FH4 As String
    Private FH5 As String
    Private FH6 As String
    Private FH7 As String
    Private FH8 As String
    Private FH9 As String
    Private FH10 As String
    Private FH11 As String
    Private FH12 As String

    ''' <summary>
    ''' BH1 to BH71 are independent string fields, separate from the BH array. Assigning BH5
    ''' leaves BH(5) unchanged, and the reverse is also true.
    ''' </summary>
    Private BH1 As String
    Private BH2 As String
    Private BH3 As String
    Private BH4 As String
    Private BH5 As String
    Private BH6 As String
    Private BH7 As String
    Private BH8 As String
    Private BH9 As String
    Private BH10 As String
    Private BH11 As String
    Private BH12 As String
    Private BH13 As String
    Private BH14 As String
    Private BH15 As String
    Private BH16 As String
    Private BH17 As String
    Private BH18 As String
    Private BH19 As String
    Private BH20 As String
    Private BH21 As String
    Private BH22 As String
    Private BH23 As String
    Private BH24 As String
    Private BH25 As String
    Private BH26 As String
    Private BH27 As String
    Private BH28 As String
    Private BH29 As String
    Private BH30 As String
    Private BH31 As String
    Private BH32 As String
    Private BH33 As String
    Private BH34 As String
    Private BH35 As String
    Private BH36 As String
    Private BH37 As String
    Private BH38 As String
    Private BH39 As String
    Private BH40 As String
    Private BH41 As String
    Private BH42 As String
    Private BH43 As String
    Private BH44 As String
    Private BH45 As String
    Private BH46 As String
    Private BH47 As String
    Private BH48 As String
    Private BH49 As String
    Private BH50 As String
    Private BH51 As String
    Private BH52 As String
    Private BH53 As String
    Private BH54 As String
    Private BH55 As String
    Private BH56 As String
    Private BH57 As String
    Private BH58 As String
    Private BH59 As String
    Private BH60 As String
    Private BH61 As String
    Private BH62 As String
    Private BH63 As String
    Private BH64 As String
    Private BH65 As String
    Private BH66 As String
    Private BH67 As String
    Private BH68 As String
    Private BH69 As String
    Private BH70 As String
    Private BH71 As String

    ''' <summary>
    ''' CD1 to CD41 follow the same rule: each starts as Nothing and shares no storage with any
    ''' array or other field.
    ''' </summary>
    Private CD1 As String
    Private CD2 As String
    Private CD3 As String
    Private CD4 As String
    Private CD5 As String
    Private CD6 As String
    Private CD7 As String
    Private CD8 As String
    Private CD9 As String
    Private CD10 As String
    Private CD11 As String
    Private CD12 As String
    Private CD13 As String
    Private CD14 As String
    Private CD15 As String
    Private CD16 As String
    Private CD17 As String
    Private CD18 As String
    Private CD19 As String
    Private CD20 As String
    Private CD21 As String
    Private CD22 As String
    Private CD23 As String
    Private CD24 As String
    Private CD25 As String
    Private CD26 As String
    Private CD27 As String
    Private CD28 As String
    Private CD29 As String
    Private CD30 As String
    Private CD31 As String
    Private CD32 As String
    Private CD33 As String
    Private CD34 As String
    Private CD35 As String
    Private CD36 As String
    Private CD37 As String
    Private CD38 As String
    Private CD39 As String
    Private CD40 As String
    Private CD41 As String


    ''' <summary>
    ''' DD1 to DD53 are separate from the DD array, so code that fills one set does not populate
    ''' the other.
    ''' </summary>
    Private DD1 As String
    Private DD2 As String
    Private DD3 As String
    Private DD4 As String
    Private DD5 As String
    Private DD6 As String
    Private DD7 As String
    Private DD8 As String
    Private DD9 As String
    Private DD10 As String
    Private DD11 As String
    Private DD12 As String
    Private DD13 As String
    Private DD14 As String
    Private DD15 As String
    Private DD16 As String
    Private DD17 As String
    Private DD18 As String
    Private DD19 As String
    Private DD20 As String
    Private DD21 As String
    Private DD22 As String
    Private DD23 As String
    Private DD24 As String
    Private DD25 As String
    Private DD26 As String
    Private DD27 As String
    Private DD28 As String
    Private DD29 As String
    Private DD30 As String
    Private DD31 As String
    Private DD32 As String
    Private DD33 As String
    Private DD34 As String
    Private DD35 As String
    Private DD36 As String
    Private DD37 As String
    Private DD38 As String
    Private DD39 As String
    Private DD40 As String
    Private DD41 As String
    Private DD42 As String
    Private DD43 As String
    Private DD44 As String
    Private DD45 As String
    Private DD46 As String
    Private DD47 As String
    Private DD48 As String
    Private DD49 As String
    Private DD50 As String
    Private DD51 As String
    Private DD52 As String
    Private DD53 As String

    ''' <summary>
    ''' IsCDBlock starts False and changes only where code assigns it.
    ''' </summary>
    Private IsCDBlock As Boolean = False

    ''' <summary>
    ''' SD1 to SD79 are individual string fields that start as Nothing. A method that reads them
    ''' before they are set gets Nothing, which becomes an empty string when concatenated with
    ''' &amp;.
    ''' </summary>
    Private SD1 As String
    Private SD2 As String
    Private SD3 As String
    Private SD4 As String
    Private SD5 As String
    Private SD6 As String
    Private SD7 As String
    Private SD8 As String
    Private SD9 As String
    Private SD10 As String
    Private SD11 As String
    Private SD12 As String
    Private SD13 As String
    Private SD14 As String
    Private SD15 As String
    Private SD16 As String
    Private SD17 As String
    Private SD18 As String
    Private SD19 As String
    Private SD20 As String
    Private SD21 As String
    Private SD22 As String
    Private SD23 As String
    Private SD24 As String
    Private SD25 As String
    Private SD26 As String
    Private SD27 As String
    Private SD28 As String
    Private SD29 As String
    Private SD30 As String
    Private SD31 As String
    Private SD32 As String
    Private SD33 As String
    Private SD34 As String
    Private SD35 As String
    Private SD36 As String
    Private SD37 As String
    Private SD38 As String
    Private SD39 As String
    Private SD40 As String
    Private SD41 As String
    Private SD42 As String
    Private SD43 As String
    Private SD44 As String
    Private SD45 As String
    Private SD46 As String
    Private SD47 As String
    Private SD48 As String
    Private SD49 As String
    Private SD50 As String
    Private SD51 As String
    Private SD52 As String
    Private SD53 As String
    Private SD54 As String
    Private SD55 As String
    Private SD56 As String
    Private SD57 As String
    Private SD58 As String
    Private SD59 As String
    Private SD60 As String
    Private SD61 As String
    Private SD62 As String
    Private SD63 As String
    Private SD64 As String
    Private SD65 As String
    Private SD66 As String
    Private SD67 As String
    Private SD68 As String
    Private SD69 As String
    Private SD70 As String
    Private SD71 As String
    Private SD72 As String
    Private SD73 As String
    Private SD74 As String
    Private SD75 As String

    Private SD76 As String
    Private SD77 As String
    Private SD78 As String
    Private SD79 As String

    ''' <summary>
    ''' InitializeComponent must run before any control field is used. Until it does, every
    ''' WithEvents field above is Nothing and no Handles wiring is active.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form's disposal run even when disposing the
        ' component container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, not during
            ' finalization, because managed objects may already have been finalized by then.
            ' The Nothing check covers forms that never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form's Dispose releases the window handle and disposes the child
            ' controls, so it must run last, after the components it may still reference.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
