Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>The enrolment's data the assessment scales depend on, with its student.</summary>
        Public Class DadosMatricula
            Public Property Pk_Matricula As Integer
            Public Property FK_Aluno As Integer
            Public Property NomeAluno As String = ""
            Public Property NumeroProcesso As Integer
            Public Property FK_Turma As Integer
            Public Property FK_Ano As Integer
            Public Property NEE As Boolean
            Public Property PIEF As Boolean
            Public Property CurriculoAlternativo As Boolean
            Public Property CEI As Boolean
        End Class

        ''' <summary>The enrolment row with its student (an empty record for an unknown enrolment).</summary>
        Public Function Get_DadosMatricula(pkMatricula As Integer) As DadosMatricula
            Dim m As New Matricula(pkMatricula)
            Dim res As New DadosMatricula With {.Pk_Matricula = pkMatricula}
            If m.IsNew Then Return res
            Dim aluno As New InovarDal.DALIDENT.IdentAluno(m.Fk_Aluno)
            res.FK_Aluno = m.Fk_Aluno
            res.NomeAluno = If(aluno.Nome, "")
            res.NumeroProcesso = aluno.NumeroProcesso
            res.FK_Turma = m.Fk_Turma
            res.FK_Ano = DaNivelDaMatricula(m)
            res.NEE = m.AlunoComNEE
            res.PIEF = m.AlunoPIEF
            res.CurriculoAlternativo = m.CurriculoAlternativo
            res.CEI = m.Cei
            Return res
        End Function

        ''' <summary>
        ''' The year of the enrolment (its level, Fk_Nivel; its class's year when it has none).
        ''' </summary>
        Public Function DaNivelDaMatriculaPonderandoAIdade(pkMatricula As Integer, anoLectivo As Integer) As Integer
            Return DaNivelDaMatricula(New Matricula(pkMatricula))
        End Function

        Private Shared Function DaNivelDaMatricula(m As Matricula) As Integer
            If m.IsNew Then Return 0
            If m.Fk_Nivel <> 0 Then Return m.Fk_Nivel
            Return New Turma(m.Fk_Turma).Fk_Ano
        End Function

        ''' <summary>"Transita" or "Não transita", as the enrolment's lines record the passing of the year.</summary>
        Public Function GetTextoTransita(pkMatricula As Integer, pkTurma As Integer) As String
            Return If(VerificaAlunoTransitouPelaMatricula(pkMatricula), "Transita", "Não transita")
        End Function

        ''' <summary>
        ''' The CEF courses the enrolments attend (courses of a CEF level or with a CEF training
        ''' area), as a sentence for the observations; "" when none.
        ''' </summary>
        Public Function Get_CursosCEFAluno(pksMatricula As IEnumerable(Of Integer)) As String
            If pksMatricula Is Nothing OrElse Not pksMatricula.Any() Then Return ""
            Dim niveisCEF = {GLOBAL_.NivelEnsino.CEF_1A, GLOBAL_.NivelEnsino.CEF_1B, GLOBAL_.NivelEnsino.CEF_2, GLOBAL_.NivelEnsino.CEF_3,
                             GLOBAL_.NivelEnsino.CEF_4, GLOBAL_.NivelEnsino.CEF_5, GLOBAL_.NivelEnsino.CEF_6, GLOBAL_.NivelEnsino.CEF_CFC,
                             GLOBAL_.NivelEnsino.CEF_Basico, GLOBAL_.NivelEnsino.CEF_Secundario, GLOBAL_.NivelEnsino.CEF_2Ciclo}.Select(Function(x) CInt(x)).ToList()
            Dim dt = DB.Select("DISTINCT " & Curso.NomeColumn.QualifiedName & " Nome", Curso.Fk_NivelEnsinoColumn.QualifiedName & " Fk_NivelEnsino",
                               Curso.Fk_CEFAreaFormacaoColumn.QualifiedName & " Fk_CEFAreaFormacao").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(LinhaMatricula.Columns.Fk_Matricula).In(pksMatricula.Distinct().ToList()).
                ExecuteDataSet().Tables(0)
            Dim cursos = dt.Rows.Cast(Of DataRow)().
                Where(Function(r) niveisCEF.Contains(r.Try("Fk_NivelEnsino", 0)) OrElse r.Try("Fk_CEFAreaFormacao", 0) > 0).
                Select(Function(r) r.Try("Nome", "").Trim()).Where(Function(x) x <> "").Distinct().ToList()
            If cursos.Count = 0 Then Return ""
            Return " Curso CEF: " & String.Join("; ", cursos) & "."
        End Function

        ''' <summary>
        ''' For each enrolment of the student in the school year, copies the data of whom its
        ''' guardian is onto the guardian, as the vocational service does: the father (Tipo 1) or
        ''' the mother (Tipo 2) from the student's filiation (their name kept when the guardian
        ''' ignores synchronisation), the student (Tipo 9, the student of age as own guardian)
        ''' from the student's identification, keeping the stored employment data.
        ''' </summary>
        Public Sub GravarDadosDaFiliacaoOuProprioParaEncEdc(pkAluno As Integer, anoLectivo As Integer, user As String, ip As String)
            Dim aluno As New InovarDal.DALIDENT.IdentAluno(pkAluno)
            If aluno.IsNew Then Return
            Dim matriculas = DB.Select(Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & " Fk_EncarregadoEducacao").
                From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_EncarregadoEducacao")
            For Each idEE In matriculas.Where(Function(x) x <> 0)
                Dim ee As New InovarDal.DALIDENT.EncarregadoEducacao(idEE)
                If ee.IsNew Then Continue For
                Select Case ee.Tipo
                    Case 1
                        If Not ee.IgnoraSincronizacao Then ee.Nome = aluno.Pai
                        ee.Residencia = aluno.MoradaPai
                        ee.Telemovel = aluno.Telemovel_Pai
                        ee.Email = aluno.Email_Pai
                        ee.Nif = aluno.NFiscalPAI
                        ee.DocIdent = aluno.DocIdent_Pai
                        ee.IdTipoDoc = aluno.IdTipoDocPai
                        ee.Fk_Nacionalidade = aluno.Id_Nacionalidade_Pai
                        ee.Fk_Naturalidade = aluno.Id_Naturalidade_Pai
                        ee.Fk_PaisEmissorDoc = aluno.Id_PaisEmissorDoc_Pai
                        ee.Fk_Profissao = aluno.Codigo_Prof_Pai
                        ee.Fk_SituacaoEmprego = aluno.Id_SituacaoEmp_Pai
                        ee.Sexo = aluno.SexoPai
                        If aluno.DataNascimento_PaiHasValue Then ee.DataNascimento = aluno.DataNascimento_Pai
                    Case 2
                        If Not ee.IgnoraSincronizacao Then ee.Nome = aluno.Mae
                        ee.Residencia = aluno.MoradaMae
                        ee.Telemovel = aluno.Telemovel_Mae
                        ee.Email = aluno.Email_Mae
                        ee.Nif = aluno.NFiscalMAE
                        ee.DocIdent = aluno.DocIdent_Mae
                        ee.IdTipoDoc = aluno.IdTipoDocMae
                        ee.Fk_Nacionalidade = aluno.Id_Nacionalidade_Mae
                        ee.Fk_Naturalidade = aluno.Id_Naturalidade_Mae
                        ee.Fk_PaisEmissorDoc = aluno.Id_PaisEmissorDoc_Mae
                        ee.Fk_Profissao = aluno.Codigo_Prof_Mae
                        ee.Fk_SituacaoEmprego = aluno.Id_SituacaoEmp_Mae
                        ee.Sexo = aluno.SexoMae
                        If aluno.DataNascimento_MaeHasValue Then ee.DataNascimento = aluno.DataNascimento_Mae
                    Case 9
                        ee.Nome = aluno.Nome
                        ee.Residencia = aluno.Residencia
                        ee.Fk_CodigoPostal = aluno.Id_Codigo_Postal
                        ee.Fk_Freguesia = aluno.Id_Freguesia_Residencia
                        ee.Telefone = aluno.TELEFONE1
                        ee.Telemovel = aluno.Telemovel
                        ee.Fax = aluno.Fax
                        ee.Email = aluno.Email
                        ee.EmailInstitucional = aluno.EmailInstitucional
                        ee.Nif = aluno.NFiscal
                        ee.DocIdent = aluno.OutroDocIdent
                        ee.IdTipoDoc = aluno.Id_TipoDocIdent
                        ee.Fk_Nacionalidade = aluno.Id_Nacionalidade
                        ee.Fk_Naturalidade = aluno.Id_Naturalidade
                        ee.Fk_PaisEmissorDoc = aluno.Id_PaisEmissorDoc
                        ee.Sexo = aluno.Sexo
                        If aluno.NascimentoHasValue Then ee.DataNascimento = aluno.Nascimento
                    Case Else
                        Continue For
                End Select
                ee.Save(UtilService.BuildBy(user, ip, 50))
            Next
        End Sub

        ''' <summary>
        ''' Moves the student from the old class to the new one: the old enrolment (and its lines)
        ''' takes the situation 7 (moved to another class) dated today, unless
        ''' manterMatriculaOrigem; a new enrolment in the new class copies the old one's guardian
        ''' and flags, takes the class's year and the next order number, and gets one line per
        ''' shift of the class (as the class migrations insert them), TransitaAno as transitaAno.
        ''' Returns the new enrolment's id (0 when the student has no enrolment in the old class).
        ''' </summary>
        Public Function MoverMatriculaAlunoEntreTurmas(pkAluno As Integer, pkTurmaNova As Integer, transitaAno As Boolean, manterMatriculaOrigem As Boolean,
                                                       pkTurmaAntiga As Integer, user As String, ip As String) As Integer
            Dim pkMatriculaAntiga = DaIDMatriculaAluno(pkAluno, pkTurmaAntiga)
            If pkMatriculaAntiga = 0 Then Return 0
            Dim antiga As New Matricula(pkMatriculaAntiga)
            Dim turmaNova As New Turma(pkTurmaNova)
            If turmaNova.IsNew Then Return 0
            Dim bd = UtilService.BuildBy(user, ip, 50)

            If Not manterMatriculaOrigem Then
                antiga.Fk_SituacaoDaMatricula = SituacaoMatricula.MudouTurma
                antiga.DataSituacaoDaMatricula = Today
                antiga.Save(bd)
                Dim linhasAntigas = New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, pkMatriculaAntiga).Load()
                For Each lm As LinhaMatricula In linhasAntigas
                    lm.Fk_SituacaoMatricula = SituacaoMatricula.MudouTurma
                    lm.DataSituacao = Today
                Next
                linhasAntigas.BatchSave(bd)
            End If

            Dim numeroOrdem = DB.Select(Matricula.Columns.NumeroOrdemTurma).From(Matricula.Schema).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurmaNova).ExecuteDataSet().Tables(0).
                Rows.Cast(Of DataRow)().Select(Function(r) r.Try(Matricula.Columns.NumeroOrdemTurma, 0)).DefaultIfEmpty(0).Max() + 1

            Dim nova As New Matricula With {
                .Fk_Aluno = pkAluno,
                .Fk_Turma = pkTurmaNova,
                .Fk_Nivel = turmaNova.Fk_Ano,
                .Fk_EncarregadoEducacao = antiga.Fk_EncarregadoEducacao,
                .Fk_SituacaoDaMatricula = SituacaoMatricula.Matriculado,
                .DataMatricula = Today,
                .NumeroOrdemTurma = numeroOrdem,
                .AlunoComNEE = antiga.AlunoComNEE,
                .AlunoPIEF = antiga.AlunoPIEF,
                .Cei = antiga.Cei,
                .CurriculoAlternativo = antiga.CurriculoAlternativo,
                .EscalaoAse = antiga.EscalaoAse,
                .EscalaoAbonoFamilia = antiga.EscalaoAbonoFamilia,
                .UsaTransporte = antiga.UsaTransporte}
            nova.Save(bd)

            Using dtOfertasTurno As DataTable = DB.Select("DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno").
                    From(OfertaCurricular.Schema).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurmaNova).
                    ExecuteDataSet().Tables(0)
                Dim linhas As New LinhaMatriculaCollection
                For Each r As DataRow In dtOfertasTurno.Rows
                    linhas.Add(New LinhaMatricula With {.Fk_Matricula = nova.Pk_Matricula, .Fk_OfertaTurno = r.Try("Pk_OfertaTurno", 0),
                                                        .Fk_SituacaoMatricula = SituacaoMatricula.Matriculado, .TransitaAno = transitaAno})
                Next
                linhas.BatchSave(bd)
            End Using
            Return nova.Pk_Matricula
        End Function


        ''' <summary>
        ''' The enrolment's averbamento at the period (the final one is the third): its averbamento
        ''' alinea (value and description) when it has one, else its transition in words
        ''' (TransitaExtenso, else GetTextoTransita), with the enrolment's situation date when set;
        ''' Nothing for an unknown enrolment or a period before the third.
        ''' </summary>
        Public Function ListarAverbamentoDoAluno(pkMatricula As Integer, periodo As Integer) As Tuple(Of String, String, DateTime?)
            Dim m As New Matricula(pkMatricula)
            If m.IsNew OrElse periodo < 3 Then Return Nothing
            Dim data As DateTime? = If(m.DataSituacaoDaMatriculaHasValue, m.DataSituacaoDaMatricula, CType(Nothing, DateTime?))
            If m.Fk_AlineaAverbamentoHasValue AndAlso m.Fk_AlineaAverbamento <> 0 Then
                Dim alinea As New TabelaAvaliacaoAlinea(m.Fk_AlineaAverbamento)
                If Not alinea.IsNew Then Return Tuple.Create(If(alinea.Valor, ""), If(alinea.Descricao, ""), data)
            End If
            If Not String.IsNullOrWhiteSpace(m.TransitaExtenso) Then Return Tuple.Create("", m.TransitaExtenso.Trim(), data)
            Return Tuple.Create("", GetTextoTransita(pkMatricula, m.Fk_Turma), data)
        End Function

    End Class
End Namespace
