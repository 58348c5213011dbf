Imports InovarDal

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' The student's secondary record of the curriculum (DaHabilitacoesSecundario) with the
        ''' subjects still without any grade given the grades the same subject (and option group, where
        ''' both name one) holds in the student's other secondary records, the newest record first: the
        ''' equivalences a change of course carries over. Nothing when the student has no record of
        ''' that curriculum.
        ''' </summary>
        Public Function DaHabilitacoesSecundarioEquivalencias(idAluno As Integer, idCurriculo As Integer) As DALDTOs.DTOHabilitacoesSecundario
            Dim dto = DaHabilitacoesSecundario(idAluno, idCurriculo)
            If dto Is Nothing OrElse dto.Lista_Notas Is Nothing Then Return dto

            Dim outras = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsNotEqualTo(idCurriculo).
                ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)().
                OrderByDescending(Function(h) h.Pk_HabilitacoesSecundario).ToList()
            Dim notasOrigem As New List(Of DALIDENT.HabilitacoesSecundarioNota)
            For Each h In outras
                notasOrigem.AddRange(New DALIDENT.HabilitacoesSecundarioNotaCollection().
                    Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, h.Pk_HabilitacoesSecundario).Load())
            Next

            For Each n In dto.Lista_Notas
                If {n.Nota10_Ano, n.Nota11_Ano, n.Nota12_Ano, n.Nota_Exame, n.NotaFinal}.Any(Function(v) Not String.IsNullOrWhiteSpace(v)) Then Continue For
                Dim alvo = n
                Dim origem = notasOrigem.FirstOrDefault(Function(o) o.Fk_Disciplina = alvo.FK_Disciplina AndAlso
                                                            (o.Fk_GrupoOpcaoDisciplinar = alvo.Fk_GrupoOpcaoDisciplinar OrElse o.Fk_GrupoOpcaoDisciplinar = 0 OrElse alvo.Fk_GrupoOpcaoDisciplinar = 0) AndAlso
                                                            {o.Nota10Ano, o.Nota11Ano, o.Nota12Ano, o.NotaExame, o.NotaFinal}.Any(Function(v) Not String.IsNullOrWhiteSpace(v)))
                If origem Is Nothing Then Continue For
                n.Nota10_Ano = origem.Nota10Ano
                n.Nota11_Ano = origem.Nota11Ano
                n.Nota12_Ano = origem.Nota12Ano
                n.Nota_Exame = origem.NotaExame
                n.NotaFinal = origem.NotaFinal
                n.CIF = origem.Cif
                n.Conclusao = origem.Conclusao
                n.Exame10 = origem.Exame10Ano
                n.Exame11 = origem.Exame11Ano
                n.Exame12 = origem.Exame12Ano
                n.externo = origem.ExameExterno
            Next
            Return dto
        End Function

        ''' <summary>
        ''' Writes a secondary record back: with gravaNotas each subject's grades (years, exam, CIF,
        ''' final, conclusion, exam flags) into its row, with gravaHabilitacao the record's years and
        ''' pass flags; who saved it is kept on each row written.
        ''' </summary>
        Public Sub GravaHabilitacoesAlunoSecundario(dto As DALDTOs.DTOHabilitacoesSecundario, user As String, ip As String, gravaNotas As Boolean, gravaHabilitacao As Boolean)
            If dto Is Nothing Then Exit Sub
            Dim autor = UtilizadorIP(user, ip)
            If gravaNotas AndAlso dto.Lista_Notas IsNot Nothing Then
                For Each n In dto.Lista_Notas
                    If n.PK_HabilitacaoSecundarioNotas <= 0 Then Continue For
                    Dim r As New DALIDENT.HabilitacoesSecundarioNota(n.PK_HabilitacaoSecundarioNotas)
                    If r.IsNew Then Continue For
                    r.Nota10Ano = If(n.Nota10_Ano, "")
                    r.Nota11Ano = If(n.Nota11_Ano, "")
                    r.Nota12Ano = If(n.Nota12_Ano, "")
                    r.NotaExame = If(n.Nota_Exame, "")
                    r.NotaFinal = If(n.NotaFinal, "")
                    r.Cif = n.CIF
                    r.Conclusao = If(n.Conclusao, "")
                    r.Exame10Ano = n.Exame10
                    r.Exame11Ano = n.Exame11
                    r.Exame12Ano = n.Exame12
                    r.ExameExterno = n.externo
                    r.ModifiedBy = autor
                    r.Save(autor)
                Next
            End If
            If gravaHabilitacao AndAlso dto.PK_HabilitacaoSecundario > 0 Then
                Dim h As New DALIDENT.HabilitacoesSecundario(dto.PK_HabilitacaoSecundario)
                If h.IsNew Then Exit Sub
                h.Transita10Ano = dto.Transita10Ano
                h.Transita11Ano = dto.Transita11Ano
                h.Transita12Ano = dto.Transita12Ano
                h.AnoLect10Ano = dto.AnoLectivo10_Ano
                h.AnoLect10AnoTexto = dto.AnoLectivo10Ano_Texto
                h.AnoLect11Ano = dto.AnoLectivo11_Ano
                h.AnoLect11AnoTexto = dto.AnoLectivo11Ano_Texto
                h.AnoLect12Ano = dto.AnoLectivo12_Ano
                h.AnoLect12AnoTexto = dto.AnoLectivo12Ano_Texto
                h.ModifiedBy = autor
                h.Save(autor)
            End If
        End Sub

    End Class
End Namespace
