' Stand-in for DevExpress Spreadsheet (not to be had here): reading and writing .xlsx/.xlsm files
' through ClosedXML.
Imports System.IO
Imports ClosedXML.Excel

Namespace DevExpress.Spreadsheet

    ''' <summary>
    ''' Load copies sheet order, names, visibility, values, formula texts with their last results,
    ''' solid fill colours, number formats and column widths into the workbook, and keeps the
    ''' ClosedXML workbook it read. Save writes the cells changed since into that one (so
    ''' everything else in the file, macros too, stays as it was) and saves it under the name given.
    ''' </summary>
    Friend Module WorkbookFile
        Private Const UsedCells As XLCellsUsedOptions = XLCellsUsedOptions.Contents Or XLCellsUsedOptions.NormalFormats

        Friend Sub Load(book As WorkbookModel, fileName As String)
            ' Read from memory, so the file stays free; SaveAs starts from these bytes again.
            Dim wb As New XLWorkbook(New MemoryStream(File.ReadAllBytes(fileName)))
            Dim sheets As New List(Of Worksheet)
            Dim active As Worksheet = Nothing
            For Each ws As IXLWorksheet In wb.Worksheets
                Dim sheet As Worksheet = book.FindSheet(ws.Name)
                If sheet Is Nothing Then sheet = New Worksheet(book, ws.Name)
                sheet.Reset(CType(CInt(ws.Visibility), WorksheetVisibilityType))
                For Each xc As IXLCell In ws.CellsUsed(UsedCells)
                    Dim d As CellData = ReadCell(xc)
                    If Not d.IsBlank() Then sheet.PutData(xc.Address.RowNumber - 1, xc.Address.ColumnNumber - 1, d)
                Next
                Dim lastColumn As IXLColumn = ws.LastColumnUsed()
                If lastColumn IsNot Nothing Then
                    For c As Integer = 1 To lastColumn.ColumnNumber()
                        sheet.ColumnWidths(c - 1) = CInt(ws.Column(c).Width * 7 + 5)
                    Next
                End If
                If ws.TabActive AndAlso ws.Visibility = XLWorksheetVisibility.Visible Then active = sheet
                sheets.Add(sheet)
            Next
            book.SheetList.Clear()
            book.SheetList.AddRange(sheets)
            If active Is Nothing Then active = sheets.FirstOrDefault(Function(s) s.VisibilityType = WorksheetVisibilityType.Visible)
            book.Active = If(active, sheets(0))
            If book.Source IsNot Nothing Then book.Source.Dispose()
            book.Source = wb
        End Sub

        Private Function ReadCell(xc As IXLCell) As CellData
            Dim d As New CellData()
            If xc.HasFormula Then
                d.Formula = "=" & xc.FormulaA1
                d.Value = CellText.ToRaw(xc.CachedValue)
                If d.Value Is Nothing Then
                    ' No stored result (files written by ClosedXML): let ClosedXML work it out.
                    Try
                        d.Value = CellText.ToRaw(xc.Value)
                    Catch ex As Exception
                        d.Value = Nothing
                    End Try
                End If
            Else
                Select Case xc.DataType
                    Case XLDataType.Number : d.Value = xc.GetDouble()
                    Case XLDataType.Boolean : d.Value = xc.GetBoolean()
                    Case XLDataType.DateTime : d.Value = xc.GetDateTime().ToOADate()
                    Case XLDataType.TimeSpan : d.Value = xc.GetTimeSpan().TotalDays
                    Case Else : d.Value = CellText.ToRaw(xc.GetString())
                End Select
            End If
            Dim style As IXLStyle = xc.Style
            d.NumberFormat = style.NumberFormat.Format
            If d.NumberFormat = "" Then d.NumberFormat = CellText.BuiltInFormat(style.NumberFormat.NumberFormatId)
            If d.NumberFormat = "General" Then d.NumberFormat = ""
            If style.Fill.PatternType <> XLFillPatternValues.None Then
                Try
                    Dim xcolor As XLColor = style.Fill.BackgroundColor
                    ' A fill given by a theme colour is left with no colour here, whereas
                    ' DevExpress turns a theme fill into its actual colour.
                    If xcolor.ColorType <> XLColorType.Theme Then d.Fill = xcolor.Color
                Catch ex As Exception
                    d.Fill = Color.Empty
                End Try
            End If
            Return d
        End Function

        Friend Sub Save(book As WorkbookModel, fileName As String)
            If book.Source Is Nothing Then book.Source = New XLWorkbook()
            Dim wb As XLWorkbook = book.Source
            Dim written As New List(Of CellData)
            ' Sheets are only matched by name or appended at the end. A sheet no longer in
            ' SheetList stays in the saved file, sheet order in the file is left as read, and
            ' ColumnWidths are never written back, whereas DevExpress saves the workbook it holds
            ' in full.
            For Each sheet As Worksheet In book.SheetList
                Dim ws As IXLWorksheet = Nothing
                If Not wb.TryGetWorksheet(sheet.Name, ws) Then ws = wb.Worksheets.Add(sheet.Name)
                ws.Visibility = CType(CInt(sheet.VisibilityType), XLWorksheetVisibility)
                ws.TabActive = sheet Is book.Active
                ws.TabSelected = sheet Is book.Active
                For Each row As KeyValuePair(Of Integer, Dictionary(Of Integer, CellData)) In sheet.Data
                    For Each pair As KeyValuePair(Of Integer, CellData) In row.Value
                        If pair.Value.Dirty = 0 Then Continue For
                        WriteCell(ws.Cell(row.Key + 1, pair.Key + 1), pair.Value)
                        written.Add(pair.Value)
                    Next
                Next
            Next
            wb.SaveAs(fileName)
            For Each d As CellData In written
                d.Dirty = 0
            Next
        End Sub

        Private Sub WriteCell(xc As IXLCell, d As CellData)
            If (d.Dirty And CellData.DirtyContent) <> 0 Then
                If d.Formula <> "" Then
                    xc.FormulaA1 = d.Formula.Substring(1)
                ElseIf d.Value Is Nothing Then
                    xc.Clear(XLClearOptions.Contents)
                ElseIf TypeOf d.Value Is Double Then
                    xc.SetValue(CDbl(d.Value))
                ElseIf TypeOf d.Value Is Boolean Then
                    xc.SetValue(CBool(d.Value))
                Else
                    xc.SetValue(CStr(d.Value))
                    xc.DataType = XLDataType.Text
                End If
            End If
            If (d.Dirty And CellData.DirtyFill) <> 0 Then
                If d.Fill.IsEmpty Then
                    xc.Style.Fill.PatternType = XLFillPatternValues.None
                Else
                    xc.Style.Fill.PatternType = XLFillPatternValues.Solid
                    xc.Style.Fill.BackgroundColor = XLColor.FromColor(d.Fill)
                End If
            End If
            If (d.Dirty And CellData.DirtyFormat) <> 0 Then
                xc.Style.NumberFormat.Format = If(d.NumberFormat = "", "General", d.NumberFormat)
            End If
        End Sub
    End Module

End Namespace
