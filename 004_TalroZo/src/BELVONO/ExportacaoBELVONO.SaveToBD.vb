Imports ServiceStack.OrmLite

Namespace BELVONO
Partial Public Class ExportacaoBELVONO

    ''' <summary>
    ''' Writes a run to the export database: the tables (CreateBD), the school year and the group,
    ''' the schools, parishes, courses and disciplines met during the run, then each inscription
    ''' after its mother, father and guardian rows (whose ids it stores) and before its grades and
    ''' absences (which store its id). With apenasInscricoes only the inscriptions are written, in
    ''' batches of 1000.
    ''' </summary>
    Private Sub SaveToBD(anoLetivo As Integer, codAgrup As Integer, nomeAgrup As String, inscricoes As List(Of F_Inscricao), apenasInscricoes As Boolean)
        CreateBD()
        Using db = DBFactory.OpenDbConnection
            If db.Count(Of D_AnoLetivo)(Function(x) x.Id = anoLetivo) = 0 Then
                db.Insert(New D_AnoLetivo With {.Id = anoLetivo, .Descricao = D_AnoLetivo.GetDescricao(anoLetivo), .Ordem = anoLetivo})
            End If
            If db.Count(Of D_Agrupamento)(Function(x) x.Id = codAgrup) = 0 Then
                db.Insert(New D_Agrupamento With {.Id = codAgrup, .Descricao = nomeAgrup, .Ordem = codAgrup})
            End If

            For Each v In _escolasGravar.Values
                v.IdAgrupamento = codAgrup
            Next
            If _escolasGravar.Any() Then db.Save(_escolasGravar.Values.ToArray())
            If _freguesiasGravar.Any() Then db.Save(_freguesiasGravar.Values.ToArray())
            If _cursosGravar.Any() Then db.InsertAll(_cursosGravar)
            If _disciplinasGravar.Any() Then db.InsertAll(_disciplinasGravar)

            If apenasInscricoes Then
                For i = 0 To inscricoes.Count - 1 Step 1000
                    db.InsertAll(inscricoes.Skip(i).Take(1000).ToList())
                Next
            Else
                For Each inscricao In inscricoes
                    db.Insert(inscricao.Mae)
                    inscricao.IdMae = CInt(db.GetLastInsertId())
                    db.Insert(inscricao.Pai)
                    inscricao.IdPai = CInt(db.GetLastInsertId())
                    db.Insert(inscricao.EE)
                    inscricao.IdEncarregadoEducacao = CInt(db.GetLastInsertId())
                    db.Insert(inscricao)
                    Dim idInscricao = CInt(db.GetLastInsertId())
                    If inscricao.Avaliacoes IsNot Nothing AndAlso inscricao.Avaliacoes.Any() Then
                        inscricao.Avaliacoes.ForEach(Sub(a) a.IdInscricao = idInscricao)
                        db.InsertAll(inscricao.Avaliacoes)
                    End If
                    If inscricao.Ausencias IsNot Nothing AndAlso inscricao.Ausencias.Any() Then
                        inscricao.Ausencias.ForEach(Sub(a) a.IdInscricao = idInscricao)
                        db.InsertAll(inscricao.Ausencias)
                    End If
                Next
            End If

            If _createIndexes Then CreateIndexes()
        End Using
    End Sub

End Class
End Namespace
