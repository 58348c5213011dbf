' Builds the subject lists and the grade rows used on class report sheets. The subjects a student
' attends come from the curriculum matrix, reached through the enrolment lines of one class,
' followed by extra subjects added to the student's own curriculum. Grades and sub-grades for one
' class and period are fetched in a single call to the MilaLia Avaliacoes V3 API and grouped by
' student. Each subject is then matched against that student's evaluations. The overloads of both
' public functions only adapt their arguments and delegate to the full version.
Imports InovarDal.DALENSINOBASICO.DB
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text
Imports ServiceStack
Imports TalroZo.DALDTOs

Namespace Semestres
    Public Class ImpressoesService

#Region "Disciplinas Aluno"

        ''' <summary>
        ''' One row per enrolment and subject; grade fields stay Nothing and Fk_Alinea stays 0 when
        ''' no matching evaluation is found.
        ''' </summary>
        Public Class AvaliacaoPauta
            Public Property Fk_Matricula As Integer
            Public Property Fk_Disciplina As Int32
            Public Property Fk_GrupoOpcaoDisciplinar As Int32
            Public Property FK_TipoDisciplina As Int32
            Public Property ValorNota As String
            Public Property PostivaNota As Boolean
            Public Property DescricaoNota As String
            Public Property Fk_Alinea As Integer
            Public Property ValorAlinea As String
            Public Property DescricaoAlinea As String
            Public Property NotaInterna As String
            Public Property OrdemNotas As Integer
        End Class

        ''' <summary>
        ''' Retorna uma lista com as disciplinas que um determinado aluno está realmente a frequentar num determinado ano.
        ''' Torna possível facilitar o tratamento de certos dados em pautas por exemplo.
        ''' </summary>
        Public Shared Function DaListaDisciplinasAluno(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean) As List(Of DTODisciplina)
            ' Passes True for mostrarTodasDiscRegAval, so the MostraEmRegistosAvaliacao filter is
            ' never applied through this overload.
            Return DaListaDisciplinasAluno(pkTurma, pkMatricula, soMatriculado, mostrarTodasDiscPauta, True)
        End Function

        Public Shared Function DaListaDisciplinasAlunoRegAvaliacoes(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean) As List(Of DTODisciplina)
            ' Passes True for mostrarTodasDiscPauta, so only the MostraEmRegistosAvaliacao filter
            ' can narrow the result.
            Return DaListaDisciplinasAluno(pkTurma, pkMatricula, soMatriculado, True, False)
        End Function

        ''' <summary>
        ''' The result lists the matrix subjects first, in the matrix Ordem, and then the extra
        ''' curriculum subjects, which carry group and type 0.
        ''' </summary>
        Public Shared Function DaListaDisciplinasAluno(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean, mostrarTodasDiscRegAval As Boolean) As List(Of DTODisciplina)

            Dim lResult As New List(Of DTODisciplina)

            ' The left outer join keeps matrix rows that have no type correspondence; their type
            ' column comes back null and is read as 0 below.
            Dim strSQL As SqlQuery = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                               CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(LinhaMatricula.Schema) _
                                         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                         .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                         .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                         .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            If soMatriculado Then
                ' Enrolment lines with situation 5 are dropped only when soMatriculado is set.
                strSQL.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            End If
            If Not mostrarTodasDiscPauta Then
                ' The flag is compared against 0, so any non-zero value counts as shown on the
                ' sheet.
                strSQL.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
            End If
            If Not mostrarTodasDiscRegAval Then
                strSQL.And(MatrizCurricular.Columns.MostraEmRegistosAvaliacao).IsNotEqualTo(0)
            End If

            strSQL.OrderAsc(MatrizCurricular.Columns.Ordem)
            Dim dt As DataTable = strSQL.ExecuteDataSet().Tables(0)
            For Each dr As DataRow In dt.Rows
                ' Each column is read with 0 as the fallback value passed to Try.
                Dim fkDisciplina As Integer = dr.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim fkGrupoDisciplina As Integer = dr.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipoDisciplina As Integer = dr.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                Dim dto As New DTODisciplina(fkDisciplina, fkGrupoDisciplina, idTipoDisciplina)
                lResult.Add(dto)
            Next

            ' Extra subjects are filtered by enrolment only, not by class, and ids already
            ' collected from the matrix are excluded, so a subject never appears twice from both
            ' sources.
            Dim lDifDisciplinas As List(Of Integer) = (DB.Select(Disciplina.Columns.Pk_Disciplina).From(AdicaoCurriculoAluno.Schema) _
                                                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, AdicaoCurriculoAluno.Fk_DisciplinaColumn) _
                                                                    .Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula _
                                                                    ).And(AdicaoCurriculoAluno.Columns.Fk_Disciplina) _
                                                                        .NotIn((From x In lResult Select x.IdDisciplina).ToList())).ExecuteDataSet().Tables(0).Distinct()

            lDifDisciplinas.ForEach(Sub(x) lResult.Add(New DTODisciplina(x, 0, 0)))

            Return lResult

        End Function

#End Region

        ''' <summary>
        ''' Adapter overload: copies Pk_Disciplina, Fk_GrupoOpcaoDisciplinar and FK_TipoDisciplina
        ''' into DTODisciplina before delegating.
        ''' </summary>
        Public Shared Function DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of TalroZo.DALDTOs.DTODisciplina), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, lDisciplinasValidacao As List(Of DTODisciplina)) As List(Of AvaliacaoPauta)
            Dim lDisDTO As List(Of DTODisciplina)
            lDisDTO = (From ld In lDisciplinas Select New DTODisciplina(ld.Pk_Disciplina, ld.Fk_GrupoOpcaoDisciplinar, ld.FK_TipoDisciplina)).ToList
            Return DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma, lDisDTO, pksMatriculas, periodo, anoLetivo, lDisciplinasValidacao)
        End Function

        ''' <summary>
        ''' Adapter overload: uses IDTipo as the subject type.
        ''' </summary>
        Public Shared Function DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of TalroZo.DALDTOs.DTODisciplinasTurma), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, lDisciplinasValidacao As List(Of DTODisciplina)) As List(Of AvaliacaoPauta)
            Dim lDisDTO As List(Of DTODisciplina)
            lDisDTO = (From ld In lDisciplinas Select New DTODisciplina(ld.PK_Disciplina, ld.FK_GrupoOpcaoDisciplinar, ld.IDTipo)).ToList
            Return DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma, lDisDTO, pksMatriculas, periodo, anoLetivo, lDisciplinasValidacao)
        End Function

        ''' <summary>
        ''' Produces one AvaliacaoPauta per enrolment and subject, ordered by pksMatriculas and then
        ''' by lDisciplinas; for example, 3 enrolments and 4 subjects give 12 rows. Each id in
        ''' pksMatriculas must exist as a Matricula, because its student and level are read from the
        ''' loaded record.
        ''' </summary>
        Public Shared Function DaListaNotasEAlineasPorMatriculasEDisciplinas(pkTurma As Integer, lDisciplinas As List(Of DTODisciplina), pksMatriculas As List(Of Integer), periodo As Integer, anoLetivo As Integer, lDisciplinasValidacao As List(Of DTODisciplina)) As List(Of AvaliacaoPauta)
            Dim lAvalPauta As New List(Of AvaliacaoPauta)
            Dim matriculas As MatriculaCollection = New MatriculaCollection().Where(Matricula.Columns.Pk_Matricula, Comparison.In, pksMatriculas).Load()
            Dim api As New MilaLia.Avaliacoes.V3.API("", CType(2, MilaLia.Core.Shared.AppItem))
            ' The class and the period are each wrapped in a one-element string list, so only that
            ' single class and period are requested.
            Dim seccoes As IEnumerable(Of MilaLia.Avaliacoes.V3.Avaliacao) = api.ListarAvaliacoesDasTurmasEMomentos((From t In New String() {pkTurma.ToString} Select t).ToList, (From t In New String() {periodo.ToString} Select t).ToList, anoLetivo)
            ' A lookup returns an empty sequence for a missing key, so a student with no
            ' evaluations still gets rows, with empty grade fields.
            Dim lookupSeccoes As System.Linq.ILookup(Of String, MilaLia.Avaliacoes.V3.Avaliacao) = seccoes.ToLookup(Function(x) x.Aluno)
            Dim dicVerifValor As New Dictionary(Of String, Integer)
            Dim avalService As New TalroZo.EnsinoBasico.AvaliacaoService()
            For Each idMatricula As Integer In pksMatriculas
                Dim m As Matricula = matriculas.FirstOrDefault(Function(x) (x.Pk_Matricula = idMatricula))
                ' Evaluations with a blank Matricula belong to the student and apply to every
                ' enrolment of that student; the others must name this enrolment id.
                Dim objsAval As List(Of MilaLia.Avaliacoes.V3.Avaliacao) = lookupSeccoes.Item(m.Fk_Aluno.ToString).Where(Function(x) String.IsNullOrWhiteSpace(x.Matricula) OrElse x.Matricula = idMatricula.ToString).ToList
                For Each ld As DTODisciplina In lDisciplinas
                    ' The evaluation's Disciplina text is compared with this JSON exactly, so the
                    ' serialized id, group and type must all match what was stored.
                    Dim lDisciplinaZ As String = ld.ToJson
                    Dim item As New AvaliacaoPauta
                    With item
                        .Fk_Disciplina = ld.IdDisciplina
                        .Fk_GrupoOpcaoDisciplinar = ld.IdGrupo
                        .FK_TipoDisciplina = ld.IdTipo
                        .Fk_Matricula = idMatricula
                    End With
                    Dim objAval As MilaLia.Avaliacoes.V3.Avaliacao = objsAval.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString AndAlso x.Disciplina = lDisciplinaZ)
                    If m.AlunoComEnsinoArticulado Then
                        ' The fallback parses the stored JSON and compares only id and group,
                        ' ignoring type. It runs only when the pair appears exactly once in
                        ' lDisciplinasValidacao; for example, if subject 10 in group 3 appears
                        ' twice there, the count is 2, no fallback runs, and the grade stays
                        ' empty.
                        If objAval Is Nothing AndAlso lDisciplinasValidacao.CountW(Function(x) x.IdDisciplina = ld.IdDisciplina And x.IdGrupo = ld.IdGrupo) = 1 Then
                            objAval = objsAval.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.Avaliacao.ToString AndAlso x.Disciplina.FromJson(Of Semestres.DTODisciplina).IsEqual(ld.IdDisciplina, ld.IdGrupo))
                        End If
                    End If
                    If objAval IsNot Nothing Then
                        ' NotaInterna is filled from the evaluation's NotaFantasia field.
                        item.ValorNota = objAval.NotaValor
                        item.DescricaoNota = objAval.NotaDescricao
                        item.PostivaNota = objAval.NotaPositiva
                        item.NotaInterna = objAval.NotaFantasia
                    End If
                    Dim objAlinea As MilaLia.Avaliacoes.V3.Avaliacao = objsAval.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString AndAlso x.Disciplina = lDisciplinaZ)
                    ' The sub-grade is looked up by id and group only for students with
                    ' articulated teaching, when the exact match failed and the pair occurs
                    ' exactly once in the validation list.
                    If m.AlunoComEnsinoArticulado AndAlso objAlinea Is Nothing AndAlso lDisciplinasValidacao.CountW(Function(x) x.IdDisciplina = ld.IdDisciplina And x.IdGrupo = ld.IdGrupo) = 1 Then
                        objAlinea = objsAval.FirstOrDefault(Function(x) x.Actividade = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString AndAlso x.Disciplina.FromJson(Of Semestres.DTODisciplina).IsEqual(ld.IdDisciplina, ld.IdGrupo))
                    End If
                    ' The sub-grade's NotaValor holds the id of a TabelaAvaliacaoAlinea row. A
                    ' non-numeric value leaves Fk_Alinea at 0 and the alinea texts as Nothing,
                    ' while CInt rounds a numeric text such as "3.6" to 4.
                    If objAlinea IsNot Nothing AndAlso IsNumeric(objAlinea.NotaValor) Then
                        item.Fk_Alinea = CInt(objAlinea.NotaValor)
                        ' The row is built from the id for every matched sub-grade, once per
                        ' enrolment and subject.
                        Dim alinea As New TabelaAvaliacaoAlinea(item.Fk_Alinea)
                        item.DescricaoAlinea = alinea.Descricao
                        item.ValorAlinea = alinea.Valor
                    End If
                    ' The cache key joins value, description and level, for example "14::Bom::7",
                    ' so GetOrdemAvaliacao runs once per distinct combination within a call.
                    ' Nothing values join as empty text, so rows without a grade share one key per
                    ' level.
                    Dim vVerifVariavel As String = String.Join("::", item.ValorNota, item.DescricaoNota, m.Fk_Nivel)
                    If Not dicVerifValor.ContainsKey(vVerifVariavel) Then
                        dicVerifValor(vVerifVariavel) = avalService.GetOrdemAvaliacao(item.ValorNota, item.DescricaoNota, m.Fk_Nivel)
                    End If
                    item.OrdemNotas = dicVerifValor(vVerifVariavel)
                    lAvalPauta.Add(item)
                Next
            Next
            ' Rows are returned in insertion order, with no sorting by OrdemNotas.
            Return lAvalPauta
        End Function

    End Class


End Namespace
