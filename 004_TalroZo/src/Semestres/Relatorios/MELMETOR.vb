' Builds one student's assessment report table for a given class, enrolment and period, using
' either a secondary path or one of two basic-education paths. Each path fetches the student's
' disciplines, the grade and alinea summaries, optional evaluation parameters and the attendance
' figures. It then walks the disciplines in order and adds rows to a DataTable that always has the
' same thirteen columns. A discipline yields one row per parameter that has a grade, or a single
' summary row when it has none or parameters are off. After the loop, an "Alinea" column is added
' and only the first row receives the de-duplicated alinea legends, joined with "; ".
Imports System
Imports System.Collections.Generic
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace Semestres.Relatorios
  ''' <summary>
  ''' Holds no fields, so each call builds its lists and table from scratch and calls do not affect
  ''' one another.
  ''' </summary>
  Public Class MELMETOR

    ''' <summary>
    ''' isSecundario takes precedence, so comNotasInternas is only consulted for basic education;
    ''' for example, isSecundario True with comNotasInternas True still goes to Listar_Secundario.
    ''' </summary>
    Public Function Listar(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, periodo As OrganizacaoPeriodo, usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean, comNotasInternas As Boolean, comAlineas As Boolean, dataFimPeriodo As Date) As DataTable
      If isSecundario Then
        Return Listar_Secundario(pkTurma, pkMatricula, periodo, usaSumarios, comParametros, todasAsDisciplinas, comAlineas, dataFimPeriodo)
      Else
        If (comNotasInternas) Then
          Return Listar_Basico_ComNotasInternas(pkTurma, pkMatricula, periodo, usaSumarios, comParametros, todasAsDisciplinas, comAlineas, dataFimPeriodo)
        Else
          Return Listar_Basico(pkTurma, pkMatricula, periodo, usaSumarios, comParametros, todasAsDisciplinas, comAlineas, dataFimPeriodo)
        End If
      End If
    End Function

    Public Function Listar_Secundario(pkTurma As Integer, pkMatricula As Integer, periodo As OrganizacaoPeriodo, usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean, comAlineas As Boolean, dataFimPeriodo As Date) As DataTable
      ' Cut-off date for the transfer check below: a line transferred on or before this date gets
      ' "EF" or "RF" instead of its grade.
      Dim dataTimeMaxSituacao As Date = MomentosAvaliacaoHelper.GetMaxDataSituacaoEF(periodo, AppItem.Secundario, pkTurma)
      Dim alineas = New List(Of String)
      Dim FaltasService As New FaltasServiceNovoLayout
      Dim MatriculasService As New MatriculasNovoLayoutService
      Dim TurmaService As New TurmaServiceNovoLayout
      Dim UtilService As New GLOBAL_.UtilService
      Dim dt As New DataTable
      ' The dt.Rows.Add calls below pass values by position, so adding, removing or reordering a
      ' column here means updating every Rows.Add in this method.
      dt.Columns.Add("Disciplina", GetType(String))
      dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
      dt.Columns.Add("Dominio", GetType(String))
      dt.Columns.Add("Parametro", GetType(String))
      dt.Columns.Add("Classificacao", GetType(String))
      dt.Columns.Add("SinteseDescritiva", GetType(String))

      dt.Columns.Add("A_Previstas", GetType(Integer))
      dt.Columns.Add("A_Dadas", GetType(Integer))
      dt.Columns.Add("A_Assistidas", GetType(Integer))
      dt.Columns.Add("F_Justificadas", GetType(Integer))
      dt.Columns.Add("F_InJustificadas", GetType(Integer))
      dt.Columns.Add("F_Total", GetType(Integer))
      dt.Columns.Add("Class_Dominio", GetType(String))
      dt.AcceptChanges()

      Dim mat As New Matricula(pkMatricula)
      ' Turma supplies AnoLectivo for the controller and Fk_Ano for the year-based fallback grade.
      Dim Turma As New Turma(mat.Fk_Turma)

      'Buscar o cod orac de todas disciplinas para ir aos PDAS Buscar as faltas
      Dim disciplinas = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
      ' Holds one summary per discipline for this student and period; its PK_LinhaMatriculaNota is
      ' the key for both the parameter lookup and the matricula-line lookup further down.
      Dim notasalineas = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, mat.Fk_Aluno, disciplinas, periodo, True)

      Dim listaIdNotas As List(Of Integer) = notasalineas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()

      Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing

      ' listaParametros stays Nothing when comParametros is False, and it is only read inside the
      ' later comParametros block, so both checks must stay in step.
      If (comParametros) Then
        listaParametros = (New EnsinoSecundario.ProfessorService).DaListaParametrosParaRelatoriosSecundario(listaIdNotas, periodo.Id)
      End If

      ' All matricula lines of this enrolment are loaded once, before the loop, so the
      ' per-discipline annulment and transfer checks search memory instead of querying again.
      Dim lm_ = (New LinhaMatriculaCollection).Where(LinhaMatricula.Columns.Fk_Matricula, mat.Pk_Matricula).Load.GetList
      Dim cSistema As New FaltasENotasMTController(pkMatricula, Turma.AnoLectivo, pkTurma)
      Dim faltasratings = (New PDAService()).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, False)

      For Each disc In disciplinas
        Dim PK_Disciplina As Integer = disc.IdDisciplina
        Dim PK_GrupoOpcao As Integer = disc.IdGrupo
        Dim PK_LinhaMatricula As Integer
        Dim disciplinaline = New Disciplina(PK_Disciplina)

        Dim faltasrating = faltasratings.Find(Function(x) x.PK_Matricula = pkMatricula And
                        x.PK_Disciplina = PK_Disciplina And
                        x.PK_GrupoOpcaoDisciplinar = PK_GrupoOpcao)
        'se não existir nada na vista nr_faltas_matricula, então deve-se iniciar o FaltasRatings (DTOPDAFaltasAluno) vazio
        If faltasrating Is Nothing Then faltasrating = New DTOPDAFaltasAluno '' necessário para quando não tem registo nas faltas mas tem notas na linha matricula

        ' Matches on the discipline id only, so a discipline that appears under two option groups
        ' uses the first summary found for both; the basic path also matches the group.
        Dim sintese = notasalineas.Find(Function(x) x.PK_Disciplina = PK_Disciplina)

        Dim avaliacao As String = ""

        If comAlineas Then
          ' The shown text prefers Valor and falls back to Descricao only when Valor is "--"; for
          ' example, Valor "14" gives "14", and Valor "--" with Descricao "X" gives "X".
          avaliacao = If(sintese.Valor = "--", sintese.Descricao, sintese.Valor)

          ' A non-numeric, non-blank Valor is itself an alinea code, so its legend "Valor »
          ' Descricao" is collected. Only otherwise is a linked FK_Alinea looked up and its code
          ' appended, so "12" with alinea "b" becomes "12 b".
          If Not IsNumeric(sintese.Valor) AndAlso Trim(sintese.Valor) <> "" Then
            alineas.Add(sintese.Valor & " » " & sintese.Descricao)
          ElseIf sintese.FK_Alinea <> 0 Then
            Dim hashAvaliacao = EnsinoBasico.UtilService.HashAvaliacaoAlineas(New List(Of Integer) From {sintese.FK_Alinea})
            If hashAvaliacao.Any Then
              avaliacao &= " " & hashAvaliacao.First.Value.Valor
              alineas.Add(hashAvaliacao.First.Value.Valor & " » " & hashAvaliacao.First.Value.Descricao)
            End If
          End If
        Else
          avaliacao = If(sintese.Valor = "--", sintese.Descricao, sintese.Valor)

          ' When the summary gives nothing and the class year is 14, 15 or 16, the grade is taken
          ' from the controller's discipline notes for the period's classic term, if that note
          ' exists.
          If (String.IsNullOrEmpty(avaliacao) OrElse (avaliacao = "--")) AndAlso Lists.IsIn(Turma.Fk_Ano, 14, 15, 16) Then
            Dim disc_ = cSistema.GetDadosDisciplina(PK_Disciplina, PK_GrupoOpcao, disc.IdTipo)
            If (disc_.Notas.HasNota(periodo.PeriodoClassico)) Then
              avaliacao = disc_.Notas.GetNota(periodo.PeriodoClassico)
            End If
          End If

          If Not IsNumeric(sintese.Valor) AndAlso Trim(sintese.Valor) <> "" Then
            alineas.Add(sintese.Valor & " » " & sintese.Descricao)
          End If
        End If

        Dim exists As Boolean = False
        Dim F_Justificada As Integer = faltasrating.FaltasJustificadas
        Dim F_InJustificada As Integer = faltasrating.FaltasInjustificadasEDisciplinares
        Dim F_Total As Integer = faltasrating.FaltasTotais
        Dim A_Previstas As Integer = faltasrating.AulasPrevistas
        Dim A_Dadas As Integer = faltasrating.AulasDadas
        Dim A_Assistidas As Integer = faltasrating.AulasAssistidas

        ' Resolves the matricula line behind this discipline's grade, so that the line's situation
        ' and situation date can override the assessment.
        PK_LinhaMatricula = (New LinhaMatriculaNota(sintese.PK_LinhaMatriculaNota)).Fk_LinhaMatricula

        'caso a lm esteja anulada durante o periodo a seguir
        'dataFimPeriodo

        Dim lm = lm_.Find(Function(x) x.Pk_LinhaMatricula = PK_LinhaMatricula)

        ' An annulled line shows "AM" only when it was annulled on or before dataFimPeriodo; a
        ' later annulment leaves this period's grade in place.
        If lm IsNot Nothing Then
          If lm.Fk_SituacaoMatricula = SituacaoMatricula.Anulada Then
            If lm.DataSituacao <= dataFimPeriodo Then avaliacao = "AM"
          End If
        End If

        ' Runs after the annulment check, and a line has a single situation, so at most one of the
        ' two applies. On or before the cut-off the text becomes "EF", and it becomes "RF" when
        ' the configuration row with Fk_Escola 1 has VerificaRF set and the computed age is under
        ' 18.
        If lm IsNot Nothing AndAlso lm.Fk_SituacaoMatricula = SituacaoMatricula.TransferidoParaOPrivado Then
          If lm.DataSituacao <= dataTimeMaxSituacao Then
            avaliacao = "EF"
            Dim configuracao As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
            If configuracao.VerificaRF Then
              Dim identAluno As New InovarDal.DALIDENT.IdentAluno(mat.Fk_Aluno)
              ' Age is calculated against lm.DataSituacao rather than the current date.
              Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(identAluno.Nascimento, lm.DataSituacao)
              If idade < 18 Then avaliacao = "RF"
            End If
          End If
        End If

        ' The overrides above have already run at this point, so parameter rows carry the same
        ' "AM", "EF" or "RF" that the summary row would.
        If comParametros Then
          ' Parameters with neither Nota nor NotaArea are skipped; each remaining one becomes its
          ' own row that repeats the discipline, assessment, synthesis and attendance figures.
          For Each par In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = sintese.PK_LinhaMatriculaNota)
            If par.Nota = "" AndAlso par.NotaArea = "" Then
              Continue For
            Else
              ' The "Sem Domínio" placeholder area is blanked in any letter case, so the Dominio
              ' column stays empty for it.
              If (Not String.IsNullOrWhiteSpace(par.Area)) AndAlso (String.Equals(par.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase)) Then par.Area = ""
              dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), par.Area, par.Parametro, par.Nota, sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, par.NotaArea)
              exists = True
            End If
          Next
          ' When at least one parameter row was written, the summary row is skipped. Otherwise,
          ' for example when every parameter is blank, the discipline still gets one summary row.
          If exists Then
            Continue For
          End If
        End If
        dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), "", "", "", sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, "")
      Next

      dt.AcceptChanges()

      ' An empty result is returned before the "Alinea" column exists, so callers must handle a
      ' table without that column.
      If dt.Rows.Count = 0 Then
        Return dt
      End If

      dt.Columns.Add("Alinea", GetType(String))

      dt.AcceptChanges()

      Dim firstRow As DataRow = dt.Rows(0)
      ' The legend goes on the first row only, and the other rows leave Alinea as DBNull. Distinct
      ' drops repeats, so ["A » x", "A » x", "B » y"] gives "A » x; B » y".
      firstRow("Alinea") = String.Join("; ", alineas.Distinct)

      dt.AcceptChanges()

      Return dt
    End Function

    ''' <summary>
    ''' Uses the same columns and row rules as the secondary builder. The differences: summaries are
    ''' matched by discipline and option group, there is no year-based fallback grade, and annulment
    ''' comes from the enrolment itself rather than from each matricula line.
    ''' </summary>
    Public Function Listar_Basico(pkTurma As Integer, pkMatricula As Integer, periodo As OrganizacaoPeriodo, usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean, comAlineas As Boolean, dataFimPeriodo As Date) As DataTable
      Dim alineas = New List(Of String)
      Dim FaltasService As New FaltasServiceNovoLayout
      Dim MatriculasService As New MatriculasNovoLayoutService
      Dim TurmaService As New TurmaServiceNovoLayout
      Dim UtilService As New GLOBAL_.UtilService
      Dim dt As New DataTable
      dt.Columns.Add("Disciplina", GetType(String))
      dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
      dt.Columns.Add("Dominio", GetType(String))
      dt.Columns.Add("Parametro", GetType(String))
      dt.Columns.Add("Classificacao", GetType(String))
      dt.Columns.Add("SinteseDescritiva", GetType(String))

      dt.Columns.Add("A_Previstas", GetType(Integer))
      dt.Columns.Add("A_Dadas", GetType(Integer))
      dt.Columns.Add("A_Assistidas", GetType(Integer))
      dt.Columns.Add("F_Justificadas", GetType(Integer))
      dt.Columns.Add("F_InJustificadas", GetType(Integer))
      dt.Columns.Add("F_Total", GetType(Integer))
      dt.Columns.Add("Class_Dominio", GetType(String))
      dt.AcceptChanges()

      Dim mat As New Matricula(pkMatricula)

      'Buscar o cod orac de todas disciplinas para ir aos PDAS Buscar as faltas
      Dim disciplinas = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
      Dim notasalineas = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, mat.Fk_Aluno, disciplinas, periodo, True)

      Dim listaIdNotas As List(Of Integer) = notasalineas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()
      Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing

      If (comParametros) Then
        ' Parameters come from MatriculasService here, not from the secondary ProfessorService.
        listaParametros = MatriculasService.DaListaParametrosParaRelatorios(listaIdNotas, periodo.Id)
      End If
      Dim faltasratings = (New PDAService()).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, False)

      For Each disc In disciplinas
        Dim PK_Disciplina As Integer = disc.IdDisciplina
        Dim PK_GrupoOpcao As Integer = disc.IdGrupo
        Dim disciplinaline = New Disciplina(PK_Disciplina)

        Dim faltasrating = faltasratings.Find(Function(x) x.PK_Matricula = pkMatricula And
                        x.PK_Disciplina = PK_Disciplina And
                        x.PK_GrupoOpcaoDisciplinar = PK_GrupoOpcao)
        'se não existir nada na vista nr_faltas_matricula, então deve-se iniciar o FaltasRatings (DTOPDAFaltasAluno) vazio
        If faltasrating Is Nothing Then faltasrating = New DTOPDAFaltasAluno '' necessário para quando não tem registo nas faltas mas tem notas na linha matricula

        ' Matching on the option group as well keeps two groups of the same discipline apart.
        Dim sintese = notasalineas.Find(Function(x) x.PK_Disciplina = PK_Disciplina And x.PK_GrupoOpcaoDisciplinar = PK_GrupoOpcao)

        Dim avaliacao As String = ""

        If comAlineas Then
          avaliacao = If(sintese.Valor = "--", sintese.Descricao, sintese.Valor)

          If Not IsNumeric(sintese.Valor) AndAlso Trim(sintese.Valor) <> "" Then
            alineas.Add(sintese.Valor & " » " & sintese.Descricao)
          End If

          ' Unlike the secondary path, this lookup runs even after a non-numeric Valor was
          ' collected. The alinea code is appended only when it differs from Valor, so "B" with
          ' alinea "B" stays "B", while "3" with alinea "b" becomes "3 b".
          If sintese.FK_Alinea <> 0 Then
            Dim hashAvaliacao = EnsinoBasico.UtilService.HashAvaliacaoAlineas(New List(Of Integer) From {sintese.FK_Alinea})
            If hashAvaliacao.Any AndAlso hashAvaliacao.First.Value.Valor <> sintese.Valor Then
              avaliacao &= " " & hashAvaliacao.First.Value.Valor
              alineas.Add(hashAvaliacao.First.Value.Valor & " » " & hashAvaliacao.First.Value.Descricao)
            End If
          End If
        Else
          avaliacao = If(sintese.Valor = "--", sintese.Descricao, sintese.Valor)

          If Not IsNumeric(sintese.Valor) AndAlso Trim(sintese.Valor) <> "" Then
            alineas.Add(sintese.Valor & " » " & sintese.Descricao)
          End If
        End If

        Dim exists As Boolean = False
        Dim F_Justificada As Integer = faltasrating.FaltasJustificadas
        Dim F_InJustificada As Integer = faltasrating.FaltasInjustificadasEDisciplinares
        Dim F_Total As Integer = faltasrating.FaltasTotais
        Dim A_Previstas As Integer = faltasrating.AulasPrevistas
        Dim A_Dadas As Integer = faltasrating.AulasDadas
        Dim A_Assistidas As Integer = faltasrating.AulasAssistidas

        If comParametros Then
          For Each par In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = sintese.PK_LinhaMatriculaNota)
            If par.Nota = "" AndAlso par.NotaArea = "" Then
              Continue For
            Else
              If (Not String.IsNullOrWhiteSpace(par.Area)) AndAlso (String.Equals(par.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase)) Then par.Area = ""
              dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), par.Area, par.Parametro, par.Nota, sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, par.NotaArea)
              exists = True
            End If
          Next
          If exists Then
            Continue For
          End If
        End If

        ' Situation code 2 with a date on or before dataFimPeriodo turns the assessment into "AM".
        ' This runs after the parameter loop, so it only reaches disciplines that end in the
        ' summary row; disciplines that wrote parameter rows keep their earlier value.
        If mat.Fk_SituacaoDaMatricula = 2 AndAlso mat.DataSituacaoDaMatricula <= dataFimPeriodo Then avaliacao = "AM"
        dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), "", "", "", sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, "")
      Next

      dt.AcceptChanges()

      If dt.Rows.Count = 0 Then
        Return dt
      End If

      dt.Columns.Add("Alinea", GetType(String))

      dt.AcceptChanges()

      Dim firstRow As DataRow = dt.Rows(0)
      firstRow("Alinea") = String.Join("; ", alineas.Distinct)

      dt.AcceptChanges()

      Return dt
    End Function

    ''' <summary>
    ''' Same flow as Listar_Basico, but the shown grade starts from the internal NotaFantasia
    ''' instead of Valor and Descricao; parameter handling and the situation override are unchanged.
    ''' </summary>
    Public Function Listar_Basico_ComNotasInternas(pkTurma As Integer, pkMatricula As Integer, periodo As OrganizacaoPeriodo, usaSumarios As Boolean, comParametros As Boolean, todasAsDisciplinas As Boolean, comAlineas As Boolean, dataFimPeriodo As Date) As DataTable
      Dim alineas = New List(Of String)
      Dim FaltasService As New FaltasServiceNovoLayout
      Dim MatriculasService As New MatriculasNovoLayoutService
      Dim TurmaService As New TurmaServiceNovoLayout
      Dim UtilService As New GLOBAL_.UtilService
      Dim dt As New DataTable
      dt.Columns.Add("Disciplina", GetType(String))
      dt.Columns.Add("Avaliacao_Qualitativa", GetType(String))
      dt.Columns.Add("Dominio", GetType(String))
      dt.Columns.Add("Parametro", GetType(String))
      dt.Columns.Add("Classificacao", GetType(String))
      dt.Columns.Add("SinteseDescritiva", GetType(String))

      dt.Columns.Add("A_Previstas", GetType(Integer))
      dt.Columns.Add("A_Dadas", GetType(Integer))
      dt.Columns.Add("A_Assistidas", GetType(Integer))
      dt.Columns.Add("F_Justificadas", GetType(Integer))
      dt.Columns.Add("F_InJustificadas", GetType(Integer))
      dt.Columns.Add("F_Total", GetType(Integer))
      dt.Columns.Add("Class_Dominio", GetType(String))
      dt.AcceptChanges()

      Dim mat As New Matricula(pkMatricula)

      'Buscar o cod orac de todas disciplinas para ir aos PDAS Buscar as faltas
      Dim disciplinas = ImpressoesService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)
      Dim notasalineas = ImpressaoAvaliacoesHelper.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkTurma, pkMatricula, mat.Fk_Aluno, disciplinas, periodo, True)

      Dim listaIdNotas As List(Of Integer) = notasalineas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList()
      Dim listaParametros As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = Nothing

      If (comParametros) Then
        listaParametros = MatriculasService.DaListaParametrosParaRelatorios(listaIdNotas, periodo.Id)
      End If
      Dim faltasratings = (New PDAService()).DaPDAsEFaltasMatricula_Comum(pkMatricula, pkTurma, periodo, True, True, False)

      For Each disc In disciplinas
        Dim PK_Disciplina As Integer = disc.IdDisciplina
        Dim PK_GrupoOpcao As Integer = disc.IdGrupo
        Dim disciplinaline = New Disciplina(PK_Disciplina)

        Dim faltasrating = faltasratings.Find(Function(x) x.PK_Matricula = pkMatricula And
                        x.PK_Disciplina = PK_Disciplina And
                        x.PK_GrupoOpcaoDisciplinar = PK_GrupoOpcao)
        'se não existir nada na vista nr_faltas_matricula, então deve-se iniciar o FaltasRatings (DTOPDAFaltasAluno) vazio
        If faltasrating Is Nothing Then faltasrating = New DTOPDAFaltasAluno '' necessário para quando não tem registo nas faltas mas tem notas na linha matricula

        ' As in the secondary path, matching is on the discipline id only.
        Dim sintese = notasalineas.Find(Function(x) x.PK_Disciplina = PK_Disciplina)

        Dim exists As Boolean = False
        ' NotaFantasia is the base text; the alinea rules below only append to it or fill it in
        ' when it is blank.
        Dim avaliacao As String = sintese.NotaFantasia

        If comAlineas Then
          If sintese.FK_Alinea <> 0 Then
            Dim hashAvaliacao = EnsinoBasico.UtilService.HashAvaliacaoAlineas(New List(Of Integer) From {sintese.FK_Alinea})
            If hashAvaliacao.Any Then
              ' A space is added only when a grade is already there, so "4" with alinea "c" gives
              ' "4 c", while an empty grade gives just "c".
              If Not String.IsNullOrWhiteSpace(avaliacao) Then avaliacao &= " "
              avaliacao &= hashAvaliacao.First.Value.Valor
              alineas.Add(hashAvaliacao.First.Value.Valor & " » " & hashAvaliacao.First.Value.Descricao)
            End If
          End If
        Else
          ' Without the alineas option, Valor is used only as a fallback when there is no internal
          ' grade and an alinea is linked; its legend is still collected.
          If (String.IsNullOrWhiteSpace(avaliacao) AndAlso sintese.FK_Alinea <> 0) Then
            avaliacao = sintese.Valor
            alineas.Add(sintese.Valor & " » " & sintese.Descricao)
          End If
        End If

        Dim F_Justificada As Integer = faltasrating.FaltasJustificadas
        Dim F_InJustificada As Integer = faltasrating.FaltasInjustificadasEDisciplinares
        Dim F_Total As Integer = faltasrating.FaltasTotais
        Dim A_Previstas As Integer = faltasrating.AulasPrevistas
        Dim A_Dadas As Integer = faltasrating.AulasDadas
        Dim A_Assistidas As Integer = faltasrating.AulasAssistidas

        If comParametros Then
          For Each par In listaParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = sintese.PK_LinhaMatriculaNota)
            If par.Nota = "" AndAlso par.NotaArea = "" Then
              Continue For
            Else
              If (Not String.IsNullOrWhiteSpace(par.Area)) AndAlso (String.Equals(par.Area, "Sem Domínio", StringComparison.OrdinalIgnoreCase)) Then par.Area = ""
              dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), par.Area, par.Parametro, par.Nota, sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, par.NotaArea)
              exists = True
            End If
          Next
          If exists Then
            Continue For
          End If
        End If

        ' Same enrolment-level override as in Listar_Basico; it only affects disciplines that
        ' reach the summary row.
        If mat.Fk_SituacaoDaMatricula = 2 AndAlso mat.DataSituacaoDaMatricula <= dataFimPeriodo Then avaliacao = "AM"
        dt.Rows.Add(disciplinaline.NomeExtenso, avaliacao.FillEmpty("--"), "", "", "", sintese.Sintese, A_Previstas, A_Dadas, A_Assistidas, F_Justificada, F_InJustificada, F_Total, "")
      Next

      dt.AcceptChanges()

      If dt.Rows.Count = 0 Then
        Return dt
      End If

      dt.Columns.Add("Alinea", GetType(String))

      dt.AcceptChanges()

      Dim firstRow As DataRow = dt.Rows(0)
      firstRow("Alinea") = String.Join("; ", alineas.Distinct)

      dt.AcceptChanges()

      Return dt
    End Function

  End Class
End Namespace
