' Reads a student's candidature records and their change history, and writes new history entries.
' DaDadosCandidaturaAluno turns a stored candidature row into a DTOCandidatura, looking up school,
' class, school-year and tier names in other tables. GetObsCandidaturaAluno and
' GetDicionarioObsCandidaturaAlunos return the change notes. GetCandidaturaLOG merges the
' per-student log table with manual tier-change entries from a general log table into one list of
' DTOCandidaturaLog. SaveCandidaturaLOG writes one log row: its initial values come from the
' candidature as stored when the call runs, and its current values come from the DTO passed in. It
' must therefore run before the candidature row is overwritten, or both sides hold the new values.
Option Strict Off
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOsSASE
Imports InovarDal.DALSASE
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports BriteRix.DAL

Namespace SASE
Partial Public Class CandidaturasService

    ''' <summary>
    ''' Selects the candidature by primary key and builds one DTO per returned row, keeping the
    ''' last. With a key filter that is at most one row, so the result is that row's DTO, or Nothing
    ''' when no row matches.
    ''' </summary>
    Public Function DaDadosCandidaturaAluno(IDCandidatura As Integer) As DTOCandidatura
        Dim DADOS As DataSet

        ' Stays Nothing when the query returns no rows, and that is what callers get back.
        Dim MyD As DTOCandidatura = Nothing
        Dim servicoEscola As New GLOBAL_.EscolaService
        'midificado o load destas instancias para a procura das candidaturas (2016/2017)
        DADOS = DALSASE.DB.Select.From(Candidatura.Schema).Where(Candidatura.Columns.Pk_Candidatura).IsEqualTo(IDCandidatura).ExecuteDataSet()
        'Carregar o anoescolar por meio da classe NomeAnoEscolar para poder converter abraido turma infet,basico1ciclo
        Dim D As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = servicoUtil.DaListaNomeAnoEscolar(Data.DataTables.Distinct(Of Integer)(DADOS.Tables(0), Candidatura.Columns.Fk_Ano))
        For Each row As DataRow In DADOS.Tables(0).Rows
            Dim FKEscola As Integer = 0
            Dim NomeEscola As String = ""
            Dim NomeAno As String = ""
            Dim NomeTurma As String = ""
            ' "<S/D>" is kept when the tier id on the row does not load a tier record.
            Dim NomeNivel As String = "<S/D>"
            Dim FKNivel As Integer = 0
            Dim AlunoNaoAtribuirASE As Boolean = False
            Dim EscolheuAbonoFam As Integer = 0
            ' The Alunos enrolment flag defaults to True and the other two to False. A row with
            ' nulls in all three columns is therefore handled by the first branch below.
            Dim MatriculaGalmelioAlunos As Boolean = True
            Dim MatriculaGalmelioProfissional As Boolean = False
            Dim MatriculaGalmelioEFA As Boolean = False
            ' Starts as the candidature's own year. It may be replaced later by the year taken
            ' from the enrolment or from the class, and the DTO receives both values.
            Dim FKAno As Integer = row("FK_Ano")
            ' Each DBNull check leaves the default above in place for a null column, so the direct
            ' casts only run on real values.
            If Not row("NaoAtribuirAse") Is DBNull.Value Then AlunoNaoAtribuirASE = row("NaoAtribuirAse")
            If Not row("EscAbonoFamilia") Is DBNull.Value Then EscolheuAbonoFam = row("EscAbonoFamilia")
            If Not row("MatriculaGalmelioAlunos") Is DBNull.Value Then MatriculaGalmelioAlunos = row("MatriculaGalmelioAlunos")
            If Not row("MatriculaGalmelioProfissional") Is DBNull.Value Then MatriculaGalmelioProfissional = row("MatriculaGalmelioProfissional")
            If Not row("MatriculaGalmelioEFA") Is DBNull.Value Then MatriculaGalmelioEFA = row("MatriculaGalmelioEFA")

            ' A class id of 0 means no class is linked. In that case only the free-text NomeTurma
            ' column supplies the class name, and the school stays empty with id 0.
            Dim FKTurma As Integer = Data.DataRows.Try(row, "FK_Turma", 0)
            'midificado o load destas instancias para a procura das candidaturas (2016/2017)
            If FKTurma <> 0 Then
                ' The flags are checked in order, and the first true one wins. If only the EFA
                ' flag is set, neither branch runs, so the school id stays 0 and the school and
                ' class names stay empty.
                If MatriculaGalmelioAlunos Then
                    Dim MyT As New DALENSINOBASICO.Turma(FKTurma)
                    If Not MyT.IsNew Then
                        FKEscola = MyT.Fk_Escola
                        NomeEscola = servicoEscola.DaNomeEscolaPelaTurma(MyT.Pk_Turma)
                        NomeTurma = MyT.Designacao
                    End If

                    ' The year-in-class from the enrolment replaces FKAno only when the enrolment
                    ' loads and has that value. Otherwise the candidature's year is kept.
                    Dim FKMatricula As Integer = Data.DataRows.Try(row, "FK_Matricula", 0)
                    Dim MMatricula As New DALENSINOBASICO.Matricula(FKMatricula)
                    If Not MMatricula.IsNew Then
                        If MMatricula.Fk_AnoNaTurmaHasValue Then
                            FKAno = MMatricula.Fk_AnoNaTurma
                        End If
                    End If
                ElseIf MatriculaGalmelioProfissional Then
                    ' This is the class type from the other data layer. When it loads, its year
                    ' replaces FKAno outright.
                    Dim MyT As New BriteRix.DAL.Turma(FKTurma)
                    If Not MyT.IsNew Then
                        NomeTurma = MyT.Designacao
                        FKAno = MyT.Fk_Ano
                    End If
                    ' Here the school comes from the row's FK_Escola, mapped to its group head
                    ' school, and not from the class. The name is then read for that head school
                    ' id.
                    FKEscola = servicoEscola.DaIDEscolaAgrupamentoSede(Data.DataRows.Try(row, "FK_Escola", 0))
                    NomeEscola = servicoEscola.DaNomeEscolaAgrupamentoSede(FKEscola)
                End If
            Else
                NomeTurma = Data.DataRows.Try(Of String)(row, "NomeTurma", "")
            End If
            'Carregar o anoescolar por meio da classe NomeAnoEscolar para poder converter abraido turma infet,basico1ciclo
            Dim MyA As DALIDENT.NomeAnoEscolar = D(Data.DataRows.Try(row, Candidatura.Columns.Fk_Ano, 0))
            If Not MyA Is Nothing Then
                Dim fknivel_ano As Integer = MyA.Fk_NivelEnsino
                FKNivel = fknivel_ano

                ' Education levels 1 to 5 show the full designation, and every other level shows
                ' the short name used for classes. GetCandidaturaLOG applies the same rule to its
                ' year names.
                If fknivel_ano >= 1 AndAlso fknivel_ano <= 5 Then

                    NomeAno = MyA.Designacao
                Else
                    NomeAno = MyA.NomeAbreviadoParaTurma
                End If
            End If

            ' A tier id of 0 or an unknown id gives a record that is still new, so NomeNivel keeps
            ' "<S/D>".
            Dim MyE As New Escalo(Data.DataRows.Try(row, "FK_Escalao", 0))
            If Not MyE.IsNew Then
                NomeNivel = MyE.Abreviatura
            End If


            Dim MyAluno As New IdentAluno(Data.DataRows.Try(row, "FK_Aluno", 0))
            Dim NFiscal As String = ""
            ' Placeholder birth date used when the student record has no birth date. Likewise,
            ' NFiscal stays empty when there is no fiscal number.
            Dim NascimentoDoAluno As New Date(1900, 1, 1)
            If MyAluno.NFiscalHasValue Then NFiscal = MyAluno.NFiscal
            If MyAluno.NascimentoHasValue Then NascimentoDoAluno = MyAluno.Nascimento

            ' The constructor arguments are positional, so their order must match DTOCandidatura
            ' exactly. The row's FK_Ano is passed ahead of the name, and the resolved FKAno is
            ' passed after FK_Turma.
            MyD = New DTOCandidatura(Data.DataRows.Try(row, "PK_Candidatura", 0), Data.DataRows.Try(row, "FK_Matricula", 0), Data.DataRows.Try(row, "FK_Aluno", 0), _
                MyAluno.NumeroProcesso, _
                 MyAluno.Nome, FKEscola, NomeEscola, Data.DataRows.Try(row, "FK_Ano", 0), NomeAno,
                  Data.DataRows.Try(row, "FK_Turma", 0), FKAno, NomeTurma, FKNivel, Data.DataRows.Try(Of Boolean)(row, "Repetente", False), _
                   Data.DataRows.Try(row, "FK_Escalao", 0), NomeNivel, Data.DataRows.Try(Of Boolean)(row, "MudouEscalaoManual", False), Data.DataRows.Try(Of Double)(row, "ValorCapitacao", 0), Data.DataRows.Try(row, "NumeroElementosAgregado", 0), _
                   Data.DataRows.Try(Of Boolean)(row, "FichaIncompleta", False), Data.DataRows.Try(Of Boolean)(row, "ALunoNEE", False), Data.DataRows.Try(Of Boolean)(row, "EmprestimoLivros", False), _
                   Data.DataRows.Try(Of Boolean)(row, "SemLivros", False), _
                   Data.DataRows.Try(Of Boolean)(row, "Institucionalizado", False), _
                   Data.DataRows.Try(Of Boolean)(row, "RSI", False), _
                    Data.DataRows.Try(Of Boolean)(row, "TemIrmaos", False), _
                     Data.DataRows.Try(Of String)(row, "Observacoes", ""), _
                      Data.DataRows.Try(row, "AnoLectivo", 0), AlunoNaoAtribuirASE, EscolheuAbonoFam, NFiscal, MatriculaGalmelioAlunos, MatriculaGalmelioProfissional, MatriculaGalmelioEFA, NascimentoDoAluno.Date)
        Next

        Return MyD

    End Function

    ''' <summary>
    ''' Returns the candidature's last change date as a short date string in the current culture,
    ''' together with its change note. An id that does not load gives a DTO with both strings empty.
    ''' </summary>
    Public Function GetObsCandidaturaAluno(idCadidatura As Integer) As DTOObservacoesCandidatura
        Dim res As DTOObservacoesCandidatura
        Dim myC As Candidatura = New Candidatura(idCadidatura)

        If myC.IsNew Then
            res = New DTOObservacoesCandidatura(idCadidatura, "", "")
        Else
            Dim lastData As String = ""
            If myC.DataUltimaAlteracaoHasValue() Then
                ' SaveCandidaturaLOG converts this text back into a date through CDateMinha, so
                ' the format produced here is the one it must parse.
                lastData = myC.DataUltimaAlteracao.ToShortDateString
            Else
                lastData = ""
            End If
            res = New DTOObservacoesCandidatura(idCadidatura, lastData, myC.ObservacoesAlteracao)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Maps each requested candidature id to its change note using a single query. Ids with no row
    ''' are simply absent, and the ContainsKey check keeps the first row if an id appears twice.
    ''' </summary>
    Public Function GetDicionarioObsCandidaturaAlunos(lidsCandidaturas As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)

        Dim dadosCand As DataTable = DALSASE.DB.Select(
                Candidatura.Columns.Pk_Candidatura,
                Candidatura.Columns.ObservacoesAlteracao).From(Candidatura.Schema) _
                        .Where(Candidatura.Columns.Pk_Candidatura).In(lidsCandidaturas) _
                        .ExecuteDataSet.Tables(0)

        For Each rCand As DataRow In dadosCand.Rows
            ' A null note becomes an empty string, so every key that is present has a non-null
            ' value.
            Dim idCand As Integer = DataRows.Try(Of Integer)(rCand, "Pk_Candidatura", 0)
            Dim obsCand As String = DataRows.Try(Of String)(rCand, "ObservacoesAlteracao", "")
            If Not res.ContainsKey(idCand) Then
                res.Add(idCand, obsCand)
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Builds the history for one student and school year. Log-table rows come first, newest first
    ''' by CreatedOn, and manual tier-change entries from the general log follow them. The full list
    ''' is therefore not sorted by date as a whole.
    ''' </summary>
    Public Function GetCandidaturaLOG(FKAluno As Integer, AnoLetivo As Integer, FKCandidaturaAtual As Integer) As List(Of DTOCandidaturaLog)
        Dim l As New List(Of DTOCandidaturaLog)

        'Load da tabela candidaturas LOG dos dados
        Dim dados As DataTable = DALSASE.DB.Select().From(CandidaturasLog.Schema) _
                .Where(CandidaturasLog.Columns.Fk_Aluno).IsEqualTo(FKAluno) _
                .And(CandidaturasLog.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                .OrderDesc(CandidaturasLog.Columns.CreatedOn).ExecuteDataSet.Tables(0)
        ' When the student has no log rows for the year and there is no current candidature, the
        ' method returns here, and the search for manual tier changes below is skipped.
        If dados.Rows.Count = 0 AndAlso FKCandidaturaAtual = 0 Then
            Return l
        End If

        'Load do ano escolar
        Dim AE = New NomeAnoEscolarCollection().Load()
        ' Every school year is loaded, keyed by Pk_NomeAnoEscolar, so both the initial and the
        ' current year of each log row can be named.
        Dim dicAE = AE.ToDictionary("Pk_NomeAnoEscolar")

        'Bloco para preencher os codigos de escalao com as abreviaturas dos respectivos escalsos 
        Dim lEscaloes As New List(Of Integer)
        ' Collects the non-zero tier ids from both the initial and the current columns. Distinct
        ' runs per column, so an id can appear twice in the list, which does no harm inside the IN
        ' clause.
        If dados.Select("Fk_Escalao_Inicial <> 0").Length > 0 Then
            lEscaloes = Data.DataTables.Distinct(dados.Select("Fk_Escalao_Inicial <> 0"), "Fk_Escalao_Inicial").ToList
        End If
        If dados.Select("Fk_Escalao_Atual <> 0").Length > 0 Then
            lEscaloes.AddRange(Data.DataTables.Distinct(dados.Select("Fk_Escalao_Atual <> 0"), "Fk_Escalao_Atual").ToList)
        End If
        Dim dicAbrevEscalao As New Dictionary(Of Integer, String)
        If lEscaloes.Count > 0 Then
            Dim SQL4 As String
            SQL4 = "SELECT DISTINCT "
            SQL4 &= Escalo.Pk_EscalaoColumn.QualifiedName & ", "
            SQL4 &= Escalo.AbreviaturaColumn.QualifiedName & " "
            SQL4 &= "FROM " & DALSASE.Tables.Escalo & " "
            ' Only tiers of the requested school year are read. A tier id that belongs to another
            ' year gets no abbreviation and is shown as "<S/D>".
            SQL4 &= "WHERE (" & Escalo.AnoLectivoColumn.QualifiedName & " = @AnoLetivo ) "
            SQL4 &= "AND (" & Escalo.Pk_EscalaoColumn.QualifiedName & " IN " & UtilService.BuildIN(lEscaloes, "") & ") "
            ' The school year is passed as a parameter, while the id list is written into the SQL
            ' text by BuildIN.
            Dim res04 As DataTable = SQL.Q(Global.InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, SQL4, SQL.Parameter("AnoLetivo", AnoLetivo))
            dicAbrevEscalao = res04.ToDictionary(Of Integer, String)("Pk_Escalao", "Abreviatura")
        End If

        ' Collects every candidature id seen in the log rows, so the general log can be searched
        ' for manual tier changes on those candidatures.
        Dim lCand As New List(Of Integer)

        'A tabela LOG tem todos os dados, logo preenchemos tudo usando o mesmo SELECT
        For Each dL As DataRow In dados.Rows

            'caso seja o log das candidaturas, guardamos o PK da candidatura para verificar depois no LOG
            Dim FKC As Integer = Data.DataRows.Try(Of Integer)(dL, "FK_Candidatura", 0)
            If FKC <> 0 Then
                If Not lCand.Contains(FKC) Then
                    lCand.Add(FKC)
                End If
            End If

            'para obter as abreviaturas do nome dos anos
            Dim AnoInicial As Integer = Data.DataRows.Try(Of Integer)(dL, "Fk_Ano_Inicial", 0)
            ' A missing year id becomes 0, which is not in dicAE, so its name stays empty.
            Dim AnoAtual As Integer = Data.DataRows.Try(Of Integer)(dL, "Fk_Ano_Atual", 0)

            Dim AEInicial As String = ""
            Dim AEAtual As String = ""

            ' Levels 1 to 5 use the designation and the others use the short class name, the same
            ' rule DaDadosCandidaturaAluno follows.
            If dicAE.ContainsKey(AnoInicial) Then
                Dim nomeAno As DALIDENT.NomeAnoEscolar = dicAE(AnoInicial)
                Select Case nomeAno.Fk_NivelEnsino
                    Case 1, 2, 3, 4, 5
                        AEInicial = nomeAno.Designacao
                    Case Else
                        AEInicial = nomeAno.NomeAbreviadoParaTurma
                    End Select

            End If
            If dicAE.ContainsKey(AnoAtual) Then
                Dim nomeAno As DALIDENT.NomeAnoEscolar = dicAE(AnoAtual)
                Select Case nomeAno.Fk_NivelEnsino
                    Case 1, 2, 3, 4, 5
                        AEAtual = nomeAno.Designacao
                    Case Else
                        AEAtual = nomeAno.NomeAbreviadoParaTurma
                End Select

            End If
            'para enviar o código do escalão
            Dim FKEInicial As String = "<S/D>"
            Dim FKEAtual As String = "<S/D>"
            ' A tier of 0 or one without an abbreviation for this year leaves "<S/D>".
            If dicAbrevEscalao.ContainsKey(Data.DataRows.Try(dL, "Fk_Escalao_Inicial", 0)) Then
                FKEInicial = dicAbrevEscalao(Data.DataRows.Try(dL, "Fk_Escalao_Inicial", 0))
            End If
            If dicAbrevEscalao.ContainsKey(Data.DataRows.Try(dL, "Fk_Escalao_Atual", 0)) Then
                FKEAtual = dicAbrevEscalao(Data.DataRows.Try(dL, "Fk_Escalao_Atual", 0))
            End If

            Dim NomeTurmaI As String = Data.DataRows.Try(Of String)(dL, "NomeTurma_Inicial", "")
            Dim NomeTurmaA As String = Data.DataRows.Try(Of String)(dL, "NomeTurma_Atual", "")
            Dim SUTil As String = Data.DataRows.Try(Of String)(dL, "CreatedBY", "")

            Dim Modificador As String = ""
            Dim Utilizador As String = SUTil
            ' The author text is split on "»". With exactly three parts, as in "A » B » C",
            ' Modificador becomes "A", Utilizador becomes "B", and the third part is dropped. With
            ' any other number of parts, the whole text is the user and the modifier is empty.
            Dim partesUtil As String() = Split(SUTil, "»")
            If partesUtil.Length = 3 Then
                Utilizador = Trim(partesUtil(1))
                Modificador = Trim(partesUtil(0))
            End If

            ' Each log row becomes one DTO: the id, then the initial values, then the current
            ' values, then date, modifier, user and log type. A missing date becomes 1900-01-01.
            l.Add(New DTOCandidaturaLog(
                  Data.DataRows.Try(Of Integer)(dL, "PK_CandidaturasLog", 0), AEInicial, NomeTurmaI, FKEInicial,
                          Data.DataRows.Try(Of Integer)(dL, "EscAbonoFamilia_Inicial", 0),
                           Data.DataRows.Try(Of Boolean)(dL, "MudouEscalaoManual_Inicial", False),
                            Data.DataRows.Try(Of Double)(dL, "ValorCapitacao_Inicial", 0),
                             Data.DataRows.Try(Of Integer)(dL, "NumeroElementosAgregado_Inicial", 0),
                              Data.DataRows.Try(Of Boolean)(dL, "FichaIncompleta_Inicial", False),
                               Data.DataRows.Try(Of Boolean)(dL, "AlunoNEE_Inicial", False),
                                Data.DataRows.Try(Of Boolean)(dL, "EmprestimoLivros_Inicial", False),
                                 Data.DataRows.Try(Of Boolean)(dL, "SemLivros_Inicial", False),
                                  Data.DataRows.Try(Of Boolean)(dL, "Institucionalizado_Inicial", False),
                                   Data.DataRows.Try(Of Boolean)(dL, "Rsi_Inicial", False),
                                    Data.DataRows.Try(Of Boolean)(dL, "TemIrmaos_Inicial", False),
                                     Data.DataRows.Try(Of String)(dL, "Observacoes_Inicial", ""),
                                      Data.DataRows.Try(Of Boolean)(dL, "NaoAtribuirAse_Inicial", False),
                                       AEAtual, NomeTurmaA, FKEAtual,
                          Data.DataRows.Try(Of Integer)(dL, "EscAbonoFamilia_Atual", 0),
                           Data.DataRows.Try(Of Boolean)(dL, "MudouEscalaoManual_Atual", False),
                            Data.DataRows.Try(Of Double)(dL, "ValorCapitacao_Atual", 0),
                             Data.DataRows.Try(Of Integer)(dL, "NumeroElementosAgregado_Atual", 0),
                              Data.DataRows.Try(Of Boolean)(dL, "FichaIncompleta_Atual", False),
                               Data.DataRows.Try(Of Boolean)(dL, "AlunoNEE_Atual", False),
                                Data.DataRows.Try(Of Boolean)(dL, "EmprestimoLivros_Atual", False),
                                 Data.DataRows.Try(Of Boolean)(dL, "SemLivros_Atual", False),
                                  Data.DataRows.Try(Of Boolean)(dL, "Institucionalizado_Atual", False),
                                   Data.DataRows.Try(Of Boolean)(dL, "Rsi_Atual", False),
                                    Data.DataRows.Try(Of Boolean)(dL, "TemIrmaos_Atual", False),
                                     Data.DataRows.Try(Of String)(dL, "Observacoes_Atual", ""),
                                      Data.DataRows.Try(Of Boolean)(dL, "NaoAtribuirAse_Atual", False),
                                           Data.DataRows.Try(Of Date)(dL, "CreatedON", New Date(1900, 1, 1)), Modificador, Utilizador,
                                           Data.DataRows.Try(Of String)(dL, "TipoLOG", "")))
        Next

        'Caso nao esteja entre as candidaturas do LOG então adicionamos
        If FKCandidaturaAtual <> 0 Then
            ' The current candidature is added even when it has no log rows yet, so its manual
            ' tier changes are still found.
            If Not lCand.Contains(FKCandidaturaAtual) Then
                lCand.Add(FKCandidaturaAtual)
            End If
        End If

        'Verificamos na tabela LOG se existe alteração manual do escalão
        If lCand.Count > 0 Then

            Dim sqlLog As String

            sqlLog = "select * "
            sqlLog &= "from " & DALSASE.Tables.Log & " "
            ' Entries are matched only by this exact description text, so any change to the
            ' wording where these entries are written would hide them from this search.
            sqlLog &= "where (" & DALSASE.Log.DescricaoLogColumn.QualifiedName & " = 'MUDOU ESCALÃO MANUALMENTE') "
            sqlLog &= "and (" & DALSASE.Log.Fk_TabelaRegistoColumn.QualifiedName & " IN " & UtilService.BuildIN(lCand, "") & ") "
            ' dados is reused for the general-log result. The log-table rows have already been
            ' turned into DTOs above and are no longer needed.
            dados = SQL.Q(BdItem.Log, sqlLog, SQL.EmptyParam)

            'O teste a seguir para procurar no campo valor inicial e nas alterações

            For Each dL As DataRow In dados.Rows

                ' The initial tier id is read by removing the "Escalao Inicial:" prefix. For
                ' example, "Escalao Inicial:3" leaves "3", which is numeric and gives EInicial 3.
                ' Any text that is not numeric keeps 0.
                Dim EInicialC As String = Replace(Data.DataRows.Try(Of String)(dL, "ValorInicial", ""), "Escalao Inicial:", "")
                Dim EInicial As Integer = 0
                Dim EFinal As Integer = 0
                Dim SEInicial As String = "--"
                Dim SEFinal As String = "--"

                If IsNumeric(EInicialC) Then
                    EInicial = EInicialC
                End If

                ' After the prefix is removed, the text is split on spaces and the first token is
                ' taken as the new tier id. There must be at least two tokens: "Mudou para
                ' Escalao:4 x" gives 4, but "Mudou para Escalao:4" alone gives one token, so
                ' EFinal stays 0.
                Dim EFinalC As String = Replace(Data.DataRows.Try(Of String)(dL, "Alteracoes", ""), "Mudou para Escalao:", "")
                Dim SA As String() = Split(EFinalC, " ")
                If SA.Length > 1 Then
                    If IsNumeric(SA(0)) Then
                        EFinal = SA(0)
                    End If

                End If

                ' An id of 0 keeps "--". The tier is loaded by id alone, without any school-year
                ' filter.
                If EInicial > 0 Then
                    Dim esc As New Escalo(EInicial)
                    SEInicial = esc.Abreviatura
                End If
                If EFinal > 0 Then
                    Dim esc As New Escalo(EFinal)
                    SEFinal = esc.Abreviatura
                End If

                ' A synthetic entry with id 0, "--" in place of year and class, and only the two
                ' tier abbreviations filled in. The user is the raw CreatedBY text without the "»"
                ' split, and the type is the fixed description.
                l.Add(New DTOCandidaturaLog(0, "--", "--", SEInicial, 0, False, 0, 0, False, False, False, False, False, False, False, "", False, "--", "--", SEFinal, 0, False, 0, 0, False, False, False, False, False, False, False, "", False, Data.DataRows.Try(Of Date)(dL, "CreatedON", New Date(1900, 1, 1)), "", Data.DataRows.Try(Of String)(dL, "CreatedBY", ""), "MUDOU ESCALÃO MANUALMENTE"))

            Next

        End If

        Return l
    End Function

    ''' <summary>
    ''' Creates a new log row (id 0) for the candidature. The initial values are copied from the
    ''' stored candidature if it exists, and the current values from D unless D is Nothing or the
    ''' log type is "APAGOU". The row is then saved under UtilizadorLOG.
    ''' </summary>
    Public Sub SaveCandidaturaLOG(FKAluno As Integer, AnoLetivo As Integer, TipoLOG As String, PKCandidatura As Integer, D As DTOCandidatura, Obs As DTOObservacoesCandidatura, UtilizadorLOG As String)
        Dim C As New CandidaturasLog(0)

        'Dados "Fixos"
        C.Fk_Aluno = FKAluno
        C.AnoLectivo = AnoLetivo
        C.TipoLOG = TipoLOG
        C.Fk_Candidatura = PKCandidatura

        ' Loaded from the database at call time. If the id does not exist, for example before the
        ' first save, every initial field is left at its default.
        Dim CAND As New Candidatura(PKCandidatura)
        'Dados Iniciais se for ALTERAÇÃO
        If Not CAND.IsNew Then
            ' Each nullable column is stored as 0 or False when it has no value, so the log row
            ' never carries nulls for these fields.
            C.Fk_Matricula_Inicial = If(CAND.Fk_MatriculaHasValue, CAND.Fk_Matricula, 0)
            C.Fk_Ano_Inicial = If(CAND.Fk_AnoHasValue, CAND.Fk_Ano, 0)
            C.Fk_Turma_Inicial = If(CAND.Fk_TurmaHasValue, CAND.Fk_Turma, 0)
            C.NomeTurma_Inicial = CAND.NomeTurma
            C.Repetente_Inicial = If(CAND.RepetenteHasValue, CAND.Repetente, False)
            C.Fk_Escalao_Inicial = If(CAND.Fk_EscalaoHasValue, CAND.Fk_Escalao, 0)
            C.ValorCapitacao_Inicial = If(CAND.ValorCapitacaoHasValue, CAND.ValorCapitacao, 0)
            C.NumeroElementosAgregado_Inicial = If(CAND.NumeroElementosAgregadoHasValue, CAND.NumeroElementosAgregado, 0)
            C.MudouEscalaoManual_Inicial = If(CAND.MudouEscalaoManualHasValue, CAND.MudouEscalaoManual, False)
            C.FichaIncompleta_Inicial = If(CAND.FichaIncompletaHasValue, CAND.FichaIncompleta, False)
            C.AlunoNEE_Inicial = If(CAND.AlunoNEEHasValue, CAND.AlunoNEE, False)
            C.EmprestimoLivros_Inicial = If(CAND.EmprestimoLivrosHasValue, CAND.EmprestimoLivros, False)
            C.SemLivros_Inicial = If(CAND.SemLivrosHasValue, CAND.SemLivros, False)
            C.Institucionalizado_Inicial = If(CAND.InstitucionalizadoHasValue, CAND.Institucionalizado, False)
            C.Rsi_Inicial = If(CAND.RsiHasValue, CAND.Rsi, False)
            C.TemIrmaos_Inicial = If(CAND.TemIrmaosHasValue, CAND.TemIrmaos, False)
            C.Observacoes_Inicial = CAND.Observacoes
            C.NaoAtribuirAse_Inicial = If(CAND.NaoAtribuirAseHasValue, CAND.NaoAtribuirAse, False)
            C.EscAbonoFamilia_Inicial = If(CAND.EscAbonoFamiliaHasValue, CAND.EscAbonoFamilia, 0)
            C.MatriculaGalmelioAlunos_Inicial = If(CAND.MatriculaGalmelioAlunosHasValue, CAND.MatriculaGalmelioAlunos, False)
            C.MatriculaGalmelioProfissional_Inicial = If(CAND.MatriculaGalmelioProfissionalHasValue, CAND.MatriculaGalmelioProfissional, False)
            C.MatriculaGalmelioEFA_Inicial = If(CAND.MatriculaGalmelioEFAHasValue, CAND.MatriculaGalmelioEFA, False)

            ' The initial change date is set only when the candidature has one. Otherwise the
            ' column keeps whatever default the new log row holds.
            If CAND.DataUltimaAlteracaoHasValue Then
                C.DataUltimaAlteracao_Inicial = CAND.DataUltimaAlteracao
            End If
            C.ObservacoesAlteracao_Inicial = CAND.ObservacoesAlteracao
        End If

        'Dados alterados
        If Not D Is Nothing Then
            ' For a deletion, only the initial values are recorded and the current side is left
            ' empty.
            If TipoLOG <> "APAGOU" Then
                C.Fk_Matricula_Atual = D.FK_Matricula
                C.Fk_Ano_Atual = D.FK_AnoNaCandidatura
                C.Fk_Turma_Atual = D.FK_Turma
                C.NomeTurma_Atual = D.Nome_Turma
                C.Repetente_Atual = D.Aluno_Repetente
                C.Fk_Escalao_Atual = D.FK_Escalao
                C.ValorCapitacao_Atual = D.Valor_Capitacao
                C.NumeroElementosAgregado_Atual = D.Elementos_Agregado
                C.MudouEscalaoManual_Atual = D.MudouEscalao_Manual
                C.FichaIncompleta_Atual = D.Ficha_Incompleta
                C.AlunoNEE_Atual = D.Aluno_NEE
                C.EmprestimoLivros_Atual = D.Emprestimo_Livros
                C.SemLivros_Atual = D.Sem_Livros
                C.Institucionalizado_Atual = D.Aluno_Institucionalizado
                C.Rsi_Atual = D.Aluno_RSI
                C.TemIrmaos_Atual = D.Tem_Irmaos
                C.Observacoes_Atual = D.Observacoes_Candidatura
                C.NaoAtribuirAse_Atual = D.NaoAtribuir_Ase
                C.EscAbonoFamilia_Atual = D.Escalao_AbonoFamilia

                C.MatriculaGalmelioAlunos_Atual = D.Matricula_GalmelioAlunos
                C.MatriculaGalmelioProfissional_Atual = D.Matricula_GalmelioProfissional
                C.MatriculaGalmelioEFA_Atual = D.Matricula_GalmelioEFA

                If Not Obs Is Nothing Then
                    ' The date text, as produced by GetObsCandidaturaAluno, is converted only when
                    ' it has at least 8 characters. An empty string, as returned for a candidature
                    ' with no change date, leaves the current change date unset.
                    If Obs.DataUltimaAlteracao.Length >= 8 Then
                        C.DataUltimaAlteracao_Atual = GLOBAL_.UtilService.CDateMinha(Obs.DataUltimaAlteracao)
                    End If

                    C.ObservacoesAlteracao_Atual = Obs.ObsAlteracao
                End If
            End If
        End If


        ' The log row is written under the user name passed in, and it is the only write this
        ' method makes.
        C.Save(UtilizadorLOG)

    End Sub

End Class
End Namespace
