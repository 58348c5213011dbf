' Builds the lists behind the candidaturas screens for one school and one school year.
' DaListaCandidaturasAnoLectivo reads every Candidatura row for that school and year. It loads the
' students, classes, school-year names and escalões those rows point to into dictionaries keyed by
' primary key. It then turns each row into a DTOCandidatura with resolved labels and returns the
' list sorted. The two DaListaEscolasCandidaturasAnoLectivo overloads group the same rows by class
' and resolve each class to its school, returning one combo-box entry per distinct school id,
' sorted. No state is kept between calls: each method creates its own service helpers and runs its
' own queries.
Imports System.Data.SqlClient

Imports SubSonic
Imports Subsonic.Utilities
Imports InovarDal
Imports InovarDal.Utility
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE

Imports MembershipRolesProfiles
Imports System.Web
Imports System.Web.Security
Imports System.Data.Common

Imports i9.Services.CredentialManager

Imports CoreData = MilaLia.Core.Extensions.Data
Imports CoreCollections = MilaLia.Core.Extensions.Collections

Namespace SASE
    Partial Public Class CandidaturasService


#Region "Métodos de Acesso a Dados"


        ''' <summary>
        ''' Devolve uma colecção de DTOCandidaturas
        ''' ENSINO BASICO e PROFISSIONAL
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="AnoLectivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaCandidaturasAnoLectivo(IDEscola As Integer, AnoLectivo As Integer, EscolaUsaGalmelioProfissional As Boolean) As List(Of TalroZo.DALDTOsSASE.DTOCandidatura)
            Dim ListaCandidaturas As New List(Of TalroZo.DALDTOsSASE.DTOCandidatura)
            Dim DicIdTurmaCicloEnsino As New Dictionary(Of Integer, String)  '' contém o nível de ensino que está a usar cada turma (turma, nome nível ensino)
            ' Helpers are created per call. daTurma answers the per-class level questions in the
            ' first loop, and daEscola maps classes to agrupamento schools later on.
            Dim daEscola As New GLOBAL_.EscolaService
            Dim daTurma As New EnsinoBasico.TurmaService


            ''  seleccionar as turmas que têm candidaturas deste ano lectivo e desta escola
            Dim Ds = DB.Select(Aggregate.GroupBy(Candidatura.Fk_TurmaColumn, "IDTurma"), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.Fk_EscolaColumn), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.AnoLectivoColumn)).From(Candidatura.Schema) _
           .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .And(Candidatura.Columns.Fk_Turma).IsNotEqualTo(0).ExecuteDataSet

            ' The Where fixes escola and ano lectivo, so grouping by turma, escola and ano lectivo
            ' yields one row per distinct non-zero Fk_Turma. IDTurma is therefore unique across
            ' these rows, and the dictionary Add at the end of the loop cannot meet a duplicate
            ' key.
            Dim Dt = Ds.Tables(0)

            ''  percorrer a tabela e acrescentar o que é pedido ao dicionário para posterior obtenção de informação
            For Each Dr As DataRow In Dt.Rows
                ' Sigla stays empty when the class matches none of the levels checked below, and
                ' such classes are left out of DicIdTurmaCicloEnsino.
                Dim Sigla As String = ""

                Dim bFlag As Boolean = True

                ' Tests the class against level ids 6 to 13 in that order and keeps the first
                ' match. bFlag is always True, so each comparison just tests whether
                ' VerificaTurmaDoNivelEnsino returned True. A class that matches nothing goes
                ' through all eight calls.
                If (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 6)) _
                Then
                    Sigla = "OP-I"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 7)) _
                  Then
                    Sigla = "P-CIDSE"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 8)) _
              Then
                    Sigla = "P-CIDDOV"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 9)) _
              Then
                    Sigla = "P-CIDPP"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 10)) _
            Then
                    Sigla = "P-CIDOCUP"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 11)) _
            Then
                    Sigla = "OP-II"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 12)) _
          Then
                    Sigla = "OP-III"

                ElseIf (bFlag = daTurma.VerificaTurmaDoNivelEnsino(CType(Dr.Item("IDTurma"), Integer), 13)) _
          Then
                    Sigla = "OP-PROF"

                End If

                ' The stored value packs sigla and level id as "sigla#id". For example, a class
                ' matching level 7 for which DaIDNivelEnsinoPelaTurma returns 7 is stored as
                ' "P-CIDSE#7". The second loop splits it back on "#", so a sigla must never
                ' contain that character.
                If Sigla <> "" Then
                    Dim IDNivelEnsino As Integer
                    IDNivelEnsino = daTurma.DaIDNivelEnsinoPelaTurma(CType(Dr.Item("IDTurma"), Integer))
                    DicIdTurmaCicloEnsino.Add(CType(Dr.Item("IDTurma"), Integer), Sigla & "#" & IDNivelEnsino)
                End If

            Next

            ' This query reads full rows and does not exclude Fk_Turma 0, unlike the grouped query
            ' above. Every later lookup and every returned DTO comes from these rows.
            Dim DsCandidaturas = DB.Select.From(Candidatura.Schema) _
                   .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                    .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

            ' Distinct student ids feed a single IN query, so each student is loaded once instead
            ' of once per candidatura.
            Dim ListaIdAluno = CoreData.DataTables.Distinct(Of Integer)(DsCandidaturas.Tables(0), "Fk_Aluno")

            Dim ListaAluno As GalmelioDal.DALIDENT.IdentAlunoCollection = GalmelioDal.DALIDENT.DB.Select.From(GalmelioDal.DALIDENT.IdentAluno.Schema) _
                 .Where(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ListaIdAluno) _
                 .ExecuteAsCollection(Of GalmelioDal.DALIDENT.IdentAlunoCollection)()

            Dim DicAlunos As Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno)

            ' The dictionary is keyed by Pk_IdentAluno. Rows whose student is not found here are
            ' dropped later by the Continue For.
            DicAlunos = CoreCollections.Lists.ToDictionary(Of GalmelioDal.DALIDENT.IdentAluno)(ListaAluno, "Pk_IdentAluno")


            Dim DicTurmasEnsinoBasico As New Dictionary(Of Integer, GalmelioDal.DALENSINOBASICO.Turma)
            ' When there are no candidatura rows, this block is skipped and DicTurmasEnsinoBasico
            ' stays an empty dictionary, so it is never Nothing when the row loop reads it.
            If DsCandidaturas.Tables(0).Rows.Count <> 0 Then
                ' Only rows whose MatriculaGalmelioProfissional equals 0 look up their class in the
                ' basic-education tables.
                Dim ListaIdTurmaEnsBasico = CoreData.DataTables.Distinct(Of Integer)(DsCandidaturas.Tables(0).Select(GalmelioDal.DALSASE.Candidatura.Columns.MatriculaGalmelioProfissional & " = " & 0), "Fk_Turma")

                Dim ListaEnsinoBasico As GalmelioDal.DALENSINOBASICO.TurmaCollection
                ListaEnsinoBasico = GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.Turma.Schema).Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ListaIdTurmaEnsBasico).ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.TurmaCollection)
                DicTurmasEnsinoBasico = CoreCollections.Lists.ToDictionary(Of GalmelioDal.DALENSINOBASICO.Turma)(ListaEnsinoBasico, "Pk_Turma")
            End If

            ' This stays Nothing unless the school uses the vocational module. The ElseIf below
            ' checks EscolaUsaGalmelioProfissional before touching it, and that AndAlso order has
            ' to be kept.
            Dim DicTurmasProf As Dictionary(Of Integer, BriteRix.DAL.Turma) = Nothing

            Dim DicEscolasAgr As New Dictionary(Of Integer, String)


            If EscolaUsaGalmelioProfissional Then
                ' The count check avoids calling Distinct on an empty row selection and
                ' substitutes an empty id list. The IN query that follows still runs with that
                ' list.
                Dim ListaIdturmaProf = If(DsCandidaturas.Tables(0).Select(GalmelioDal.DALSASE.Candidatura.Columns.MatriculaGalmelioProfissional & " <> " & 0).Count > 0, CoreData.DataTables.Distinct(Of Integer)(DsCandidaturas.Tables(0).Select(GalmelioDal.DALSASE.Candidatura.Columns.MatriculaGalmelioProfissional & " <> " & 0), "Fk_Turma"), New List(Of Integer))

                Dim ListaProf As BriteRix.DAL.TurmaCollection
                ListaProf = BriteRix.DAL.DB.Select.From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(ListaIdturmaProf).ExecuteAsCollection(Of BriteRix.DAL.TurmaCollection)
                DicTurmasProf = CoreCollections.Lists.ToDictionary(Of BriteRix.DAL.Turma)(ListaProf, "Pk_Turma")
            End If


            ' The two maps use different keys. DicEscolasAgrupamento is keyed by class id and
            ' yields Pk_EscolaAgrupamento and NomeEscola. DicEscolasAgr is keyed by agrupamento
            ' school id and yields the name. This is why the two branches below look them up
            ' differently.
            Dim DicEscolasAgrupamento = daEscola.EscolasPeloIdTurma(AnoLectivo)
            If EscolaUsaGalmelioProfissional Then DicEscolasAgr = daEscola.EscolasPeloIdTurmaProfissional()


            ' School-year names and escalões are loaded in full once and kept in dictionaries for
            ' the per-row lookups below.
            Dim ListaAnos As GalmelioDal.DALIDENT.NomeAnoEscolarCollection = New GalmelioDal.DALIDENT.NomeAnoEscolarCollection().Load
            Dim DicNomesAnosEscolares As Dictionary(Of Integer, GalmelioDal.DALIDENT.NomeAnoEscolar) = CoreCollections.Lists.ToDictionary(Of GalmelioDal.DALIDENT.NomeAnoEscolar)(ListaAnos, "Pk_NomeAnoEscolar")


            Dim ListaEscaloes As GalmelioDal.DALSASE.EscaloCollection = New GalmelioDal.DALSASE.EscaloCollection().Load
            Dim DicEscaloes As Dictionary(Of Integer, GalmelioDal.DALSASE.Escalo) = CoreCollections.Lists.ToDictionary(Of GalmelioDal.DALSASE.Escalo)(ListaEscaloes, "Pk_Escalao")


            ' Per-row defaults apply whenever a lookup below finds nothing: school 0 with an empty
            ' name, escalão "<S/D>", cycle 0, and empty year labels.
            For Each Dr As DataRow In DsCandidaturas.Tables(0).Rows
                Dim IDEscolaAgr As Integer = 0
                Dim NomeEscolaAgr As String = ""

                Dim SiglaAbreviaturaAno As String = ""
                Dim SiglaAbreviaturaTurma As String = ""

                Dim SiglaAbreviaturaEscalao As String = "<S/D>"
                Dim NumeroCicloEnsino As Integer = 0
                Dim NomeAnoAreviado As String = ""

                ' A null MatriculaGalmelioProfissional reads as False here, so such rows try the
                ' basic-education branch first.
                If Not CoreData.DataRows.Try(Of Boolean)(Dr, GalmelioDal.DALSASE.Candidatura.Columns.MatriculaGalmelioProfissional, False) AndAlso
                    DicTurmasEnsinoBasico.ContainsKey(CoreData.DataRows.Try(Dr, "FK_Turma", 0)) Then

                    Dim Turma As GalmelioDal.DALENSINOBASICO.Turma = DicTurmasEnsinoBasico(CoreData.DataRows.Try(Dr, "FK_Turma", 0))

                    ' The agrupamento school comes from the class-keyed map. If the class is
                    ' absent from that map, school 0 and an empty name remain.
                    If DicEscolasAgrupamento.ContainsKey(CoreData.DataRows.Try(Dr, "FK_Turma", 0)) Then
                        IDEscolaAgr = DicEscolasAgrupamento(CoreData.DataRows.Try(Dr, "FK_Turma", 0)).Pk_EscolaAgrupamento
                        NomeEscolaAgr = DicEscolasAgrupamento(CoreData.DataRows.Try(Dr, "FK_Turma", 0)).NomeEscola
                    End If

                    SiglaAbreviaturaTurma = Turma.Designacao

                ElseIf EscolaUsaGalmelioProfissional AndAlso
                    CoreData.DataRows.Try(Of Boolean)(Dr, GalmelioDal.DALSASE.Candidatura.Columns.MatriculaGalmelioProfissional, False) AndAlso
                    DicTurmasProf.ContainsKey(CoreData.DataRows.Try(Dr, "FK_Turma", 0)) Then

                    ' Here the school comes from the vocational class's own Fk_EscolaAgrupamento.
                    ' That id is kept only when DicEscolasAgr has a name for it; otherwise the
                    ' defaults stay.
                    Dim TurmaProf As BriteRix.DAL.Turma = DicTurmasProf(CoreData.DataRows.Try(Dr, "FK_Turma", 0))

                    If DicEscolasAgr.ContainsKey(TurmaProf.Fk_EscolaAgrupamento) Then
                        IDEscolaAgr = TurmaProf.Fk_EscolaAgrupamento
                        NomeEscolaAgr = DicEscolasAgr(TurmaProf.Fk_EscolaAgrupamento)
                    End If

                    SiglaAbreviaturaTurma = TurmaProf.Designacao

                Else

                    ' This is the fallback for rows whose class is in neither map, such as rows
                    ' with Fk_Turma 0. The class label is then the NomeTurma column stored on the
                    ' candidatura row itself.
                    SiglaAbreviaturaTurma = CType(Dr("NomeTurma"), String)

                End If

                ' Rows whose FK_Ano has no NomeAnoEscolar keep empty SiglaAbreviaturaAno and
                ' NomeAnoAreviado.
                If DicNomesAnosEscolares.ContainsKey(Dr.Item("FK_Ano")) Then

                    Dim pk_nomeAno As GalmelioDal.DALIDENT.NomeAnoEscolar = DicNomesAnosEscolares.Item(Dr.Item("FK_Ano"))


                    ' A row with both a class and an enrolment, whose class matched one of levels
                    ' 6 to 13 in the first loop, takes its year label and NumeroCicloEnsino from
                    ' the packed value. Every other row labels the year from the school year
                    ' itself.
                    If (CInt(Dr.Item("FK_Turma")) <> 0 And CInt(Dr.Item("FK_Matricula")) <> 0) Then

                        If DicIdTurmaCicloEnsino.ContainsKey(Dr.Item("FK_Turma")) Then
                            Dim buffer As String = DicIdTurmaCicloEnsino.Item(Dr.Item("FK_Turma"))
                            ' For example, "OP-II#11" splits into "OP-II" and "11", giving
                            ' SiglaAbreviaturaAno "OP-II" and NumeroCicloEnsino 11.
                            Dim StringSplitted = Split(buffer, "#")
                            SiglaAbreviaturaAno = StringSplitted(0)
                            NumeroCicloEnsino = CInt(StringSplitted(1))
                        Else
                            ' Years whose Fk_NivelEnsino is 1 to 5 show their Designacao, and any
                            ' other level shows NomeAbreviadoParaTurma. NumeroCicloEnsino stays 0
                            ' on this path.
                            Select Case pk_nomeAno.Fk_NivelEnsino
                                Case 1, 2, 3, 4, 5
                                    SiglaAbreviaturaAno = pk_nomeAno.Designacao
                                Case Else
                                    SiglaAbreviaturaAno = pk_nomeAno.NomeAbreviadoParaTurma
                            End Select
                        End If
                    Else
                        Select Case pk_nomeAno.Fk_NivelEnsino
                            Case 1, 2, 3, 4, 5
                                SiglaAbreviaturaAno = pk_nomeAno.Designacao
                            Case Else
                                SiglaAbreviaturaAno = pk_nomeAno.NomeAbreviadoParaTurma
                        End Select
                    End If
                    ' This is set for every year that was found, whichever branch ran above. It is
                    ' later copied to the DTO's NomeAbreviadoTurma.
                    NomeAnoAreviado = pk_nomeAno.NomeAbreviadoParaTurma

                End If


                If DicEscaloes.ContainsKey(Dr.Item("FK_Escalao")) Then

                    Dim pk_Escalao As GalmelioDal.DALSASE.Escalo = DicEscaloes.Item(Dr.Item("FK_Escalao"))
                    ' An escalão still flagged IsNew keeps the "<S/D>" default label, even though
                    ' its id is passed to the DTO.
                    If Not (pk_Escalao.IsNew) Then
                        SiglaAbreviaturaEscalao = pk_Escalao.Abreviatura
                    End If

                End If


                ' Rows whose student was not loaded are left out of the result altogether. The
                ' class and year work above has already been done for them.
                If Not DicAlunos.ContainsKey(Dr.Item("FK_Aluno")) Then
                    Continue For
                End If

                Dim pk_Aluno As GalmelioDal.DALIDENT.IdentAluno = DicAlunos.Item(Dr.Item("FK_Aluno"))

                Dim NFiscal As String = ""
                ' The empty NFiscal and the fixed default date are what the DTO receives when the
                ' student record has no value for them.
                Dim DataNascimento As New Date(1900, 1, 1)

                If pk_Aluno.NFiscalHasValue Then NFiscal = pk_Aluno.NFiscal
                If pk_Aluno.NascimentoHasValue Then DataNascimento = pk_Aluno.Nascimento.Date()

                Dim NaoAtribuirAse As Boolean = False
                Dim EscalaoAbonoFamilia As Integer = 0
                Dim MatriculaGalmelioAlunos As Boolean = True
                Dim MatriculaProf As Boolean = False
                Dim MatriculaEFA As Boolean = False

                ' The flag columns are read with explicit DBNull checks. MatriculaGalmelioAlunos
                ' defaults to True, while the other two enrolment flags default to False.
                If Dr.Item("NaoAtribuirAse") IsNot DBNull.Value Then NaoAtribuirAse = Dr.Item("NaoAtribuirAse")
                If Dr.Item("EscAbonoFamilia") IsNot DBNull.Value Then EscalaoAbonoFamilia = Dr.Item("EscAbonoFamilia")
                If Dr.Item("MatriculaGalmelioAlunos") IsNot DBNull.Value Then MatriculaGalmelioAlunos = Dr.Item("MatriculaGalmelioAlunos")
                If Dr.Item("MatriculaGalmelioProfissional") IsNot DBNull.Value Then MatriculaProf = Dr.Item("MatriculaGalmelioProfissional")
                If Dr.Item("MatriculaGalmelioEFA") IsNot DBNull.Value Then MatriculaEFA = Dr.Item("MatriculaGalmelioEFA")


                ' Arguments are positional and must follow the DTOCandidatura constructor order.
                ' FK_Ano appears twice: in the year slot and again right after FK_Turma. Missing
                ' columns fall back to 0, False or "" through DataRows.Try.
                Dim pk_Candidatura As New TalroZo.DALDTOsSASE.DTOCandidatura( _
                    CoreData.DataRows.Try(Dr, "PK_Candidatura", 0), _
                    CoreData.DataRows.Try(Dr, "FK_Matricula", 0), _
                    CoreData.DataRows.Try(Dr, "FK_Aluno", 0), _
                    pk_Aluno.NumeroProcesso, _
                    pk_Aluno.Nome, _
                    IDEscolaAgr, _
                    NomeEscolaAgr, _
                    CoreData.DataRows.Try(Dr, "FK_Ano", 0), _
                    SiglaAbreviaturaAno, _
                    CoreData.DataRows.Try(Dr, "FK_Turma", 0), _
                    CoreData.DataRows.Try(Dr, "FK_Ano", 0), _
                    SiglaAbreviaturaTurma, _
                    NumeroCicloEnsino, _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "Repetente", False), _
                    CoreData.DataRows.Try(Dr, "FK_Escalao", 0), _
                    SiglaAbreviaturaEscalao, _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "MudouEscalaoManual", False), _
                    CoreData.DataRows.Try(Of Double)(Dr, "ValorCapitacao", 0), _
                    CoreData.DataRows.Try(Dr, "NumeroElementosAgregado", 0), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "FichaIncompleta", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "ALunoNEE", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "EmprestimoLivros", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "SemLivros", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "Institucionalizado", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "RSI", False), _
                    CoreData.DataRows.Try(Of Boolean)(Dr, "TemIrmaos", False), _
                    CoreData.DataRows.Try(Of String)(Dr, "Observacoes", ""), _
                    CoreData.DataRows.Try(Dr, "AnoLectivo", 0),
                    NaoAtribuirAse, _
                    EscalaoAbonoFamilia, _
                    NFiscal, _
                    MatriculaGalmelioAlunos, _
                    MatriculaProf, _
                    MatriculaEFA, _
                    DataNascimento.Date)


                ' NomeAbreviadoTurma, Residencia and IdCodigoPostal are set after construction.
                ' The last two come from the student record, not from the candidatura row.
                pk_Candidatura.NomeAbreviadoTurma = NomeAnoAreviado
                pk_Candidatura.Residencia = pk_Aluno.Residencia
                pk_Candidatura.IdCodigoPostal = pk_Aluno.Id_Codigo_Postal

                ListaCandidaturas.Add(pk_Candidatura)

            Next

            ' The returned order is decided by ComparadorDTOListasCandidaturas, not by the order
            ' of the query.
            ListaCandidaturas.Sort(New TalroZo.DALDTOsSASE.ComparadorDTOListasCandidaturas)
            Return ListaCandidaturas

        End Function

        ''' <summary>
        ''' Devolve uma lista (List(Of DTOGenericoComboBoxListas)) de escolas com candidaturas
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="AnoLectivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaEscolasCandidaturasAnoLectivo(IDEscola As Integer, AnoLectivo As Integer) As List(Of TalroZo.DALDTOs.DTOGenericoComboBoxListas)
            ' Returns one entry per distinct school reached from the classes that have
            ' candidaturas. Unlike the first query in this document, this grouping does not
            ' exclude Fk_Turma 0.
            Dim ListaEscolas As New List(Of TalroZo.DALDTOs.DTOGenericoComboBoxListas)
            Dim DaEscola As New GLOBAL_.EscolaService

            Dim DsCandidaturas = DB.Select(Aggregate.GroupBy(Candidatura.Fk_TurmaColumn, "IDTurma"), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.Fk_EscolaColumn), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.AnoLectivoColumn)).From(Candidatura.Schema) _
                               .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

            Dim ListaEscolasCandidaturas As New List(Of Integer)

            For Each drCandidaturas As DataRow In DsCandidaturas.Tables(0).Rows

                Dim IDEscolaEnsino As Integer = 0
                Dim NomeEscola As String = ""

                ' Each class is loaded by primary key, one query per grouped row. An id with no
                ' row leaves IsNew True and maps to school 0 with the name "<Sem Escola>".
                Dim Turma As New GalmelioDal.DALENSINOBASICO.Turma(CType(drCandidaturas("IDTurma"), Integer))
                If Not Turma.IsNew Then
                    IDEscolaEnsino = Turma.Fk_Escola
                    NomeEscola = DaEscola.DaNomeEscolaPelaTurma(Turma.Pk_Turma)
                Else
                    IDEscolaEnsino = 0
                    NomeEscola = "<Sem Escola>"
                End If

                ' ListaEscolasCandidaturas records every school id seen. The first class found for
                ' a school sets its name, and later classes of the same school add nothing. The
                ' list can hold repeats, but only membership is ever tested.
                If Not ListaEscolasCandidaturas.Contains(IDEscolaEnsino) Then

                    ListaEscolas.Add(New TalroZo.DALDTOs.DTOGenericoComboBoxListas(IDEscolaEnsino, NomeEscola))

                End If

                ListaEscolasCandidaturas.Add(IDEscolaEnsino)

            Next
            ' Final order comes from ComparadorDTOGenericoComboBoxListas, so the order of
            ' insertion above does not matter.
            ListaEscolas.Sort(New TalroZo.DALDTOsSASE.ComparadorDTOGenericoComboBoxListas)

            Return ListaEscolas

        End Function

        ''' <summary>
        ''' Devolve uma lista (List(Of DTOGenericoComboBoxListas)) de escolas com candidaturas filtrada pelo ano de ensino
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="AnoLectivo"></param>
        ''' <param name="ListaIDsCicloEnsino"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' Usdo pelo Galmelio-me para determinar a lista de escolas do dropdown no formulário de Candidaturas
        ''' </remarks>
        Public Function DaListaEscolasCandidaturasAnoLectivo(IDEscola As Integer, AnoLectivo As Integer, ListaIDsCicloEnsino As List(Of Integer), UsaGalmelioAlunos As Boolean, UsaGalmelioProfissional As Boolean) As List(Of TalroZo.DALDTOs.DTOGenericoComboBoxListas)
            ' Uses the same grouping as the overload above. Each class id is then looked up in the
            ' basic-education tables, the vocational tables, or both, according to the two flags.
            ' An optional filter on teaching-level ids narrows the classes. With both flags False,
            ' the result is empty.
            Dim ListaEscolas As New List(Of TalroZo.DALDTOs.DTOGenericoComboBoxListas)
            Dim DaEscola As New GLOBAL_.EscolaService
            Dim daUtil = New GLOBAL_.UtilService

            Dim DsCandidaturas = DB.Select(Aggregate.GroupBy(Candidatura.Fk_TurmaColumn, "IDTurma"), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.Fk_EscolaColumn), Aggregate.GroupBy(GalmelioDal.DALSASE.Candidatura.AnoLectivoColumn)).From(Candidatura.Schema) _
                               .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet


            'Novo metodo para a tabela dicEscolas
            Dim daEscolaAgrupamento As New GLOBAL_.EscolaService
            ' School names come from one id-to-name map built once, rather than from a lookup per
            ' class. An id missing from the map gives an empty name.
            Dim Dicescolas = daEscolaAgrupamento.DaDicIdNomeEscolaAgrupamento()

            Dim ListaEscolasCandidaturas As New List(Of Integer)

            For Each drCandidaturas As DataRow In DsCandidaturas.Tables(0).Rows

                ' The value -1 marks a class that is filtered out or left to the other branch. It
                ' is recorded in ListaEscolasCandidaturas but never added to the result.
                Dim IDEscolaEnsino As Integer = 0
                Dim NomeEscola As String = ""

                If UsaGalmelioAlunos Then
                    Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(CType(drCandidaturas("IDTurma"), Integer))
                    If Not turma.IsNew Then
                        If ListaIDsCicloEnsino.Count > 0 Then
                            ' The class's level is derived from its Fk_Ano through
                            ' DaIDNivelEnsinoPeloIDAno. For example, with ListaIDsCicloEnsino
                            ' holding 2 and 3, a class whose year maps to level 4 gets -1 and is
                            ' skipped.
                            If ListaIDsCicloEnsino.Contains(daUtil.DaIDNivelEnsinoPeloIDAno(turma.Fk_Ano)) Then
                                IDEscolaEnsino = turma.Fk_Escola
                                NomeEscola = CoreCollections.Dictionaries.Try(Of Integer, String)(Dicescolas, turma.Fk_Escola, "")
                            Else
                                IDEscolaEnsino = -1
                            End If
                        Else
                            IDEscolaEnsino = turma.Fk_Escola
                            NomeEscola = CoreCollections.Dictionaries.Try(Of Integer, String)(Dicescolas, turma.Fk_Escola, "")
                        End If
                    Else
                        IDEscolaEnsino = 0
                        NomeEscola = "<Sem Escola>"
                    End If
                    ' And evaluates both operands here. The -1 test keeps filtered classes out,
                    ' and the Contains test keeps each school id to a single entry.
                    If Not ListaEscolasCandidaturas.Contains(IDEscolaEnsino) And IDEscolaEnsino <> -1 Then
                        ListaEscolas.Add(New TalroZo.DALDTOs.DTOGenericoComboBoxListas(IDEscolaEnsino, NomeEscola))
                    End If
                    ListaEscolasCandidaturas.Add(IDEscolaEnsino)
                End If

                ' This branch runs after the basic-education branch with the same class id. With
                ' both flags set, one id can reach a school through each table. The shared
                ' ListaEscolasCandidaturas stops a school id found by both branches from being
                ' added twice.
                If UsaGalmelioProfissional Then

                    Dim turma = New BriteRix.DAL.Turma(CType(drCandidaturas("IDTurma"), Integer))

                    If Not turma.IsNew Then
                        ' As in the branch above, an empty ListaIDsCicloEnsino means no filter, so
                        ' every found vocational class counts.
                        If ListaIDsCicloEnsino.Count = 0 OrElse ListaIDsCicloEnsino.Contains(daUtil.DaIDNivelEnsinoPeloIDAno(turma.Fk_Ano)) Then
                            ' Vocational classes report their school through Fk_EscolaAgrupamento,
                            ' which is looked up in the same Dicescolas map used by the
                            ' basic-education branch.
                            IDEscolaEnsino = turma.Fk_EscolaAgrupamento
                            NomeEscola = CoreCollections.Dictionaries.Try(Of Integer, String)(Dicescolas, turma.Fk_EscolaAgrupamento, "")
                        Else
                            IDEscolaEnsino = -1
                        End If
                    Else
                        ' An id not found in the vocational table adds school 0 "<Sem Escola>"
                        ' only when the basic-education branch did not already handle that id.
                        If UsaGalmelioAlunos Then
                            IDEscolaEnsino = -1
                        Else
                            IDEscolaEnsino = 0
                            NomeEscola = "<Sem Escola>"
                        End If
                    End If
                    ' The same uniqueness and -1 rules apply as in the basic-education branch, so
                    ' each branch can add a given school id only if neither has added it before.
                    If Not ListaEscolasCandidaturas.Contains(IDEscolaEnsino) And IDEscolaEnsino <> -1 Then
                        ListaEscolas.Add(New TalroZo.DALDTOs.DTOGenericoComboBoxListas(IDEscolaEnsino, NomeEscola))
                    End If
                    ListaEscolasCandidaturas.Add(IDEscolaEnsino)
                End If

            Next
            ListaEscolas.Sort(New TalroZo.DALDTOsSASE.ComparadorDTOGenericoComboBoxListas)

            Return ListaEscolas

        End Function

#End Region

    End Class
End Namespace
