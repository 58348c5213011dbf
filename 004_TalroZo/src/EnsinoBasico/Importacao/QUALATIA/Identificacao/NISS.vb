' Writes the given NISS value into the SubsidioNumero field of each student record that matches
' the chosen filters, and returns how many records were updated. The batch overload sums the
' counts from each row. For each row, a query is restricted to school key 1 and gets an equality
' condition for each requested filter. Each record found is logged, then changed, and all are
' saved together.
Imports InovarDal

Namespace EnsinoBasico.Importacao.QUALATIA.Identificacao
    Public Class NISS

        ''' <summary>
        ''' Filtros a serem usados para escolher o aluno no Galmelio
        ''' </summary>
        Public Enum FiltrosAluno
            DocID
            Processo
            NumArquivo
            NIF
        End Enum

        Public Class DTO
            Public Property Processo As Integer
            Public Property DocID As String
            Public Property NumArquivo As String
            Public Property NIF As Integer
            Public Property NISS As String
        End Class
        ''' <summary>
        ''' A row that matches several students adds all of them to the total, so the result counts
        ''' records changed, not input rows.
        ''' </summary>
        Public Function Importar(dados As IEnumerable(Of DTO), filtros As FiltrosAluno()) As Integer
            Dim num = 0
            For Each i In dados
                num += Importar(i.Processo, i.DocID, i.NIF, i.NumArquivo, i.NISS, filtros)
            Next
            Return num
        End Function

        Public Function Importar(processo As Integer, docID As String, nif As Integer, numArquivo As String, niss As String, filtros As FiltrosAluno()) As Integer
            Dim logs As New LogService("", "")

            ' With an empty filter array only this school condition applies, so every student of
            ' that school receives the value.
            Dim q = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(1)

            If filtros.Contains(FiltrosAluno.DocID) Then
                q.And(DALIDENT.IdentAluno.Columns.OutroDocIdent).IsEqualTo(docID)
            End If
            If filtros.Contains(FiltrosAluno.NIF) Then
                q.And(DALIDENT.IdentAluno.Columns.NFiscal).IsEqualTo(nif)
            End If
            If filtros.Contains(FiltrosAluno.NumArquivo) Then
                q.And(DALIDENT.IdentAluno.Columns.NArquivoMorto).IsEqualTo(numArquivo)
            End If
            If filtros.Contains(FiltrosAluno.Processo) Then
                q.And(DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(processo)
            End If


            Dim alunos = q.ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)
            For Each item In alunos
                ' The log entry for each record is written before its SubsidioNumero changes.
                logs.SetLog("3A5B3967-951C-4698-8457-D81717AAEE56", item)
                item.SubsidioNumero = niss
            Next
            alunos.BatchSave()
            Return alunos.Count
        End Function
    End Class

End Namespace
