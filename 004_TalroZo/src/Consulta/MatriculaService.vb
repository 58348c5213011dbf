' Looks up a student's registrations (matrículas) for one school year across three data layers and
' returns them as small DTOs, school ids, MISI school codes, class tables, student details or the
' subject matrix of one registration. Regular teaching uses the unqualified DB, Matricula and
' Turma types, professional teaching uses the DAL alias, and recurrent teaching uses
' GalmelioRecorrenteDAL. Most methods take a teaching type, or ePro/eRec flags, and branch to a
' query written separately for each layer, because the three schemas use the same table names in
' different namespaces. DaListaMatriculasAnoDiversosTipos merges the per-type lists,
' DaIDsEscolasDosAlunosNoAnoLetivo builds on it, and DaCodigosEscolaMISIDosAlunosNoAnoLetivo
' builds on that. The class holds no fields, so each call is independent and reads straight from
' the database.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports DAL = BriteRix.DAL

Namespace Consulta
    ''' <summary>
    ''' Only GetIdTurma is Shared; every other method needs an instance, although none of them reads
    ''' or writes instance state.
    ''' </summary>
    Public Class MatriculaService

#Region "Regular"

        ''' <summary>
        ''' One registration row as produced by the per-type loaders. Which fields get filled
        ''' depends on the loader: the recurrent loader leaves IDSituacao at 0, only the regular
        ''' loader sets Transita, and UID stays 0 unless the list passes through
        ''' DaListaMatriculasAnoDiversosTipos.
        ''' </summary>
        Public Class DadosMatriculasAlunosAno
            Public Property IDMatricula As Integer
            Public Property IDTurma As Integer
            Public Property AnoTurmaDesignacao As String
            Public Property TipoEnsino As Enumeracoes.TiposEnsino
            Public Property AnoLetivo As Integer
            Public Property DataMatricula As Date
            ''' <summary>
            ''' Numbered 1 to n by position after the lists of all requested types are merged. It
            ''' gives each row its own key even when two rows share IDMatricula. That happens
            ''' because the loaders use DISTINCT over several columns, so one registration in two
            ''' classes yields two rows.
            ''' </summary>
            Public Property UID As Integer

            ''' <summary>
            ''' The regular loader stores the registration's Fk_Nivel here, while the professional
            ''' and recurrent loaders store the class's Fk_Ano. The same number can therefore come
            ''' from different columns depending on TipoEnsino.
            ''' </summary>
            Public Property IDAno As Integer
            Public Property IDSituacao As Integer
            Public Property Escalao As String
            ''' <summary>
            ''' True when the registration's TransitaExtenso, upper-cased, is TRANSITA or APROVADO.
            ''' Only the regular loader computes it, so it stays False for the other types.
            ''' </summary>
            Public Property Transita As Boolean
        End Class

        ''' <summary>
        ''' Flat summary of one registration, filled by GetStudentDetails. Processo is read from the
        ''' identity record of AlunoId after the type-specific fields are set.
        ''' </summary>
        Public Class StudentDetail

            Public Property MatriculaId As Integer
            Public Property AlunoId As Integer
            Public Property TurmaId As Integer
            Public Property AnoLectivo As Integer
            Public Property Processo As Integer
            Public Property AnoId As Integer
            Public Property DataMatricula As Date

        End Class

        ''' <summary>
        ''' One subject line of a registration's curriculum, built by GetDisciplinasMatricula.
        ''' Tempos and Horas are computed differently per type; see the branches there. Professores
        ''' maps teacher id to name for the active teachers of the row's shift.
        ''' </summary>
        Public Class MatrizAluno
            Public Property DisciplinaId As Integer
            Public Property GrupoOpcaoDisciplinarId As Integer
            Public Property Disciplina As String
            Public Property Tempos As Double
            Public Property Horas As Double
            Public Property Turno As Integer
            Public Property Professores As Dictionary(Of Integer, String)

            ''' <summary>
            ''' é necessário para visualizar horário anual somente
            ''' </summary>
            Public Property LinhaMatriculaId As Integer

            ''' <summary>
            ''' é necessário para visualizar horário anual somente
            ''' </summary>
            Public Property OfertaCurricularId As Integer
        End Class


#End Region


#Region "Metodos Plublicos"

        ''' <summary>
        ''' Dispatches on epro alone: true goes to the professional data layer and false to the
        ''' unqualified one. There is no recurrent branch in this method.
        ''' </summary>
        Public Function DaPkMatricula(idAluno As Integer, anolectivo As Integer, epro As Boolean) As Integer
            If epro Then
                Return DaPKMatriculaPro(idAluno, anolectivo)
            Else
                Return CarregaIdMatriculaBas(idAluno, anolectivo)
            End If
        End Function

#End Region


#Region "METODOS INTERNOS"
        Private Function CarregaIdMatriculaBas(idAluno As Integer, anolectivo As Integer) As Integer

            ' Joins each registration directly to its class through Matricula.Fk_Turma and keeps
            ' the given year and student. It drops registrations whose situation is 7 and sorts by
            ' DataMatricula descending, so ExecuteScalar, which reads the first column of the
            ' first row, returns the key of the most recent registration.
            Return DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema).
                         InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                         Where(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                         And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                         And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).
                         OrderDesc(Matricula.Columns.DataMatricula).
                         ExecuteScalar(Of Integer)
        End Function

        Private Function DaPKMatriculaPro(pkAluno As Integer, anolectivo As Integer) As Integer

            ' Reaches the class through the registration lines, shift offer and curricular offer,
            ' the same path the other professional queries use. DISTINCT leaves one key per
            ' registration. With no ORDER BY, the database decides which of several matching
            ' registrations comes first, and no situation filter is applied.
            Return DAL.DB.Select("distinct " & DAL.Matricula.Columns.Pk_Matricula).From(DAL.Matricula.Schema).
                        InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                        InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                        Where(DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                        And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                        ExecuteScalar(Of Integer)
        End Function


        ''' <summary>
        ''' Builds one DadosMatriculasAlunosAno per distinct combination of registration, class,
        ''' date, year, designation, escalão and line situation for the student in the professional
        ''' data layer. Lines in situation 5 or 6 are left out. Example: registration 50 with lines
        ''' in situations 1 and 2 for the same class gives two entries.
        ''' </summary>
        Private Function DaVariasMatriculasPro(pkAluno As Integer, anolectivo As Integer) As List(Of DadosMatriculasAlunosAno)
            Dim lista As New List(Of DadosMatriculasAlunosAno)
            ' Every row of the DISTINCT result becomes one list entry, so the columns selected
            ' here decide how many entries a registration produces.
            Dim dTable As DataTable = DAL.DB.Select("distinct " & DAL.Matricula.Columns.Pk_Matricula, DAL.Turma.Columns.Pk_Turma,
                                                 DAL.Matricula.Columns.DataMatricula,
                                                 DAL.Turma.Columns.Fk_Ano, DAL.Turma.Columns.Designacao, DAL.Matricula.Columns.EscalaoAse, DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).From(DAL.Matricula.Schema).
                        InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                        InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                        Where(DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                        And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                        And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(5, 6).ExecuteDataSet().Tables(0)
            ' Fixed map from class year key to the label placed before the class name. Only 14, 15
            ' and 16 are present, so every selected row must have Fk_Ano among them for the
            ' indexer lookup below to succeed.
            Dim dec As New Dictionary(Of Integer, String)
            dec.Add(14, "10º")
            dec.Add(15, "11º")
            dec.Add(16, "12º")

            For Each _R As DataRow In dTable.Rows
                Dim idMatricula As Integer = DataRows.Try(_R, DAL.Matricula.Columns.Pk_Matricula, 0)
                Dim iSit As Integer = DataRows.Try(_R, DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                Dim designacao As String = DataRows.Try(_R, DAL.Turma.Columns.Designacao, "")
                ' A null DataMatricula is replaced with today's date.
                Dim dataMatri As Date = DataRows.Try(_R, DAL.Matricula.Columns.DataMatricula, Now.Date)
                Dim ano As Integer = DataRows.Try(_R, DAL.Turma.Columns.Fk_Ano, 0)
                ' Example: Fk_Ano 15 and designation "B" give "11º -  B", with two spaces after
                ' the hyphen.
                Dim designacaoExt As String = dec(ano) & " -  " & designacao
                Dim idTurma = DataRows.Try(_R, DAL.Turma.Columns.Pk_Turma, 0)
                Dim escalao As String = DataRows.Try(_R, DAL.Matricula.Columns.EscalaoAse)
                ' TipoEnsino is fixed to Profissional; Transita and UID keep their defaults.
                lista.Add(New DadosMatriculasAlunosAno With {.AnoLetivo = anolectivo, .AnoTurmaDesignacao = designacaoExt, .DataMatricula = dataMatri, .IDMatricula = idMatricula, .IDTurma = idTurma, .IDSituacao = iSit,
                                                             .TipoEnsino = Enumeracoes.TiposEnsino.Profissional, .IDAno = ano, .Escalao = escalao})
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Same shape as the professional loader but against GalmelioRecorrenteDAL, and it is
        ''' Public. It applies no line-situation filter and selects no situation column, so
        ''' IDSituacao stays 0. The 14/15/16 label map is repeated below with the same requirement
        ''' that each row's Fk_Ano be one of those keys.
        ''' </summary>
        Public Function DaPKMatriculaRecorrente(pkAluno As Integer, anolectivo As Integer) As List(Of DadosMatriculasAlunosAno)
            Dim lista As New List(Of DadosMatriculasAlunosAno)
            Dim dTable As DataTable = GalmelioRecorrenteDAL.DAL.DB.Select("distinct " & GalmelioRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula, GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma,
                                                 GalmelioRecorrenteDAL.DAL.Matricula.Columns.DataMatricula,
                                                 GalmelioRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao, GalmelioRecorrenteDAL.DAL.Matricula.Columns.EscalaoAse).
                    From(GalmelioRecorrenteDAL.DAL.Matricula.Schema).
                InnerJoin(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn, GalmelioRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn).
                InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(GalmelioRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
                        Where(GalmelioRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                        And(GalmelioRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
            Dim dec As New Dictionary(Of Integer, String)
            dec.Add(14, "10º")
            dec.Add(15, "11º")
            dec.Add(16, "12º")

            For Each _R As DataRow In dTable.Rows
                Dim idMatricula As Integer = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula, 0)
                Dim designacao As String = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao, "")
                Dim dataMatri As Date = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Matricula.Columns.DataMatricula, Now.Date)
                Dim ano As Integer = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, 0)
                Dim designacaoExt As String = dec(ano) & " -  " & designacao
                Dim idTurma = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, 0)
                Dim escalao As String = DataRows.Try(_R, GalmelioRecorrenteDAL.DAL.Matricula.Columns.EscalaoAse)
                ' TipoEnsino is fixed to Recorrente, which is what lets
                ' DaIDsEscolasDosAlunosNoAnoLetivo and similar callers tell these rows apart.
                lista.Add(New DadosMatriculasAlunosAno With {.AnoLetivo = anolectivo, .AnoTurmaDesignacao = designacaoExt, .DataMatricula = dataMatri, .IDMatricula = idMatricula, .IDTurma = idTurma, .TipoEnsino = Enumeracoes.TiposEnsino.Recorrente, .IDAno = ano, .Escalao = escalao})
            Next
            Return lista
        End Function

        Private Function DaVariasMatriculasRegular(pkAluno As Integer, anolectivo As Integer) As List(Of DadosMatriculasAlunosAno)
            Dim lista As New List(Of DadosMatriculasAlunosAno)
            ' Selects Matricula.Fk_Nivel under the alias FK_AnoAluno next to the class's Fk_Ano,
            ' so each row carries both the registration's level and the class year. The joins
            ' match the other loaders, and no situation filter is applied, so lines in every
            ' situation count.
            Dim dTable As DataTable = DB.Select("distinct " & Matricula.Fk_NivelColumn.QualifiedName & " FK_AnoAluno", Matricula.Columns.Pk_Matricula, Turma.Columns.Pk_Turma,
                                                 Matricula.Columns.DataMatricula, Matricula.Columns.Fk_SituacaoDaMatricula,
                                                 Turma.Columns.Fk_Ano, Turma.Columns.Designacao, Matricula.Columns.EscalaoAse, Matricula.Columns.TransitaExtenso).
                    From(Matricula.Schema).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                        Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                        And(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
            ' Year labels here come from the NomeAnoEscolar table for exactly the distinct class
            ' years in the result, not from a fixed map. Any year present in that table gets its
            ' stored designation, and every row's year must be found there for the lookup below.
            Dim dec As Dictionary(Of Integer, String) = GetAnosEscolaresRegular(DataTables.Distinct(dTable, Turma.Columns.Fk_Ano))
            For Each _R As DataRow In dTable.Rows
                Dim idMatricula As Integer = DataRows.Try(_R, Matricula.Columns.Pk_Matricula, 0)
                Dim dataMatri As Date = DataRows.Try(_R, Matricula.Columns.DataMatricula, Now.Date)
                Dim ano As Integer = DataRows.Try(_R, Turma.Columns.Fk_Ano, 0)
                Dim designacao As String = DataRows.Try(_R, Turma.Columns.Designacao, "")
                Dim idTurma = DataRows.Try(_R, Turma.Columns.Pk_Turma, 0)
                Dim idSit As Integer = DataRows.Try(_R, Matricula.Columns.Fk_SituacaoDaMatricula, 0)
                Dim designacaoExt As String = dec(ano) & " -  " & designacao
                Dim escalao As String = DataRows.Try(_R, Matricula.Columns.EscalaoAse)
                Dim Transita As String = DataRows.Try(_R, Matricula.Columns.TransitaExtenso)
                ' Example: a TransitaExtenso of "aprovado" is upper-cased to "APROVADO" and yields
                ' True.
                Dim Transita_ = Lists.IsIn(Transita.ToUpper(), "TRANSITA", "APROVADO")
                ' IDAno comes from the FK_AnoAluno alias, the registration's level, while the
                ' label prefix uses the class year through dec.
                lista.Add(New DadosMatriculasAlunosAno With {.AnoLetivo = anolectivo, .AnoTurmaDesignacao = designacaoExt, .DataMatricula = dataMatri, .IDMatricula = idMatricula, .IDTurma = idTurma, .IDSituacao = idSit,
                                                             .TipoEnsino = Enumeracoes.TiposEnsino.Regular, .IDAno = DataRows.Try(_R, "FK_AnoAluno", 0), .Escalao = escalao, .Transita = Transita_})
            Next
            Return lista
        End Function

        Private Function GetAnosEscolaresRegular(lAnos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            ' Loads the NomeAnoEscolar rows whose key is in lAnos and maps each key to its
            ' Designacao. Keys not found in the table are absent from the result.
            Dim Anos As GalmelioDal.DALIDENT.NomeAnoEscolarCollection = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.NomeAnoEscolar.Schema).Where(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(lAnos).ExecuteAsCollection(Of GalmelioDal.DALIDENT.NomeAnoEscolarCollection)()
            Return Anos.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(y) y.Designacao)
        End Function

        ''' <summary>
        ''' The returned DataTable has different columns per branch, so callers must read it
        ''' according to the flags they passed, and ePro wins over eRec. Professional returns
        ''' registration key, class key, designation, year and DataMatricula, newest first.
        ''' Recurrent returns class key, designation and year. Regular returns registration key,
        ''' class key, designation and year. pkmatricula is used only by the regular branch, and
        ''' idaluno and anolectivo only by the other two.
        ''' </summary>
        Public Function GetListaTurmas(pkmatricula As Integer, ePro As Boolean, eRec As Boolean, idaluno As Integer, anolectivo As Integer) As DataTable
            If ePro Then
                Return DAL.DB.Select("DISTINCT " & DAL.LinhaMatricula.Columns.Fk_Matricula, DAL.OfertaCurricular.Columns.Fk_Turma, DAL.Turma.Columns.Designacao, DAL.Turma.Columns.Fk_Ano, DAL.Matricula.Columns.DataMatricula).From(DAL.LinhaMatricula.Schema).
                InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                    InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn).
                       Where(DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(idaluno).
                        And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).OrderDesc(DAL.Matricula.Columns.DataMatricula).ExecuteDataSet().Tables(0)
            ElseIf eRec Then
                ' The class key is selected under the alias FK_Turma. No registration column is
                ' selected, so each distinct class appears once.
                Return GalmelioRecorrenteDAL.DAL.DB.Select("DISTINCT " & GalmelioRecorrenteDAL.DAL.Turma.Columns.Pk_Turma & " FK_Turma", GalmelioRecorrenteDAL.DAL.Turma.Columns.Designacao, GalmelioRecorrenteDAL.DAL.Turma.Columns.Fk_Ano).From(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Schema).
                InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(GalmelioRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
                       InnerJoin(GalmelioRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).
                       Where(GalmelioRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(idaluno).
                        And(GalmelioRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).
                   ExecuteDataSet().Tables(0)
            Else
                ' Filters on the lines of pkmatricula alone, so every class holding a line of that
                ' registration is listed, whatever its school year.
                Return DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula, OfertaCurricular.Columns.Fk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Ano).From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                       Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula).
                        ExecuteDataSet().Tables(0)


            End If

        End Function

        ''' <summary>
        ''' isPro picks which data layer's Matricula is loaded by key. Both expose AlunoComNEE, and
        ''' the path after the early return serves every non-professional case.
        ''' </summary>
        Function GetAlunoNEE(pkMatricula As Integer, isPro As Boolean) As Boolean
            If isPro Then
                Dim mat As New DAL.Matricula(pkMatricula)
                Return mat.AlunoComNEE

            End If
            Dim mat_ As New Matricula(pkMatricula)
            Return mat_.AlunoComNEE
        End Function


        ''' <summary>
        ''' Loads the requested types in a fixed order (professional, recurrent, then regular)
        ''' whatever their order in tipo, then numbers the merged list. Each type is tested once
        ''' with Contains, so duplicates in tipo do not load a type twice. An empty array yields an
        ''' empty list.
        ''' </summary>
        Public Function DaListaMatriculasAnoDiversosTipos(idAluno As Integer, anolectivo As Integer, tipo As Enumeracoes.TiposEnsino()) As List(Of DadosMatriculasAlunosAno)
            Dim lista As New List(Of DadosMatriculasAlunosAno)
            If tipo.Contains(Enumeracoes.TiposEnsino.Profissional) Then lista.AddRange(DaVariasMatriculasPro(idAluno, anolectivo))
            If tipo.Contains(Enumeracoes.TiposEnsino.Recorrente) Then lista.AddRange(DaPKMatriculaRecorrente(idAluno, anolectivo))
            If tipo.Contains(Enumeracoes.TiposEnsino.Regular) Then lista.AddRange(DaVariasMatriculasRegular(idAluno, anolectivo))
            ' Example: two professional rows and one regular row get UID 1, 2 and 3 in that order.
            Dim oint As Integer = 1
            For Each g In lista
                g.UID = oint
                oint += 1
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Obtém a lista de ID's das escolas ATUAIS dos alunos no ano letivo informado.
        ''' Não considera a "Situação da Matrícula", faz apenas um "ponto de situação" a uma data futura ou passada.
        ''' </summary>
        ''' <param name="idsAlunos"></param>
        ''' <param name="anoLetivo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaIDsEscolasDosAlunosNoAnoLetivo(ByVal idsAlunos As IEnumerable(Of Integer), ByVal anoLetivo As Integer) As List(Of Integer)

            ' Every early exit returns this same empty list, so callers get a list rather than
            ' Nothing.
            Dim ids = New List(Of Integer)

            ' A Nothing input returns before any subsystem check or query.
            If idsAlunos Is Nothing Then
                Return ids
            End If

            ' Only Regular and Profissional can be added here, so recurrent registrations are
            ' never loaded by this method.
            Dim tiposEnsino As New List(Of Enumeracoes.TiposEnsino)
            If SubSistema.TemRegular() Then tiposEnsino.Add(Enumeracoes.TiposEnsino.Regular)
            If SubSistema.TemProfissional() Then tiposEnsino.Add(Enumeracoes.TiposEnsino.Profissional)

            ' When neither subsystem is active, no query runs.
            If tiposEnsino.Count = 0 Then
                Return ids
            End If

            'Reunir as turmas de cada aluno em tiposEnsino no anoletivo
            Dim tipos = tiposEnsino.ToArray
            ' Each distinct student is loaded separately through
            ' DaListaMatriculasAnoDiversosTipos, one set of queries per student and type. The
            ' results are flattened into one list.
            Dim llmat = idsAlunos.Distinct.SelectMany(Function(n) DaListaMatriculasAnoDiversosTipos(n, anoLetivo, tipos)).ToList

            '1. Regime Regular
            'Reunir ids de turmas neste regime em que estão inscritos
            Dim llmatr As List(Of Integer) = (From z In llmat Where z.TipoEnsino = Enumeracoes.TiposEnsino.Regular AndAlso z.IDTurma > 0 Select z.IDTurma).Distinct.ToList
            'Se achou turmas
            If llmatr.Any Then
                ' Reads Fk_Escola of the regular classes found, skipping null values, and adds the
                ' distinct schools. Class ids were already restricted to positive values, so rows
                ' whose class read as 0 are not queried.
                ids.AddRange(DataTables.Distinct(DB.Select(Turma.Columns.Fk_Escola).From(Turma.Schema).Where(
                    Turma.Columns.Pk_Turma).In(llmatr).And(Turma.Columns.Fk_Escola).IsNotNull.ExecuteDataSet.Tables(0),
                                 Turma.Columns.Fk_Escola)
                             )
            End If

            '2. Regime Profissional
            Dim llmatp As List(Of Integer) = (From z In llmat Where z.TipoEnsino = Enumeracoes.TiposEnsino.Profissional AndAlso z.IDTurma > 0 Select z.IDTurma).Distinct.ToList
            'Se achou turmas
            If llmatp.Any Then
                ' The professional schema keeps the school in Fk_EscolaAgrupamento, so that column
                ' is read instead. The final return filters both sets to positive ids and
                ' de-duplicates them together, so a school reached through both types appears
                ' once.
                ids.AddRange(DataTables.Distinct(DAL.DB.Select(DAL.Turma.Columns.Fk_EscolaAgrupamento).From(DAL.Turma.Schema).Where(
                    DAL.Turma.Columns.Pk_Turma).In(llmatp).And(DAL.Turma.Columns.Fk_EscolaAgrupamento).IsNotNull.ExecuteDataSet.Tables(0),
                                 DAL.Turma.Columns.Fk_EscolaAgrupamento)
                             )
            End If

            '3. Regime Recorrente
            'Deixei de atender ao Recorrente e, por hora a escola mãe deverá controlar essas alunas

            Return ids.Where(Function(x) x > 0).Distinct.ToList

        End Function

        ''' <summary>
        ''' Obtém a lista de Códigos de ESCOLA do MISI das escolas ATUAIS dos alunos no ano letivo informado.
        ''' Não considera a "Situação da Matrícula", faz apenas um "ponto de situação" a uma data futura ou passada.
        ''' </summary>
        ''' <param name="idsAlunos">Lista de números de IDENT dos alunos</param>
        ''' <param name="anoLetivo">Ano lectivo vigente.</param>
        ''' <returns>Lista de Códigos MISI de escola de cada inscrição do aluno.</returns>
        ''' <remarks></remarks>
        Public Function DaCodigosEscolaMISIDosAlunosNoAnoLetivo(ByVal idsAlunos As IEnumerable(Of Integer), ByVal anoLetivo As Integer) As List(Of String)

            'Obter IDENT das SEDES do AGRUPAMENTO do ALUNO
            Dim ids = DaIDsEscolasDosAlunosNoAnoLetivo(idsAlunos, anoLetivo)

            ' Returns early so HashEscolaAgrupamento is not called with an empty id list.
            If ids.Any = False Then
                Return New List(Of String)
            End If

            ' Null codes become empty strings, every code is trimmed, and empty or "0" codes are
            ' dropped before de-duplication. Example: " 123 ", "123" and "0" yield the single code
            ' "123".
            Return (From i In EnsinoBasico.UtilService.HashEscolaAgrupamento(ids).Values Select x = If(i.CodigoEscolaMISI, "").Trim
                                              Where x <> "" AndAlso x <> "0").Distinct.ToList

        End Function

        ''' <summary>
        ''' Starts from the given key and fills the rest by type. A value outside the three cases
        ''' leaves AlunoId at 0, and the Processo lookup below still runs with that 0.
        ''' </summary>
        Function GetStudentDetails(matriculaId As Integer, tipoEnsino As Enumeracoes.TiposEnsino) As StudentDetail
            Dim result As New StudentDetail With {.MatriculaId = matriculaId}
            Select Case tipoEnsino
                Case Enumeracoes.TiposEnsino.Profissional
                    Dim matPro As New DAL.Matricula(matriculaId)
                    Dim tm As New DAL.TurmaService
                    ' The class id comes from DAL.TurmaService.DaIDTurmaPelaMatricula, since the
                    ' professional registration reaches its class through its lines. TurmaId is
                    ' then read from the loaded class, not from that call's result.
                    Dim turmaPro As New DAL.Turma(tm.DaIDTurmaPelaMatricula(matriculaId))
                    result.AlunoId = matPro.Fk_Aluno
                    result.TurmaId = turmaPro.Pk_Turma
                    result.AnoLectivo = turmaPro.AnoLectivo
                    result.AnoId = turmaPro.Fk_Ano
                    result.DataMatricula = matPro.DataMatricula
                Case Enumeracoes.TiposEnsino.Recorrente
                    Dim matRec As New GalmelioRecorrenteDAL.DAL.Matricula(matriculaId)
                    Dim tr As New RecorrenteService.Services.TurmaService
                    ' Same pattern for the recurrent layer, using RecorrenteService's TurmaService
                    ' to find the class.
                    Dim turmaRec As New GalmelioRecorrenteDAL.DAL.Turma(tr.DaIDTurmaPelaMatricula(matriculaId))
                    result.AlunoId = matRec.Fk_Aluno
                    result.TurmaId = turmaRec.Pk_Turma
                    result.AnoLectivo = turmaRec.AnoLectivo
                    result.AnoId = turmaRec.Fk_Ano
                    result.DataMatricula = matRec.DataMatricula
                Case Enumeracoes.TiposEnsino.Regular
                    Dim matReg As New Matricula(matriculaId)
                    ' A regular registration stores its class in Fk_Turma, so the class is loaded
                    ' straight from it.
                    Dim turmaReg As New Turma(matReg.Fk_Turma)
                    result.AlunoId = matReg.Fk_Aluno
                    result.TurmaId = matReg.Fk_Turma
                    result.AnoLectivo = turmaReg.AnoLectivo
                    result.DataMatricula = matReg.DataMatricula
                    ' For class years 14, 15 and 16 the registration's own Fk_Nivel is used. For
                    ' any other class year, the level comes from
                    ' EnsinoBasico.MatriculaService.DaNivelDaMatriculaPonderandoAIdade for the
                    ' class's school year.
                    If Lists.IsIn(turmaReg.Fk_Ano, 14, 15, 16) Then
                        result.AnoId = matReg.Fk_Nivel
                    Else
                        result.AnoId = New EnsinoBasico.MatriculaService().DaNivelDaMatriculaPonderandoAIdade(matriculaId, turmaReg.AnoLectivo)
                    End If
            End Select
            ' Runs for every type once AlunoId is known.
            result.Processo = New GalmelioDal.DALIDENT.IdentAluno(result.AlunoId).NumeroProcesso
            Return result
        End Function

        ''' <summary>
        ''' Returns the subject lines of one registration for the given type, excluding lines whose
        ''' situation is 5. CodigoEscolaMISIProfissional matters only in the professional branch,
        ''' and an unknown type returns an empty list.
        ''' </summary>
        Function GetDisciplinasMatricula(matriculaId As Integer, tipoEnsino As Enumeracoes.TiposEnsino, CodigoEscolaMISIProfissional As String) As List(Of MatrizAluno)
            Dim result As New List(Of MatrizAluno)
            ' Converter shared by all branches to read CargaHoraria as a Double, falling back to
            ' 0.
            Dim util As New GLOBAL_.UtilService
            Select Case (tipoEnsino)
                Case Enumeracoes.TiposEnsino.Regular
                    ' Walks from the registration's lines to shift offer, curricular offer,
                    ' curriculum matrix and subject, sorted by the matrix Ordem so subjects come
                    ' out in curriculum order.
                    Using dt = DB.Select(Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina", Disciplina.Pk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                                           MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " GrupoOpcaoId", OfertaCurricular.CargaHorariaSemanalColumn.QualifiedName & " CargaHoraria",
                                           OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " OfertaTurnoId", OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId",
                                           OfertaTurno.NumeroColumn.QualifiedName & " Numero", OfertaCurricular.Fk_TurmaColumn.QualifiedName & " TurmaId", LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " LinhaMatriculaId",
                                           OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId").
               From(LinhaMatricula.Schema).
               InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
               InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
               InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
               InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                              Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId).
                                     And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)

                        ' Both services are created once and reused for every row.
                        Dim pServ = New EnsinoBasico.ProfessorService
                        Dim uServ = New EnsinoBasico.UtilService
                        For Each Row As DataRow In dt.Rows
                            Dim gOpc As Integer = DataRows.Try(Row, "GrupoOpcaoId", 0)
                            Dim oct = DataRows.Try(Row, "OfertaCurricularId", 0)
                            ' Teachers are fetched for the whole curricular offer, so the two
                            ' RemoveAll filters below are what tie the list to this row's shift.
                            ' The fetch runs once per row, even when several rows share an offer.
                            Dim ProfessoresDis As List(Of DTOProfessoresDaDisciplina) = pServ.DaListaProfessoresTurmaDisciplina(oct)
                            'remover professores de outras turmas. Filtrar pela turma
                            ProfessoresDis.RemoveAll(Function(x) x.FK_OfertaTurno <> DataRows.Try(Row, "OfertaTurnoId", 0))
                            'remover inactivos
                            ProfessoresDis.RemoveAll(Function(x) x.Activo = False)
                            'juntar todos os id professores dos calsses em disciplinas grupo opção comuns.
                            Dim llProf = If(ProfessoresDis.Any = False, New List(Of Integer), (From n In ProfessoresDis Select n.FK_Professor).Distinct.ToList)
                            ' The distinct teacher ids become an id-to-name map; an empty id list
                            ' is passed when no teacher is left after filtering.
                            Dim hashProfessores As Dictionary(Of Integer, String) = EnsinoBasico.UtilService.HashNomesProfessores(llProf, True)
                            ' In the regular branch Tempos is the stored weekly load.
                            Dim CargaHoraria As Double = util.TryGetValue(Of Double)(Row("CargaHoraria"), 0)
                            ' Horas is CalculaHoras of that load for the row's class, rounded up,
                            ' so a result of 2.1 becomes 3. The subject name gets the suffix built
                            ' from the option-group id.
                            result.Add(New MatrizAluno() With {.Disciplina = DataRows.Try(Row, "Disciplina") & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(gOpc),
                                      .DisciplinaId = DataRows.Try(Row, "DisciplinaId", 0), .GrupoOpcaoDisciplinarId = gOpc, .Professores = hashProfessores, .Tempos = CargaHoraria,
                                      .Horas = Math.Ceiling(uServ.CalculaHoras(CargaHoraria, DataRows.Try(Row, "TurmaId", 0))),
                                      .Turno = DataRows.Try(Row, "Numero", 0), .LinhaMatriculaId = DataRows.Try(Row, "LinhaMatriculaId", 0),
                                      .OfertaCurricularId = DataRows.Try(Row, "OfertaCurricularId", 0)
                                      })
                        Next
                    End Using
                Case Enumeracoes.TiposEnsino.Profissional
                    ' The professional schema links curricular offers to the matrix through
                    ' DistribuicaoCurricular, hence the extra join. Offers with a load of 0 or
                    ' less are excluded.
                    Using dt = DAL.DB.Select(DAL.Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina", DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                                          DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " GrupoOpcaoId", DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName & " CargaHoraria",
                                          DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " OfertaTurnoId", DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId",
                                          DAL.OfertaTurno.NumeroColumn.QualifiedName & " Numero", DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " TurmaId",
                                          DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " LinhaMatriculaId", DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId").
               From(DAL.LinhaMatricula.Schema).
               InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
               InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
               InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
               InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
               InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn).
                              Where(DAL.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId).
                                        And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                   And(DAL.OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0).OrderAsc(DAL.MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet.Tables(0)

                        Dim pServ = New DAL.ProfessorService
                        Dim uServ = New DAL.UtilService

                        'const de CargaHoraria pelo código de Ime
                        Dim idTurma = If(dt.Rows.Count > 0, DataRows.Try(dt.Rows(0), "TurmaId", 0), 0)
                        ' Computed once from the first row's TurmaId (0 when the table is empty)
                        ' and a formula value built from CodigoEscolaMISIProfissional. Every row
                        ' in this branch therefore shares the same divisor.
                        Dim formulaMinutos As Double = uServ.DaValorFormulaParaMinutosTempoLectivo(idTurma,
                                                                                                   (New DAL.UtilService).ConstroiValorFormulaParaMinutosTempoLectivo(1, CodigoEscolaMISIProfissional))

                        For Each Row As DataRow In dt.Rows
                            Dim gOpc As Integer = DataRows.Try(Row, "GrupoOpcaoId", 0)
                            Dim oct = DataRows.Try(Row, "OfertaCurricularId", 0)
                            Dim ProfessoresDis As List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina) = pServ.DaListaProfessoresTurmaDisciplina(oct)
                            'remover professores de outras turmas. Filtrar pela turma
                            ProfessoresDis.RemoveAll(Function(x) x.FK_OfertaTurno <> DataRows.Try(Row, "OfertaTurnoId", 0))
                            'remover inactivos
                            ProfessoresDis.RemoveAll(Function(x) x.Activo = False)
                            'juntar todos os id professores dos calsses em disciplinas grupo opção comuns.
                            Dim llProf = If(ProfessoresDis.Any = False, New List(Of Integer), (From n In ProfessoresDis Select n.FK_Professor).Distinct.ToList)
                            Dim hashProfessores As Dictionary(Of Integer, String) = EnsinoBasico.UtilService.HashNomesProfessores(llProf, True)

                            'carga horária de tempos da disciplina
                            Dim CargaHDaDisc As Double = util.TryGetValue(Of Double)(Row("CargaHoraria"), 0)

                            ' Here the roles swap: Horas is the stored load, and Tempos is the
                            ' load divided by formulaMinutos, rounded to two decimals and then up.
                            ' Example: load 100 with divisor 45 gives 2.2222, then 2.22, then 3.
                            result.Add(New MatrizAluno() With {.Disciplina = DataRows.Try(Row, "Disciplina") & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(gOpc),
                                                  .DisciplinaId = DataRows.Try(Row, "DisciplinaId", 0), .GrupoOpcaoDisciplinarId = gOpc,
                                                  .Professores = hashProfessores, .Horas = CargaHDaDisc, .Tempos = Math.Ceiling(Math.Round(CargaHDaDisc / formulaMinutos, 2)),
                                                  .Turno = DataRows.Try(Row, "Numero", 0), .LinhaMatriculaId = DataRows.Try(Row, "LinhaMatriculaId", 0),
                                                  .OfertaCurricularId = DataRows.Try(Row, "OfertaCurricularId", 0)
                                                 })

                        Next
                    End Using
                Case Enumeracoes.TiposEnsino.Recorrente
                    ' This query has no ordering clause, so rows come back in the order the
                    ' database returns them.
                    Using dt = GalmelioRecorrenteDAL.DAL.DB.Select(GalmelioRecorrenteDAL.DAL.Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina",
                                           GalmelioRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                                           GalmelioRecorrenteDAL.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " GrupoOpcaoId",
                                           GalmelioRecorrenteDAL.DAL.OfertaCurricular.CargaHorariaColumn.QualifiedName & " CargaHoraria",
                                           GalmelioRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " OfertaTurnoId",
                                           GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId",
                                           GalmelioRecorrenteDAL.DAL.OfertaTurno.NumeroColumn.QualifiedName & " Numero",
                                           GalmelioRecorrenteDAL.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " LinhaMatriculaId",
                                           GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " OfertaCurricularId").
               From(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Schema).
               InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
               InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
               InnerJoin(GalmelioRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn).
               InnerJoin(GalmelioRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, GalmelioRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn).
                              Where(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId).
              And(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet.Tables(0)
                        Dim pServ = New RecorrenteService.Services.ProfessorService
                        For Each Row As DataRow In dt.Rows
                            Dim gOpc As Integer = DataRows.Try(Row, "GrupoOpcaoId", 0)
                            Dim oct = DataRows.Try(Row, "OfertaCurricularId", 0)
                            Dim ProfessoresDis As List(Of RecorrenteService.DALDTOs.DTOProfessoresDaDisciplina) = pServ.DaListaProfessoresTurmaDisciplina(oct)
                            'remover professores de outras turmas. Filtrar pela turma
                            ProfessoresDis.RemoveAll(Function(x) x.FK_OfertaTurno <> DataRows.Try(Row, "OfertaTurnoId", 0))
                            'remover inactivos
                            ProfessoresDis.RemoveAll(Function(x) x.Activo = False)
                            'juntar todos os id professores dos calsses em disciplinas grupo opção comuns.
                            Dim llProf = If(ProfessoresDis.Any = False, New List(Of Integer), (From n In ProfessoresDis Select n.FK_Professor).Distinct.ToList)
                            ' Teachers are fetched through RecorrenteService, but names are
                            ' resolved with EnsinoBasico.UtilService.HashNomesProfessores as in
                            ' the other branches.
                            Dim hashProfessores As Dictionary(Of Integer, String) = EnsinoBasico.UtilService.HashNomesProfessores(llProf, True)
                            ' Only Tempos is filled from the load; Horas is never set and stays 0
                            ' for recurrent rows.
                            result.Add(New MatrizAluno() With {.Disciplina = DataRows.Try(Row, "Disciplina") & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(gOpc),
                                      .DisciplinaId = DataRows.Try(Row, "DisciplinaId", 0), .GrupoOpcaoDisciplinarId = gOpc, .Professores = hashProfessores,
                                      .Tempos = util.TryGetValue(Of Double)(Row("CargaHoraria"), 0),
                                      .Turno = DataRows.Try(Row, "Numero", 0), .LinhaMatriculaId = DataRows.Try(Row, "LinhaMatriculaId", 0),
                                      .OfertaCurricularId = DataRows.Try(Row, "OfertaCurricularId", 0)
                                      })
                        Next
                    End Using
            End Select
            Return result
        End Function


        ''' <summary>
        ''' Shared, so a class id can be resolved without an instance. Professional and recurrent
        ''' delegate to their own TurmaService, and regular reads Matricula.Fk_Turma directly.
        ''' </summary>
        Public Shared Function GetIdTurma(matriculaId As Integer, tipoEnsino As Enumeracoes.TiposEnsino) As Integer
            Select Case (tipoEnsino)
                Case Enumeracoes.TiposEnsino.Profissional
                    Dim tm As New DAL.TurmaService
                    Return tm.DaIDTurmaPelaMatricula(matriculaId)
                Case Enumeracoes.TiposEnsino.Recorrente
                    Dim tr As New RecorrenteService.Services.TurmaService
                    Return tr.DaIDTurmaPelaMatricula(matriculaId)
                Case Enumeracoes.TiposEnsino.Regular
                    Return DB.Select(Matricula.Columns.Fk_Turma).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaId).ExecuteScalar(Of Integer)
                ' Any other type returns 0 without running a query.
                Case Else
                    Return 0
            End Select
        End Function
#End Region

    End Class
End Namespace
