' Builds lists of candidaturas for one school and school year, and sorts each list with
' ComparadorDTOListasCandidaturas. Both methods first map each turma that has candidaturas to a
' short level code and level id, stored as "code#id" in a dictionary. They then read every
' candidatura row and resolve its school, class name, year label, escalão abbreviation and student
' data before adding a DTOCandidatura. The first method loads turmas, years, escalões and students
' one row at a time, and keeps only rows whose resolved school matches a filter school or is
' unresolved. The second restricts the rows to incomplete forms and preloads all lookups into
' dictionaries before its loop. Nothing is kept between calls, so each call rebuilds its lookups
' from scratch.
Imports System.Xml.Serialization
Imports MilaLia.Classes.Modulo_SASE
Imports MilaLia.Classes
Imports TalroZo.DALDTOsSASE
Imports InovarDal.DALSASE
Imports MilaLia.Enumerados
Imports MilaLia.Enumerados.SASE
Imports TalroZo.DALDTOsIdentificacao
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Enumerados.Identificacao
Imports InovarDal.DALPROFISSIONAIS
Imports InovarDal.DALSEGSOCIAL
Imports MilaLia.Enumerados.Identificacao.Matriculas
Imports MembershipRolesProfiles
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace SASE
Partial Public Class CandidaturasService

    ''' <summary>
    ''' Returns the candidaturas of IDEscola for AnoLectivo whose turma resolves to the grouping
    ''' school IDEscolaFiltro or to no school at all. Each turma, year, escalão and student is
    ''' loaded separately for every row. An empty list comes back when the school has no
    ''' candidaturas that year.
    ''' </summary>
    Public Function DaListaCandidaturasAnoLectivoFiltroEscola(IDEscola As Integer, IDEscolaFiltro As Integer, AnoLectivo As Integer) As List(Of DTOCandidatura)

        Dim LC As New List(Of DTOCandidatura)
        '--------------------------------------------------------------------------------------------------------------------
        '---------------------CASE DE ESCOLAS NÂO AGRUPADAS--------------------------------------------------------------           
        Dim dicTurmas As New Dictionary(Of Integer, String) '--> a key é a turma a  estring vai conter o sigla do nível ensino/curso para luego na string separar por # entre o nível de ensino e o id do nível de ensino

        ' Both services are created once and reused for every row of both passes.
        Dim EscService As New GLOBAL_.EscolaService
        Dim TBService As New EnsinoBasico.TurmaService
        ' The Where fixes the school and the year, so grouping by turma, school and year yields
        ' one row per distinct non-zero turma, and dicTurmas.Add below never meets a duplicate
        ' key. The turma column is aliased IDTurma, which is the name the loop reads.
        Dim CandidaturasDaEscolaPeloNivelEnsino = InovarDal.DALSASE.DB.Select(New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Candidatura.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)).From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Candidatura.Columns.Fk_Turma).IsNotEqualTo(0).ExecuteDataSet()

        For Each dtrw As DataRow In CandidaturasDaEscolaPeloNivelEnsino.Tables(0).Rows

            Dim NivelEnsino = ""
            ' The eight level checks run in this order and the first match wins. A turma that
            ' matches none gets no entry and later falls back to the year's own designation.
            If True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeI) = True Then
                NivelEnsino = "OP-I"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaSocioEducativo) = True Then
                NivelEnsino = "P-CIDSE"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional) = True Then
                NivelEnsino = "P-CIDDOV"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaPreProfissionalizacao) = True Then
                NivelEnsino = "P-CIDPP"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaOcupacional) = True Then
                NivelEnsino = "P-CIDOCUP"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeII) = True Then
                NivelEnsino = "OP-II"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeIII) = True Then
                NivelEnsino = "OP-III"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeProfissionalizante) = True Then
                NivelEnsino = "OP-PROF"
            End If

            ' The level id is fetched only for turmas that matched one of the codes.
            If NivelEnsino <> "" Then
                Dim IDNivelENsinoPelaTurma = TBService.DaIDNivelEnsinoPelaTurma(dtrw("IDTurma"))

                ' The value packs the code and the level id. For example, turma 57 with level id
                ' 12 under OportunidadeII is stored as "OP-II#12" and split on "#" when the rows
                ' are read.
                dicTurmas.Add(dtrw("IDTurma"), NivelEnsino & "#" & IDNivelENsinoPelaTurma) ' ---> nas turmas dos preescolares o codigos vai ser dif de vazio no caso dos pré escolares.
            End If

        Next
        '---------------------------FIM-CASE DE ESCOLAS NÂO AGRUPADAS--------------------------------------------------------------

        Dim CandidaturasDaEscola = InovarDal.DALSASE.DB.Select().From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet()
        ' The second pass covers every candidatura of the school and year, including those with no
        ' turma, which the grouped query left out.
        For Each drw As DataRow In CandidaturasDaEscola.Tables(0).Rows


            Dim IDEscolaAgrup As Integer = 0
            Dim NomeEscola = ""
            Dim NomeTurma = ""
            Dim NomeAno = ""
            Dim EscalaoS As String = "<S/D>"
            Dim IDNivelEnsino As Integer = 0

            ' A null column gives 0, which sends the row to the stored NomeTurma column.
            Dim IDTurma = DataRows.Try(drw, "FK_Turma", 0)


            If IDTurma <> 0 Then
                ' The enrolment flags choose which data layer owns the turma: the basic-education
                ' table for MatriculaInovarAlunos and the BriteRix table for
                ' MatriculaInovarProfissional. With neither flag set, the school and the class
                ' name stay empty and IDEscolaAgrup stays 0.
                If DataRows.Try(Of Boolean)(drw, "MatriculaInovarAlunos", False) Then
                    Dim Turma As New InovarDal.DALENSINOBASICO.Turma(IDTurma)
                    If Turma.IsNew = False Then
                        IDEscolaAgrup = Turma.Fk_Escola
                        NomeEscola = EscService.DaNomeEscolaPelaTurma(Turma.Pk_Turma)
                    End If
                    ' Designacao is read even when the turma was not found, so only the school
                    ' fields depend on IsNew.
                    NomeTurma = Turma.Designacao
                ElseIf DataRows.Try(Of Boolean)(drw, "MatriculaInovarProfissional", False) Then
                    Dim Turma As New BriteRix.DAL.Turma(IDTurma)
                    If Turma.IsNew = False Then
                        IDEscolaAgrup = Turma.Fk_EscolaAgrupamento
                        NomeEscola = EscService.GetNomeEscolaPeloPK(IDEscolaAgrup)
                    End If
                    NomeTurma = Turma.Designacao
                End If
            Else
                ' Without a turma, the class name comes from the candidatura's own NomeTurma
                ' column.
                NomeTurma = drw("NomeTurma")
            End If

            ' An unknown FK_Ano leaves NomeAno empty and IDNivelEnsino at 0.
            Dim Ano As New NomeAnoEscolar(CInt(drw("FK_Ano")))
            If Ano.IsNew = False Then
                ' Only rows with both a turma and a matrícula can take the level code. For
                ' example, a row with turma 57 but FK_Matricula 0 shows the year designation even
                ' though dicTurmas holds "OP-II#12" for 57.
                If CInt(drw("FK_Turma")) <> 0 And CInt(drw("FK_Matricula")) <> 0 Then
                    If dicTurmas.ContainsKey(drw("FK_Turma")) = True Then
                        Dim Valores As String() = Split(dicTurmas(drw("FK_Turma")), "#")
                        NomeAno = Valores(0)
                        ' The id part of the stored text is converted to Integer on assignment, so
                        ' "12" becomes 12.
                        IDNivelEnsino = Valores(1)
                    Else
                        NomeAno = Ano.Designacao
                    End If
                Else
                    NomeAno = Ano.Designacao
                End If

            End If

            ' Rows whose school could not be resolved are kept whatever the filter is. For
            ' example, with IDEscolaFiltro 5, a row resolved to school 3 is dropped, a row
            ' resolved to 5 is kept and a row with IDEscolaAgrup 0 is kept.
            If IDEscolaAgrup = 0 Or IDEscolaAgrup = IDEscolaFiltro Then

                ' The label stays "<S/D>" when the escalão row is missing.
                Dim Escalao As New Escalo(CInt(drw("FK_Escalao")))
                If Escalao.IsNew = False Then
                    EscalaoS = Escalao.Abreviatura
                End If

                'Inicio carregamento campos novos
                Dim aluno = (New IdentAluno(CInt(drw("FK_Aluno"))))

                Dim NFiscal = ""
                ' The DTO receives 1 January 1900 when the student has no birth date, and NFiscal
                ' likewise stays empty when there is no fiscal number.
                Dim DataNascimento As New DateTime(1900, 1, 1)
                If aluno.NFiscalHasValue = True Then
                    NFiscal = aluno.NFiscal
                End If
                If aluno.NascimentoHasValue = True Then
                    DataNascimento = aluno.Nascimento.Date
                End If

                Dim NaoAtribuirAse As Boolean = False
                Dim EscAbonoFamilia As Integer = 0
                ' MatriculaInovar defaults to True when the column is null, while the other flags
                ' default to False.
                Dim MatriculaInovar As Boolean = True
                Dim MatriculaInovarProfissional As Boolean = False
                Dim MatriculaInovarEfa As Boolean = False
                If Not drw("NaoAtribuirAse") Is DBNull.Value Then
                    NaoAtribuirAse = drw("NaoAtribuirAse")
                End If
                If Not drw("EscAbonoFamilia") Is DBNull.Value Then
                    EscAbonoFamilia = drw("EscAbonoFamilia")
                End If
                If Not drw("MatriculaInovarAlunos") Is DBNull.Value Then
                    MatriculaInovar = drw("MatriculaInovarAlunos")
                End If
                If Not drw("MatriculaInovarProfissional") Is DBNull.Value Then
                    MatriculaInovarProfissional = drw("MatriculaInovarProfissional")
                End If
                If Not drw("MatriculaInovarEFA") Is DBNull.Value Then
                    MatriculaInovarEfa = drw("MatriculaInovarEFA")
                End If

                ' FK_Ano is passed in two argument positions. The DTO is built from the row's keys
                ' and flags plus the resolved school, year label, class name, level id and escalão
                ' label.
                LC.Add(New DTOCandidatura(drw("PK_Candidatura"), drw("FK_Matricula"), drw("FK_Aluno"), aluno.NumeroProcesso, aluno.Nome, IDEscolaAgrup, NomeEscola, DataRows.Try(drw, "FK_Ano", 0), NomeAno, DataRows.Try(drw, "FK_Turma", 0), DataRows.Try(drw, "FK_Ano", 0), NomeTurma,
                                                 IDNivelEnsino, DataRows.Try(Of Boolean)(drw, "Repetente", False), DataRows.Try(drw, "FK_Escalao", 0), EscalaoS, DataRows.Try(Of Boolean)(drw, "MudouEscalaoManual", False), DataRows.Try(Of Double)(drw, "ValorCapitacao", 0),
                                                 DataRows.Try(drw, "NumeroElementosAgregado", 0), DataRows.Try(Of Boolean)(drw, "FichaIncompleta", False), DataRows.Try(Of Boolean)(drw, "ALunoNEE", False), DataRows.Try(Of Boolean)(drw, "EmprestimoLivros", False),
                                                 DataRows.Try(Of Boolean)(drw, "SemLivros", False), DataRows.Try(Of Boolean)(drw, "Institucionalizado", False), DataRows.Try(Of Boolean)(drw, "RSI", False), DataRows.Try(Of Boolean)(drw, "TemIrmaos", False),
                                                 DataRows.Try(Of String)(drw, "Observacoes", ""), DataRows.Try(drw, "AnoLectivo", 0), NaoAtribuirAse, EscAbonoFamilia, NFiscal, MatriculaInovar, MatriculaInovarProfissional, MatriculaInovarEfa, DataNascimento.Date))
            End If
        Next


        LC.Sort(New ComparadorDTOListasCandidaturas) ' -- ordena a lista consoante o code de comparação
        Return LC
    End Function

    ''' <summary>
    ''' Returns only the candidaturas of IDEscola for AnoLectivo that are flagged FichaIncompleta,
    ''' with no school filter. All lookups are preloaded into dictionaries, so the row loop runs no
    ''' query per row. A row whose student is not among the loaded students is skipped.
    ''' </summary>
    Public Function DaListaCandidaturasAnoLectivo_FichasIncompletas(IDEscola As Integer, AnoLectivo As Integer) As List(Of DTOCandidatura)

        Dim LC As New List(Of DTOCandidatura)
        '--------------------------------------------------------------------------------------------------------------------
        '---------------------CASE DE ESCOLAS NÂO AGRUPADAS--------------------------------------------------------------           
        Dim dicTurmas As New Dictionary(Of Integer, String) '--> a key é a turma a  estring vai conter o sigla do nível ensino/curso para luego na string separar por # entre o nível de ensino e o id do nível de ensino

        Dim EscService As New GLOBAL_.EscolaService
        Dim TBService As New EnsinoBasico.TurmaService
        ' Builds the same per-turma level mapping as the filtered list, and the grouping again
        ' keeps each turma to one row so that Add cannot collide.
        Dim CandidaturasDaEscolaPeloNivelEnsino = InovarDal.DALSASE.DB.Select(New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Candidatura.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)).From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Candidatura.Columns.Fk_Turma).IsNotEqualTo(0).ExecuteDataSet()

        For Each dtrw As DataRow In CandidaturasDaEscolaPeloNivelEnsino.Tables(0).Rows

            Dim NivelEnsino = ""
            If True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeI) = True Then
                NivelEnsino = "OP-I"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaSocioEducativo) = True Then
                NivelEnsino = "P-CIDSE"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional) = True Then
                NivelEnsino = "P-CIDDOV"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaPreProfissionalizacao) = True Then
                NivelEnsino = "P-CIDPP"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.CidadaniaOcupacional) = True Then
                NivelEnsino = "P-CIDOCUP"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeII) = True Then
                NivelEnsino = "OP-II"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeIII) = True Then
                NivelEnsino = "OP-III"
            ElseIf True = True And TBService.VerificaTurmaDoNivelEnsino(dtrw("IDTurma"), GLOBAL_.NivelEnsino.OportunidadeProfissionalizante) = True Then
                NivelEnsino = "OP-PROF"
            End If

            If NivelEnsino <> "" Then
                Dim IDNivelENsinoPelaTurma = TBService.DaIDNivelEnsinoPelaTurma(dtrw("IDTurma"))

                dicTurmas.Add(dtrw("IDTurma"), NivelEnsino & "#" & IDNivelENsinoPelaTurma)
            End If

        Next
        '---------------------------FIM-CASE DE ESCOLAS NÂO AGRUPADAS--------------------------------------------------------------

        Dim CandidaturasDaEscola = InovarDal.DALSASE.DB.Select().From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Candidatura.Columns.FichaIncompleta).IsEqualTo(1).ExecuteDataSet()

        ' The distinct student ids of the incomplete rows feed a single In query, and the result
        ' is keyed by Pk_IdentAluno so it can be looked up by FK_Aluno.
        Dim ID_Alunos = DataTables.Distinct(Of Integer)(CandidaturasDaEscola.Tables(0), "Fk_Aluno")
        Dim Alunos = InovarDal.DALIDENT.DB.Select().From(IdentAluno.Schema) _
            .Where(IdentAluno.Columns.Pk_IdentAluno).In(ID_Alunos) _
            .ExecuteAsCollection(Of IdentAlunoCollection)() _
            .ToDictionary("Pk_IdentAluno")


        ' Only the basic-education Turma table is queried here, so a turma id held in another
        ' table is not found and its row uses the stored NomeTurma instead.
        Dim ID_Turmas = DataTables.Distinct(Of Integer)(CandidaturasDaEscola.Tables(0), "Fk_Turma")
        Dim Turmas = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.Turma.Schema) _
            .Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ID_Turmas) _
            .ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.TurmaCollection)() _
            .ToDictionary("Pk_Turma")

        ' EscolasCol is looked up by turma id and gives each turma's grouping school id and school
        ' name for the year.
        Dim EscolasCol = EscService.EscolasPeloIdTurma(AnoLectivo)


        ' All year names, and below them all escalões, are loaded in full and keyed by primary
        ' key.
        Dim col = New NomeAnoEscolarCollection().Load()
        Dim AnosDic = col.ToDictionary("Pk_NomeAnoEscolar")

        Dim qEscalao = New EscaloCollection().Load()
        Dim dicEscalao = qEscalao.ToDictionary("Pk_Escalao")

        For Each drw As DataRow In CandidaturasDaEscola.Tables(0).Rows

            Dim IDEscolaAgrup As Integer = 0
            Dim NomeEscola = ""
            Dim NomeTurma = ""
            Dim NomeAno = ""
            Dim EscalaoS As String = "<S/D>"
            Dim IDNivelEnsino As Integer = 0

            ' A FK_Turma of 0, or one not loaded above, takes the Else branch. A found turma
            ' without an EscolasCol entry keeps IDEscolaAgrup at 0 and an empty school name.
            If Turmas.ContainsKey(DataRows.Try(drw, "FK_Turma", 0)) Then
                Dim Turma = Turmas(DataRows.Try(drw, "FK_Turma", 0))
                If EscolasCol.ContainsKey(DataRows.Try(drw, "FK_Turma", 0)) Then
                    IDEscolaAgrup = EscolasCol(DataRows.Try(drw, "FK_Turma", 0)).Pk_EscolaAgrupamento
                    NomeEscola = EscolasCol(DataRows.Try(drw, "FK_Turma", 0)).NomeEscola
                End If
                NomeTurma = Turma.Designacao
            Else
                NomeTurma = drw("NomeTurma")
            End If

            ' The year follows the same rule as in the filtered list, but it comes from the
            ' preloaded dictionary instead of a load per row.
            If AnosDic.ContainsKey(drw("FK_Ano")) Then
                Dim Ano As NomeAnoEscolar = AnosDic(drw("FK_Ano"))
                If DataRows.Try(drw, "FK_Turma", 0) <> 0 And CInt(drw("FK_Matricula")) <> 0 Then
                    If dicTurmas.ContainsKey(DataRows.Try(drw, "FK_Turma", 0)) = True Then
                        Dim Valores As String() = Split(dicTurmas(DataRows.Try(drw, "FK_Turma", 0)), "#")
                        NomeAno = Valores(0)
                        IDNivelEnsino = Valores(1)
                    Else
                        NomeAno = Ano.Designacao
                    End If
                Else
                    NomeAno = Ano.Designacao
                End If
            End If

            ' A missing escalão leaves "<S/D>", because a key that was not loaded is skipped
            ' before IsNew is read.
            If dicEscalao.ContainsKey(drw("FK_Escalao")) Then
                Dim Escalao = dicEscalao(drw("FK_Escalao"))
                If Escalao.IsNew = False Then
                    EscalaoS = Escalao.Abreviatura
                End If
            End If

            ' Rows whose FK_Aluno was not returned by the student query are left out of the
            ' result.
            If Alunos.ContainsKey(drw("FK_Aluno")) Then
                Dim aluno = Alunos(drw("FK_Aluno"))

                Dim NFiscal = ""
                Dim DataNascimento As New DateTime(1900, 1, 1)
                If aluno.NFiscalHasValue = True Then
                    NFiscal = aluno.NFiscal
                End If
                If aluno.NascimentoHasValue = True Then
                    ' The time of day is kept here and is dropped with .Date when the DTO is
                    ' built.
                    DataNascimento = aluno.Nascimento
                End If

                Dim NaoAtribuirAse As Boolean = False
                Dim EscAbonoFamilia As Integer = 0
                ' Null enrolment flags default as in the filtered list: True for MatriculaInovar
                ' and False for the others.
                Dim MatriculaInovar As Boolean = True
                Dim MatriculaInovarProfissional As Boolean = False
                Dim MatriculaInovarEfa As Boolean = False
                If Not drw("NaoAtribuirAse") Is DBNull.Value Then
                    NaoAtribuirAse = drw("NaoAtribuirAse")
                End If
                If Not drw("EscAbonoFamilia") Is DBNull.Value Then
                    EscAbonoFamilia = drw("EscAbonoFamilia")
                End If
                If Not drw("MatriculaInovarAlunos") Is DBNull.Value Then
                    MatriculaInovar = drw("MatriculaInovarAlunos")
                End If
                If Not drw("MatriculaInovarProfissional") Is DBNull.Value Then
                    MatriculaInovarProfissional = drw("MatriculaInovarProfissional")
                End If
                If Not drw("MatriculaInovarEFA") Is DBNull.Value Then
                    MatriculaInovarEfa = drw("MatriculaInovarEFA")
                End If

                ' Columns read through DataRows.Try fall back to 0, False or "" when null, as in
                ' the filtered list.
                LC.Add(New DTOCandidatura(drw("PK_Candidatura"), drw("FK_Matricula"), drw("FK_Aluno"), aluno.NumeroProcesso, aluno.Nome, IDEscolaAgrup, NomeEscola, DataRows.Try(drw, "FK_Ano", 0), NomeAno, DataRows.Try(drw, "FK_Turma", 0), DataRows.Try(drw, "FK_Ano", 0), NomeTurma,
                                               IDNivelEnsino, DataRows.Try(Of Boolean)(drw, "Repetente", False), DataRows.Try(drw, "FK_Escalao", 0), EscalaoS, DataRows.Try(Of Boolean)(drw, "MudouEscalaoManual", False), DataRows.Try(Of Double)(drw, "ValorCapitacao", 0),
                                               DataRows.Try(drw, "NumeroElementosAgregado", 0), DataRows.Try(Of Boolean)(drw, "FichaIncompleta", False), DataRows.Try(Of Boolean)(drw, "ALunoNEE", False), DataRows.Try(Of Boolean)(drw, "EmprestimoLivros", False),
                                               DataRows.Try(Of Boolean)(drw, "SemLivros", False), DataRows.Try(Of Boolean)(drw, "Institucionalizado", False), DataRows.Try(Of Boolean)(drw, "RSI", False), DataRows.Try(Of Boolean)(drw, "TemIrmaos", False),
                                               DataRows.Try(Of String)(drw, "Observacoes", ""), DataRows.Try(drw, "AnoLectivo", 0), NaoAtribuirAse, EscAbonoFamilia, NFiscal, MatriculaInovar, MatriculaInovarProfissional, MatriculaInovarEfa, DataNascimento.Date))
            End If
        Next

        LC.Sort(New ComparadorDTOListasCandidaturas) ' -- ordena a lista consoante o code de comparação
        Return LC
    End Function


End Class
End Namespace
