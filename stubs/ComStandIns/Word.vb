' Stand-in for the Word interop assembly (Microsoft.Office.Interop.Word): only the types and members that
' Mdl_ReportViewer.AddPageNumber names, so that it compiles. Word is a host program that can't run here,
' so making an Application fails at once with a clear error, and nothing else can ever be reached.

Namespace Microsoft.Office.Interop.Word

    Public Class Application

        Public Sub New()
            Throw New NotSupportedException("Microsoft Word is not available on this machine.")
        End Sub

        Public Property Visible As Boolean
        Public Property ScreenUpdating As Boolean
        ''' <summary>
        ''' Documents and Selection are never set in this stub, so they would read as Nothing,
        ''' whereas Word returns its open documents and the current selection.
        ''' </summary>
        Public ReadOnly Property Documents As Documents
        Public ReadOnly Property Selection As Selection

        ''' <summary>
        ''' The body is empty in this stub, so it does nothing, unlike Word's Quit, which closes the
        ''' application.
        ''' </summary>
        Public Sub Quit(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
        End Sub

    End Class

    Public Interface Documents
        ' The caller passes the file name and fifteen further settings, all Missing.
        Function Open(ByRef FileName As Object,
                      Optional ByRef p2 As Object = Nothing, Optional ByRef p3 As Object = Nothing, Optional ByRef p4 As Object = Nothing,
                      Optional ByRef p5 As Object = Nothing, Optional ByRef p6 As Object = Nothing, Optional ByRef p7 As Object = Nothing,
                      Optional ByRef p8 As Object = Nothing, Optional ByRef p9 As Object = Nothing, Optional ByRef p10 As Object = Nothing,
                      Optional ByRef p11 As Object = Nothing, Optional ByRef p12 As Object = Nothing, Optional ByRef p13 As Object = Nothing,
                      Optional ByRef p14 As Object = Nothing, Optional ByRef p15 As Object = Nothing, Optional ByRef p16 As Object = Nothing) As Document
    End Interface

    Public Interface _Document
        ReadOnly Property Sections As Sections
        Sub Activate()
        Sub Close(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
    End Interface

    Public Interface Document
        Inherits _Document
    End Interface

    Public Interface Selection
        ReadOnly Property Range As Range
        Function [GoTo](Optional ByRef What As Object = Nothing, Optional ByRef Which As Object = Nothing, Optional ByRef Count As Object = Nothing, Optional ByRef Name As Object = Nothing) As Range
    End Interface

    Public Interface Range
        ReadOnly Property Sections As Sections
        ReadOnly Property Font As Font
        ReadOnly Property Fields As Fields
        Function Delete(Optional ByRef Unit As Object = Nothing, Optional ByRef Count As Object = Nothing) As Integer
        Sub InsertBefore(Text As String)
        Sub InsertAfter(Text As String)
        Sub Collapse(Optional ByRef Direction As Object = Nothing)
    End Interface

    Public Interface Sections
        Function Item(Index As Integer) As Section
    End Interface

    Public Interface Section
        ReadOnly Property Index As Integer
        ReadOnly Property Headers As HeadersFooters
        ReadOnly Property Footers As HeadersFooters
    End Interface

    Public Interface HeadersFooters
        Function Item(Index As WdHeaderFooterIndex) As HeaderFooter
    End Interface

    Public Interface HeaderFooter
        ReadOnly Property Range As Range
        Property LinkToPrevious As Boolean
        ReadOnly Property PageNumbers As PageNumbers
    End Interface

    Public Interface PageNumbers
        Property RestartNumberingAtSection As Boolean
        Property StartingNumber As Integer
    End Interface

    Public Interface Font
        Property Color As WdColor
    End Interface

    Public Interface Fields
        Function Add(Range As Range, Optional ByRef Type As Object = Nothing, Optional ByRef Text As Object = Nothing, Optional ByRef PreserveFormatting As Object = Nothing) As Field
    End Interface

    Public Interface Field
    End Interface

    Public Enum WdGoToItem
        wdGoToPage = 1
    End Enum

    Public Enum WdGoToDirection
        wdGoToNext = 2
    End Enum

    Public Enum WdColor
        wdColorWhite = 16777215
    End Enum

    Public Enum WdFieldType
        wdFieldPage = 33
        wdFieldSectionPages = 47
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
    End Enum

    Public Enum WdSaveOptions
        wdSaveChanges = -1
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

End Namespace
