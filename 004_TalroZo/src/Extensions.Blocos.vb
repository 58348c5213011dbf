' Splits a DataTable into tables with the same schema and at most chunkSize rows each.
Imports System.Runtime.CompilerServices
Imports SisoDb
Imports sysEDra
Imports sysGeral

'COLOCAR AQUI EXTENSÕES WCF
Partial Public Module TalroZoExtensions
	Private Iterator Function Chunk(ByVal table As DataTable, ByVal chunkSize As Integer) As IEnumerable(Of DataTable)
		Dim i As Integer = 0
		While i < table.Rows.Count
			Dim chunkTable = table.Clone()
			For Each Row In table.Select().Skip(i).Take(chunkSize)
				chunkTable.ImportRow(Row)
			Next
			Yield chunkTable
			' At zero, i never advances; 10 rows with size 4 yield 4, 4 and 2.
			i += chunkSize
		End While
	End Function
End Module
