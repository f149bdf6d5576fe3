' Stand-in for DevExpress Spreadsheet (not to be had here): the enumerations the program names.
Namespace DevExpress.Spreadsheet

    ''' <summary>File formats for LoadDocument and SaveDocument; both are read and written through ClosedXML.</summary>
    Public Enum DocumentFormat
        Xlsx
        Xlsm
    End Enum

    ''' <summary>Whether a sheet shows as a tab. Hidden and VeryHidden come from loaded files.</summary>
    Public Enum WorksheetVisibilityType
        Visible
        Hidden
        VeryHidden
    End Enum

    ''' <summary>What Range.CopyFrom copies.</summary>
    Public Enum PasteSpecial
        Values
    End Enum

    ''' <summary>How a custom autofilter criterion compares a cell's text.</summary>
    Public Enum FilterComparisonOperator
        Equal
    End Enum

End Namespace

Namespace DevExpress.XtraSpreadsheet

    ''' <summary>How CloseCellEditor ends an edit in progress.</summary>
    Public Enum CellEditorEnterValueMode
        [Default]
    End Enum

    ''' <summary>Scrollbar setting of the control.</summary>
    Public Enum SpreadsheetScrollbarVisibility
        Visible
    End Enum

End Namespace
