' Builds the sorted list of candidatura DTOs for one school and school year. It reads the
' candidatura rows once and fills in each one with student, class, school, school-year and escalão
' data. Lookup dictionaries are loaded in bulk before the row loop, so each row is resolved by key
' instead of by query. Students are fetched in batches of ids, and class and enrolment data are
' loaded only for the systems the caller marks as in use. Each row's enrolment-source flags decide
' which class dictionary supplies school, class name and year, with a per-row lookup by id as a
' fallback when neither flag is set.
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Utils
Imports MilaLia.Utilizadores.Roles


Imports InovarDal

Namespace SASE
Partial Public Class CandidaturasService


    Private servicoUtil As TalroZo.GLOBAL_.UtilService

    Private Property IDTurmaProf As Integer

    ''' <summary>
    ''' When EscolaUsaInovarAlunos or EscolaUsaInovarProfissional is False, the matching
    ''' dictionaries stay empty. Rows flagged for that source then end with school id 0 and year 0,
    ''' because each flagged branch resets the year before looking anything up. NomeEscolaSede is
    ''' used only when the agrupamento sede name is blank.
    ''' </summary>
    Public Function DaListaCandidaturasAnoLectivo_Continente(IDEscola As Integer, AnoLectivo As Integer, EscolaUsaInovarAlunos As Boolean, EscolaUsaInovarProfissional As Boolean, NomeEscolaSede As String) As List(Of TalroZo.DALDTOsSASE.DTOCandidatura)

        Dim resControl As New List(Of TalroZo.DALDTOsSASE.DTOCandidatura)

        Dim ServicoEscolas As New TalroZo.GLOBAL_.EscolaService

        ' These sede values are used only by the per-row fallback further down, for rows that
        ' carry neither enrolment flag.
        Dim IDEscolaSede As Integer = ServicoEscolas.DaIDEscolaAgrupamentoSede(IDEscola)
        Dim NomeEscolaAgrupamentoSede As String = ServicoEscolas.DaNomeEscolaAgrupamentoSede(IDEscola)

        Dim dsCandidaturas As DataSet = DALSASE.DB.Select().From(DALSASE.Candidatura.Schema).
                       Where(DALSASE.Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).
                       And(DALSASE.Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                       ExecuteDataSet

        ' Maps each agrupamento school id to its name by selecting DISTINCT id/name pairs. Inovar
        ' Alunos classes take their school name only from this map, and professional classes use
        ' it as a second choice.
        Dim DicMapEscolas As Dictionary(Of Integer, String) = DALSASE.DB.Select("DISTINCT " & DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                                                                                     DALIDENT.EscolasAgrupamento.Columns.NomeEscola).
                From(DALIDENT.EscolasAgrupamento.Schema).
                ExecuteDataSet.Tables(0).ToDictionary(Of Integer, String)(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, DALIDENT.EscolasAgrupamento.Columns.NomeEscola)


        ' For professional classes, a name found here takes priority over DicMapEscolas.
        Dim DicoMapEscolasProfissional As Dictionary(Of Integer, String) = ServicoEscolas.EscolasPeloIdTurmaProfissional

        Dim anosEscolaresDaEscola As DALIDENT.NomeAnoEscolarCollection =
            New DALIDENT.NomeAnoEscolarCollection().Load()

        ' Keyed by primary key so that a row's year id resolves in one lookup; an id not found
        ' leaves NomeAnoEscolar, IdNivelEnsino and NomeAbreviadoTurma empty or 0.
        Dim dicAnosEscolares As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = anosEscolaresDaEscola.ToDictionary(Of DALIDENT.NomeAnoEscolar)("Pk_NomeAnoEscolar")

        Dim CollEscaloesSASE As DALSASE.EscaloCollection = New DALSASE.EscaloCollection().Load
        Dim dicEscaloesSASE As Dictionary(Of Integer, DALSASE.Escalo) = CollEscaloesSASE.ToDictionary(Of DALSASE.Escalo)("Pk_Escalao")

        '1- Processar Alunos
        Dim DistinctIDAlunos As List(Of Integer) = dsCandidaturas.Tables(0).Distinct(Of Integer)("Fk_Aluno")
        ' Splits student ids into lists under keys -1, -2, …, so each list becomes a separate IN
        ' query below and no query carries more than 2099 ids.
        Dim DiDistinctIDAlunos As New Dictionary(Of Integer, List(Of Integer))

        If DistinctIDAlunos.Count < 2099 Then
            DiDistinctIDAlunos.Add(-1, DistinctIDAlunos)
        Else
            Dim contador As Integer = 1
            Dim ChaveActual As Integer = -1
            DiDistinctIDAlunos.Add(ChaveActual, New List(Of Integer))

            ' With 5000 ids the counter starts at 1, and the first list takes 2098 ids before the
            ' counter reaches 2099. The next id opens key -2 and resets the counter, so that list
            ' fills to 2099. The remaining 803 go under key -3.
            For Each idaluno In DistinctIDAlunos

                If contador < 2099 Then
                    contador += 1
                    DiDistinctIDAlunos(ChaveActual).Add(idaluno)
                Else
                    contador = 1
                    ChaveActual -= 1
                    DiDistinctIDAlunos.Add(ChaveActual, New List(Of Integer) From {idaluno})
                End If

            Next

        End If

        Dim CollAlunos As New Dictionary(Of Integer, DALIDENT.IdentAluno)
        For Each chave In DiDistinctIDAlunos.Keys

            Dim CollPorAluno As DALIDENT.IdentAlunoCollection = DALIDENT.DB.Select.
                From(DALIDENT.IdentAluno.Schema).
                Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(DiDistinctIDAlunos(chave)).
                ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()

            ' All batches are merged into one map by Pk_IdentAluno, which the row loop uses both
            ' to drop rows and to read name, process number, NIF, birth date and residence.
            CollAlunos.Merge(CollPorAluno.ToDictionary(Of DALIDENT.IdentAluno)("Pk_IdentAluno"), False)

        Next

        ' The same distinct class ids feed both the Inovar Alunos and the professional class
        ' queries; each system keeps only its own matches.
        Dim DsITurmasIds As List(Of Integer) = dsCandidaturas.Tables(0).Distinct(Of Integer)("Fk_Turma")

        '2- Processar Turmas
        Dim dicITurmasInovarAlunos As Dictionary(Of Integer, DALENSINOBASICO.Turma) = New Dictionary(Of Integer, DALENSINOBASICO.Turma)
        Dim diMatriculas As Dictionary(Of Integer, DALENSINOBASICO.Matricula) = New Dictionary(Of Integer, DALENSINOBASICO.Matricula)

        If EscolaUsaInovarAlunos Then
            Dim collUsaInovarAlunos As DALENSINOBASICO.TurmaCollection = DALENSINOBASICO.DB.Select(). _
                From(DALENSINOBASICO.Turma.Schema). _
                Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(DsITurmasIds). _
                ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)

            dicITurmasInovarAlunos = collUsaInovarAlunos.ToDictionary(Of DALENSINOBASICO.Turma)("Pk_Turma")

            ' The join with Turma limits enrolments to the requested school year and to the
            ' candidaturas' classes. They are keyed by Pk_Matricula to match each row's
            ' FK_Matricula.
            Dim collMatric As DALENSINOBASICO.MatriculaCollection = DALENSINOBASICO.DB.Select(). _
                From(DALENSINOBASICO.Matricula.Schema). _
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                And(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(DsITurmasIds). _
                ExecuteAsCollection(Of DALENSINOBASICO.MatriculaCollection)

            diMatriculas = collMatric.ToDictionary(Of DALENSINOBASICO.Matricula)("Pk_Matricula")
        End If


        Dim dicITurmasInovarProfissional As Dictionary(Of Integer, BriteRix.DAL.Turma) = New Dictionary(Of Integer, BriteRix.DAL.Turma)
        If EscolaUsaInovarProfissional Then

            Dim collUsaInovarProfissional As BriteRix.DAL.TurmaCollection = BriteRix.DAL.DB.Select(). _
            From(BriteRix.DAL.Turma.Schema). _
            Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(DsITurmasIds). _
            ExecuteAsCollection(Of BriteRix.DAL.TurmaCollection)

            dicITurmasInovarProfissional = collUsaInovarProfissional.ToDictionary(Of BriteRix.DAL.Turma)("Pk_Turma")
        End If

        For Each Linha As DataRow In dsCandidaturas.Tables(0).Rows

            Dim IdEscolaCandidatura As Integer = 0
            Dim NomeEscola As String = ""
            Dim NomeAnoEscolar As String = ""
            Dim IdNivelEnsino As Integer = 0
            Dim NomeTurma As String = ""
            Dim EscalaoAbreviado As String = "<S/D>"
            Dim NomeAbreviadoTurma As String = ""
            ' Starts from the row's stored year; either enrolment flag below replaces it.
            Dim IdNomeAnoEscolar As Integer = DataRows.Try(Linha, "FK_Ano", 0)

            Dim NIF As String = ""


            Dim IdAluno As Integer = DataRows.Try(Linha, "FK_Aluno", 0)
            Dim IdTurma As Integer = DataRows.Try(Linha, "FK_Turma", 0)
            Dim IdMatricula As Integer = DataRows.Try(Linha, "FK_Matricula", 0)
            Dim idEscalao As Integer = DataRows.Try(Linha, "FK_Escalao", 0)

            ' A candidatura whose student was not found is left out of the result entirely.
            If Not CollAlunos.ContainsKey(IdAluno) Then
                Continue For
            End If

            Dim bNaoAtribuirAse As Boolean = DataRows.Try(Of Boolean)(Linha, "NaoAtribuirAse", False)

            Dim iEscAbonoFamilia As Integer = DataRows.Try(Linha, "EscAbonoFamilia", 0)

            Dim bByMatriculaIA As Boolean = DataRows.Try(Of Boolean)(Linha, "MatriculaInovarAlunos", False)
            Dim bByMatriculaIP As Boolean = DataRows.Try(Of Boolean)(Linha, "MatriculaInovarProfissional", False)
            Dim bByMatriculaEFA As Boolean = DataRows.Try(Of Boolean)(Linha, "MatriculaInovarEFA", False)
            NomeTurma = DataRows.Try(Of String)(Linha, "NomeTurma", "")

            ' For Inovar Alunos enrolments the year comes only from the enrolment: Fk_AnoNaTurma
            ' first, then Fk_Nivel if that left it at 0. The school is set only when the class's
            ' school is in DicMapEscolas, so an unmapped school leaves id 0 and an empty name.
            If bByMatriculaIA Then

                IdNomeAnoEscolar = 0

                If dicITurmasInovarAlunos.ContainsKey(IdTurma) Then
                    Dim T As DALENSINOBASICO.Turma = dicITurmasInovarAlunos(IdTurma)

                    If DicMapEscolas.ContainsKey(T.Fk_Escola) Then
                        IdEscolaCandidatura = T.Fk_Escola
                        NomeEscola = DicMapEscolas(T.Fk_Escola)
                    End If

                    NomeTurma = T.Designacao

                End If

                If diMatriculas.ContainsKey(IdMatricula) Then
                    Dim M As DALENSINOBASICO.Matricula = diMatriculas(IdMatricula)

                    If (M.Fk_AnoNaTurmaHasValue) Then
                        IdNomeAnoEscolar = M.Fk_AnoNaTurma
                    End If

                    If IdNomeAnoEscolar = 0 AndAlso M.Fk_NivelHasValue Then
                        IdNomeAnoEscolar = M.Fk_Nivel
                    End If

                End If

            End If

            ' This branch runs after the Inovar Alunos one, so a row with both flags set gets its
            ' year, school and class name from the professional class. The year is reset to 0 even
            ' if the class is not found.
            If bByMatriculaIP Then

                IdNomeAnoEscolar = 0

                If dicITurmasInovarProfissional.ContainsKey(IdTurma) Then
                    Dim T As BriteRix.DAL.Turma = dicITurmasInovarProfissional(IdTurma)
                    IdNomeAnoEscolar = T.Fk_Ano

                    IdEscolaCandidatura = T.Fk_EscolaAgrupamento
                    Dim nomeSede = If(DicMapEscolas.ContainsKey(IdEscolaCandidatura), DicMapEscolas(IdEscolaCandidatura), "")
                    ' Name order: the professional school map, then the general school map, then
                    ' an empty string.
                    NomeEscola = If(DicoMapEscolasProfissional.ContainsKey(IdEscolaCandidatura), DicoMapEscolasProfissional(IdEscolaCandidatura), nomeSede)

                    NomeTurma = T.Designacao
                End If

            End If

            If dicAnosEscolares.ContainsKey(IdNomeAnoEscolar) Then
                Dim A As DALIDENT.NomeAnoEscolar = dicAnosEscolares(IdNomeAnoEscolar)
                IdNivelEnsino = A.Fk_NivelEnsino
                ' The listed levels show the full designation as year name, and any other level
                ' shows the short class name. NomeAbreviadoTurma is always the short form.
                Select Case IdNivelEnsino

                    Case DALCore.Enumerados_ENSINOBASICO.NiveisEnsino.PreEscolar,
                             DALCore.Enumerados_ENSINOBASICO.NiveisEnsino.Basico_3Ciclos,
                             DALCore.Enumerados_ENSINOBASICO.NiveisEnsino.Secundario,
                              DALCore.Enumerados_ENSINOBASICO.NiveisEnsino.SecundarioProfissional,
                             DALCore.Enumerados_ENSINOBASICO.NiveisEnsino.CursoEFA
                        NomeAnoEscolar = A.Designacao
                    Case Else
                        NomeAnoEscolar = A.NomeAbreviadoParaTurma
                End Select
                NomeAbreviadoTurma = A.NomeAbreviadoParaTurma
            End If

            ' "<S/D>" remains when the escalão id is unknown or the loaded entity reports IsNew.
            If dicEscaloesSASE.ContainsKey(idEscalao) Then
                Dim E As DALSASE.Escalo = dicEscaloesSASE(idEscalao)
                If Not E.IsNew Then
                    EscalaoAbreviado = E.Abreviatura
                End If
            End If

            Dim Aluno = CollAlunos(IdAluno)

            If (Aluno.NFiscalHasValue) Then
                NIF = CStr(Aluno.NFiscal)
            End If

            ' 1900-01-01 stands in when the student has no birth date; only the date part is
            ' passed on.
            Dim dataNascimento As Date = New DateTime(1900, 1, 1)
            If (Aluno.NascimentoHasValue) Then
                dataNascimento = Aluno.Nascimento
            End If

            ' Fallback for rows with no enrolment flag and no school resolved yet, needing
            ' positive class and enrolment ids. It loads both records by id per row, and when both
            ' exist the school becomes the agrupamento sede, not the class's own school. If the
            ' sede name is blank after Trim, the caller's NomeEscolaSede is used.
            If Not bByMatriculaIA AndAlso Not bByMatriculaIP AndAlso IdEscolaCandidatura = 0 AndAlso IdTurma > 0 AndAlso IdMatricula > 0 Then
                Dim matr As New InovarRecorrenteDAL.DAL.Matricula(IdMatricula)
                If Not matr.IsNew Then
                    Dim turm As New InovarRecorrenteDAL.DAL.Turma(IdTurma)
                    If Not turm.IsNew Then
                        IdEscolaCandidatura = IDEscolaSede
                        NomeEscola = If(Trim(NomeEscolaAgrupamentoSede) = "", NomeEscolaSede, NomeEscolaAgrupamentoSede)
                    End If
                End If
            End If

            ' IdNomeAnoEscolar is passed twice, as the year of the origin enrolment and as the
            ' year of the destination class.
            Dim DTOcandidatura As New DALDTOsSASE.DTOCandidatura(
              DataRows.Try(Linha, "PK_Candidatura", 0), 'PID
              IdMatricula,
              IdAluno,
              Aluno.NumeroProcesso,
              Aluno.Nome,
              IdEscolaCandidatura,
              NomeEscola,
              IdNomeAnoEscolar, 'IDNAEsolar na Matrícula de origem (IA ou IP)
              NomeAnoEscolar,
              IdTurma,
              IdNomeAnoEscolar, 'IDNAEscolar na Turma de destino
              NomeTurma,
              IdNivelEnsino,
              DataRows.Try(Of Boolean)(Linha, "Repetente", False),
              idEscalao,
              EscalaoAbreviado,
              DataRows.Try(Of Boolean)(Linha, "MudouEscalaoManual", False),
              DataRows.Try(Of Double)(Linha, "ValorCapitacao", 0),
              DataRows.Try(Linha, "NumeroElementosAgregado", 0),
              DataRows.Try(Of Boolean)(Linha, "FichaIncompleta", False),
              DataRows.Try(Of Boolean)(Linha, "ALunoNEE", False),
              DataRows.Try(Of Boolean)(Linha, "EmprestimoLivros", False),
              DataRows.Try(Of Boolean)(Linha, "SemLivros", False),
              DataRows.Try(Of Boolean)(Linha, "Institucionalizado", False),
              DataRows.Try(Of Boolean)(Linha, "RSI", False),
              DataRows.Try(Of Boolean)(Linha, "TemIrmaos", False),
              DataRows.Try(Of String)(Linha, "Observacoes", ""),
              DataRows.Try(Linha, "AnoLectivo", 0),
              bNaoAtribuirAse,
              iEscAbonoFamilia,
              NIF,
              bByMatriculaIA,
              bByMatriculaIP,
              bByMatriculaEFA,
              dataNascimento.Date)

            ' Set after construction; it holds the short form even when NomeAnoEscolar holds the
            ' full designation.
            DTOcandidatura.NomeAbreviadoTurma = NomeAbreviadoTurma

            DTOcandidatura.Residencia = Aluno.Residencia
            DTOcandidatura.IdCodigoPostal = Aluno.Id_Codigo_Postal


            resControl.Add(DTOcandidatura)

        Next


        ' Order is set by ComparadorDTOListasCandidaturas.
        resControl.Sort(New DALDTOsSASE.ComparadorDTOListasCandidaturas)
        Return resControl

    End Function

End Class

End Namespace
