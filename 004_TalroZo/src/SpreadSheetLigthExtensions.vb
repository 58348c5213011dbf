Imports DocumentFormat.OpenXml.Office2013.Excel
Imports DocumentFormat.OpenXml.Spreadsheet
Imports SpreadsheetLight

Public Module SpreadSheetLigthExtensions

    ''' <summary>
    ''' ImportDataTable writes a header row at rowIndex, so the data fills the rows after it, and
    ''' the table range covers the header plus the data. Example: 3 rows and 4 columns placed at
    ''' (2,1) give rows 2 to 5 and columns 1 to 4.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function AddTable(sl As SLDocument, dt As DataTable, rowIndex As Integer, colIndex As Integer, tableStyle As SLTableStyleTypeValues) As SLCellPointRange
        sl.ImportDataTable(rowIndex, colIndex, dt, True)

        Dim lastDataRow As Integer = rowIndex + dt.Rows.Count + 1 - 1
        Dim lastDataColumn As Integer = colIndex + dt.Columns.Count - 1

        Dim t = sl.CreateTable(rowIndex, colIndex, lastDataRow, lastDataColumn)
        t.SetTableStyle(tableStyle)

        'we want banded columns and banded rows
        t.HasBandedColumns = True
        t.HasBandedRows = True

        sl.InsertTable(t)

        Return New SLCellPointRange(rowIndex, colIndex, lastDataRow, lastDataColumn)
    End Function

    ''' <summary>
    ''' Starts from the cell's current style, centers it horizontally only when centerText is True,
    ''' then uses the SLStyle overload.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub SetCellValueWithSpan(sl As SLDocument, rowIndex As Integer, colIndex As Integer, data As String, rowSpan As Integer, colspan As Integer, centerText As Boolean)
        Dim st As SLStyle = sl.GetCellStyle(rowIndex, colIndex)
        If centerText Then
            st.Alignment = New SLAlignment() With {
                .Horizontal = HorizontalAlignmentValues.Center
            }
        End If
        sl.SetCellValueWithSpan(rowIndex, colIndex, data, rowSpan, colspan, st)
    End Sub

    ''' <summary>
    ''' Applies the named style on top of the cell's current style before writing and merging.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub SetCellValueWithSpan(sl As SLDocument, rowIndex As Integer, colIndex As Integer, data As String, rowSpan As Integer, colspan As Integer, slStyle As SLNamedCellStyleValues)
        Dim st As SLStyle = sl.GetCellStyle(rowIndex, colIndex)
        st.ApplyNamedCellStyle(slStyle)
        sl.SetCellValueWithSpan(rowIndex, colIndex, data, rowSpan, colspan, st)
    End Sub

    ''' <summary>
    ''' Writes the value and style to the top-left cell, then merges the block with that style. A
    ''' span of 0 or less counts as 1. Example: rowSpan 2 and colspan 3 at (1,1) merge (1,1) to
    ''' (2,3).
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub SetCellValueWithSpan(sl As SLDocument, rowIndex As Integer, colIndex As Integer, data As String, rowSpan As Integer, colspan As Integer, slStyle As SLStyle)
        sl.SetCellValue(rowIndex, colIndex, data)
        sl.SetCellStyle(rowIndex, colIndex, slStyle)

        Dim endRowIndex = If(rowSpan > 0, rowIndex + (rowSpan - 1), rowIndex)
        Dim endColumnIndex = If(colspan > 0, colIndex + (colspan - 1), colIndex)

        sl.MergeWorksheetCells(rowIndex, colIndex, endRowIndex, endColumnIndex, slStyle)
    End Sub
End Module
