Option Explicit On
Imports DocumentFormat.OpenXml.Office2013.Excel
Imports Relatorios.Common
Imports SpreadsheetLight

Public Class ExcelHelper

    ''' <summary>
    ''' Describes one worksheet for CreateExcel: Name becomes the tab name, and each entry in Cells
    ''' is one row, written left to right from column 1. CreateExcel reads only each cell's Value
    ''' and CollSpan; FontSize is not read there.
    ''' </summary>
    Public Class PretyExcelSheetHelper
        Public Property Name As String
        Public Property Cells As New List(Of ManageExcel.PretyXLS2007.Cell())
        Public Property FontSize As Integer
    End Class

    ''' <summary>
    ''' Returns the workbook bytes, or Nothing when CreateExcel returns Nothing because the sheet
    ''' list is null or empty.
    ''' </summary>
    Public Shared Function CreateExcelAsByteArray(sheets As List(Of PretyExcelSheetHelper)) As Byte()
        Using ms As IO.MemoryStream = DirectCast(CreateExcel(sheets), IO.MemoryStream)
            If ms Is Nothing Then
                Return Nothing
            End If
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function CreateExcel(sheets As List(Of PretyExcelSheetHelper)) As IO.Stream
        If (sheets Is Nothing) OrElse (Not sheets.Any()) Then
            Return Nothing
        End If
        Dim firstSheet = sheets.First()
        Dim currentSheet As Integer = 0
        Using sl As New SLDocument()
            ' The first entry reuses the default sheet by renaming it. Later entries are added as
            ' new sheets, and AddWorksheet makes the new sheet the one that the writes below
            ' target.
            sl.RenameWorksheet(SLDocument.DefaultFirstSheetName, firstSheet.Name)
            For Each sheet In sheets
                If currentSheet > 0 Then
                    sl.AddWorksheet(sheet.Name)
                End If

                currentSheet += 1

                Dim currentRow As Integer = 1
                Dim maxCells = 1
                For Each row In sheet.Cells
                    Dim currentCell = 1
                    Dim cellAdded = currentCell
                    For Each cell In row
                        ' A spanned cell repeats its value in every covered column, then merges
                        ' them. Example: CollSpan 3 starting at column 2 writes columns 2, 3 and
                        ' 4, merges 2 to 4, and both currentCell and cellAdded reach 5.
                        If cell.CollSpan > 1 Then
                            For j = 1 To cell.CollSpan
                                sl.SetCellValue(currentRow, currentCell, cell.Value)
                                currentCell += 1
                            Next

                            sl.MergeWorksheetCells(currentRow, cellAdded, currentRow, cellAdded + cell.CollSpan - 1)
                        Else
                            sl.SetCellValue(currentRow, currentCell, cell.Value)
                            currentCell += 1
                        End If

                        cellAdded += cell.CollSpan
                    Next

                    ' After a row, currentCell is one past its last written column, so a row of
                    ' three single cells leaves maxCells at 4.
                    If (maxCells < currentCell) Then
                        maxCells = currentCell
                    End If

                    currentRow += 1
                Next
                sl.AutoFitColumn(1, maxCells)
            Next

            ' Only sl is disposed by the Using block; the caller owns the returned stream.
            Dim data = New IO.MemoryStream()
            sl.SaveAs(data)
            Return data
        End Using
    End Function
End Class
