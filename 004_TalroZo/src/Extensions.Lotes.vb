Imports System.Runtime.CompilerServices

Partial Public Module TalroZoExtensions
    ''' <summary>
    ''' chunkSize-style batching: 5 rows with batchSize 2 yield tables of 2, 2 and 1 rows; batchSize
    ''' must be positive, and each yielded table holds only the table's schema plus its batch.
    ''' </summary>
    <Extension()>
    Public Iterator Function BatchCopy(table As DataTable, batchSize As Integer) As IEnumerable(Of DataTable)
        Dim clonedTable = table.Clone()
        For i As Integer = 0 To table.Rows.Count - 1 Step batchSize
            Dim clonedTableSmall = clonedTable.Clone()
            For Each batchRow As DataRow In table.Select().Skip(i).Take(batchSize)
                clonedTableSmall.ImportRow(batchRow)
            Next
            Yield clonedTableSmall
        Next
    End Function
End Module
