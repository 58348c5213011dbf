Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico.Vocacional.DTO
Imports LinhaMatricula = InovarDal.DALENSINOBASICO.LinhaMatricula

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' The vocational modules of an enrolment line, in the module order, with the grade each
        ''' has: the line's module records (LinhaMatriculaModuloVocacional, with the module of the
        ''' subject's matrix, its status and status date), and the grade the line's module record
        ''' of that module's year distribution holds (LinhaMatriculaModulo by Fk_DistribuicaoModulo,
        ''' as the Profissional services read module grades). A module with no grade has Nota
        ''' Nothing. Modules deleted from the line come only with incluirApagados.
        ''' </summary>
        Public Function ListarModulosENotasDoAlunoEDisciplina(pkLinhaMatricula As Integer, incluirApagados As Boolean) As List(Of ModuloAlunoDisciplina)
            Dim res As New List(Of ModuloAlunoDisciplina)
            Dim linhas = New LinhaMatriculaModuloVocacionalCollection().Where(LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, pkLinhaMatricula).Load().
                Where(Function(x) incluirApagados OrElse Not x.DeletedOnHasValue).ToList()
            If linhas.Count = 0 Then Return res

            Dim idsModulos = linhas.Select(Function(x) x.Fk_MatrizModuloVocacional).Distinct().ToList()
            Dim modulos = New MatrizModuloVocacionalCollection().Where(MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional, SubSonic.Comparison.In, idsModulos).Load().
                ToDictionary(Function(x) x.Pk_MatrizModuloVocacional)
            Dim distribuicoes = New DistribuicaoModuloVocacionalCollection().Where(DistribuicaoModuloVocacional.Columns.Fk_MatrizModuloVocacional, SubSonic.Comparison.In, idsModulos).Load().
                Where(Function(x) Not x.DeletedOnHasValue).ToList()
            Dim notas = New LinhaMatriculaModuloCollection().Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula, pkLinhaMatricula).Load().
                Where(Function(x) x.Fk_DistribuicaoModuloHasValue).GroupBy(Function(x) x.Fk_DistribuicaoModulo).ToDictionary(Function(g) g.Key, Function(g) g.First())

            Dim matrizes As New Dictionary(Of Integer, MatrizCurricular)
            Dim disciplinas As New Dictionary(Of Integer, String)
            Dim anos As New Dictionary(Of Integer, String)

            For Each linha In linhas
                Dim modulo As MatrizModuloVocacional = Nothing
                If Not modulos.TryGetValue(linha.Fk_MatrizModuloVocacional, modulo) Then Continue For

                If Not matrizes.ContainsKey(modulo.Fk_MatrizCurricular) Then matrizes(modulo.Fk_MatrizCurricular) = New MatrizCurricular(modulo.Fk_MatrizCurricular)
                Dim matriz = matrizes(modulo.Fk_MatrizCurricular)
                If Not disciplinas.ContainsKey(matriz.Fk_Disciplina) Then disciplinas(matriz.Fk_Disciplina) = If(New Disciplina(matriz.Fk_Disciplina).NomeExtenso, "")

                Dim distribuicao = distribuicoes.Where(Function(x) x.Fk_MatrizModuloVocacional = modulo.Pk_MatrizModuloVocacional).
                    OrderByDescending(Function(x) x.Fk_Ano = matriz.Fk_Ano).FirstOrDefault()
                Dim nota As LinhaMatriculaModulo = Nothing
                If distribuicao IsNot Nothing Then notas.TryGetValue(distribuicao.Pk_DistribuicaoModuloVocacional, nota)
                Dim idAno = If(distribuicao IsNot Nothing AndAlso distribuicao.Fk_Ano <> 0, distribuicao.Fk_Ano, matriz.Fk_Ano)
                If Not anos.ContainsKey(idAno) Then anos(idAno) = If(New InovarDal.DALIDENT.NomeAnoEscolar(idAno).Designacao, "")

                Dim item As New ModuloAlunoDisciplina With {
                    .Pk_LinhaMatriculaModuloVocacional = linha.Pk_LinhaMatriculaModuloVocacional,
                    .Fk_LinhaMatricula = linha.Fk_LinhaMatricula,
                    .Fk_MatrizModuloVocacional = linha.Fk_MatrizModuloVocacional,
                    .CodigoModulo = If(modulo.Cod, ""),
                    .ModuloVocacional = If(modulo.Descricao, ""),
                    .NumeroModuloVocacional = modulo.Numero,
                    .Nota = Nothing,
                    .Pk_MatrizCurricular = modulo.Fk_MatrizCurricular,
                    .OrdemModulo = modulo.OrdemModulo,
                    .FK_Situacao = linha.Fk_Situacao,
                    .DataSituacao = If(linha.DataSituacaoHasValue, linha.DataSituacao, Date.MinValue),
                    .Disciplina = disciplinas(matriz.Fk_Disciplina),
                    .FK_Ano = idAno,
                    .Ano = anos(idAno),
                    .CargaHorariaModulo = If(distribuicao Is Nothing, 0, distribuicao.CargaHoraria)}
                If nota IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(nota.Nota) Then
                    item.Nota = nota.Nota.Trim()
                    If nota.DataNotaHasValue Then item.DataNota = nota.DataNota
                    item.AvaliacaoID = nota.Pk_LinhaMatriculaModulo
                End If
                res.Add(item)
            Next
            Return res.OrderBy(Function(x) x.OrdemModulo).ThenBy(Function(x) x.NumeroModuloVocacional).ToList()
        End Function


        ''' <summary>
        ''' The absence limit of a vocational subject for the enrolment: a tenth of the hours of the
        ''' subject's modules (of its curricular matrix) that the enrolment's line attends (module
        ''' lines not deleted), rounded down, as the CEF limit is a tenth of the subject's hours.
        ''' </summary>
        Public Function ListarMaximoFaltasAoModulosFrequentados(pkMatrizCurricular As Integer, pkMatricula As Integer) As Double
            Dim pkLinha = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula").From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(pkMatricula).
                And(OfertaCurricular.Fk_MatrizCurricularColumn).IsEqualTo(pkMatrizCurricular).
                ExecuteScalar(Of Integer)()
            If pkLinha = 0 Then Return 0
            Dim horas = ListarModulosENotasDoAlunoEDisciplina(pkLinha, False).Where(Function(x) x.Pk_MatrizCurricular = pkMatrizCurricular).Sum(Function(x) x.CargaHorariaModulo)
            Return Math.Floor(horas * 0.1)
        End Function

    End Class
End Namespace
