' Gathers the data an export of secondary-school results to MISI needs: which classes and
' curricular matrices to export, each enrolment's grades and absences, each student's transition
' status, and course type codes. DalistaTurmasMatrizCurrExportarMISI returns a dictionary keyed by
' class id, and ListaNotas walks its keys to return grade DTOs keyed by enrolment id.
' ConstroiListaFaltasSecundario works on its own, building absence DTOs per enrolment for a school
' year. The remaining functions answer single lookups by class, enrolment, matrix or student. No
' state is kept between calls, and each function runs its own SubSonic builder queries or raw SQL
' with named parameters.
Imports System.Data.SqlClient
Imports TalroZo.EnsinoSecundario
Imports TalroZo.Cursos
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports DAL = InovarRecorrenteDAL.DAL
Imports Curso = InovarDal.DALENSINOBASICO.Curso

Namespace EnsinoSecundario
''' <summary>
''' The class keeps no fields, so each public function builds its own query objects and DTOs. The
''' only link between calls is that ListaNotas takes a dictionary of the shape
''' DalistaTurmasMatrizCurrExportarMISI returns.
''' </summary>
Public Class MISIService
    ''' <summary>
    ''' Returns the classes of the given school and year whose Fk_Ano is 14, 15 or 16 and that have
    ''' at least one DisciplinaTurmaMISI row flagged for export. Each class maps to the distinct
    ''' curricular matrices offered to it. Classes with no flagged row are left out, so the result
    ''' can be empty.
    ''' </summary>
    Public Function DalistaTurmasMatrizCurrExportarMISI(IDDaEscola As Integer, AnoLectivo As Integer) As System.Collections.Generic.Dictionary(Of Integer, List(Of Integer))
        Dim ListaTurmasMatrizExportar As New Dictionary(Of Integer, List(Of Integer))

        'Criar lista com as turmas e matrizes a exportar
        Dim iDAgrupamento As New List(Of Integer)
        ' Collects PK_EscolaAgrupamento from every EscolasAgrupamento row whose Fk_Escola is the
        ' given school. These ids are then matched against Turma.Fk_Escola to pick the classes.
        Dim dsEscolasAg = DALIDENT.DB.Select.From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDDaEscola).ExecuteDataSet()
        For Each rowEscolaAgrupamento As DataRow In dsEscolasAg.Tables(0).Rows
            iDAgrupamento.Add(CInt(rowEscolaAgrupamento("PK_EscolaAgrupamento")))
        Next

        ' Returns one row per class/matrix pair through OfertaCurricular, restricted to Fk_Ano 14,
        ' 15 or 16, the given AnoLectivo and the ids gathered above. Rows are ordered by class,
        ' then matrix.
        Dim dt As DataTable = DB.Select(Turma.Columns.Pk_Turma, MatrizCurricular.Columns.Pk_MatrizCurricular) _
        .From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .Where(Turma.Columns.Fk_Ano).In({14, 15, 16}.ToList).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Turma.Columns.Fk_Escola).In(iDAgrupamento).OrderAsc(Turma.Columns.Pk_Turma, MatrizCurricular.Columns.Pk_MatrizCurricular).ExecuteDataSet().Tables(0)

        ' Takes the distinct class ids, so each class is checked and written only once below.
        Dim iDturmas As List(Of Integer) = dt.Distinct(Of Integer)(Turma.Columns.Pk_Turma)
        'Verificar se tem uma disciplina a exportar para o misi
        Dim dlitaDisciplinaTurmaMISI As List(Of DisciplinaTurmaMISI) = New DisciplinaTurmaMISICollection().Load.GetList
        For Each iTurma As Integer In iDturmas
            Dim temDisciplinaAexportar As Boolean = False
            ' A class qualifies as soon as any of its rows has ExportarParaMISI set, and the inner
            ' loop stops at that first row.
            For Each dTurmaMISI As DisciplinaTurmaMISI In dlitaDisciplinaTurmaMISI.Where(Function(x) x.Fk_Turma = iTurma)
                If dTurmaMISI.ExportarParaMISI Then
                    temDisciplinaAexportar = True
                    Exit For
                End If
            Next

            If temDisciplinaAexportar = False Then
                Continue For
            End If

            'verificar se a turma tem matriz curricular a exportar

            Dim rows() As DataRow = dt.Select(Turma.Columns.Pk_Turma & " = " & iTurma)
            ' Keeps every matrix the query returned for the class, not only those whose
            ' DisciplinaTurmaMISI row is flagged. For example, rows (5,10), (5,11) and (5,11) give
            ' [10, 11] for class 5.
            Dim idmatriz As List(Of Integer) = rows.Select(Function(x) CInt(x(MatrizCurricular.Columns.Pk_MatrizCurricular))).Distinct.ToList

            ' The indexer adds a missing key or replaces an existing one. Because the class ids
            ' are distinct, it only ever adds here.
            ListaTurmasMatrizExportar.Item(iTurma) = idmatriz
        Next
        DalistaTurmasMatrizCurrExportarMISI = ListaTurmasMatrizExportar
    End Function

    ''' <summary>
    ''' Runs one query per class key, returning enrolment lines with discipline, MISI code and
    ''' parameter, the three period grades with their alínea data, and exam points. Each row becomes
    ''' a DTOClassificacoesMISI for the requested Periodo, and results are keyed by enrolment id.
    ''' DataMinima must be a string that CDate can parse. Only the keys of the input dictionary are
    ''' read.
    ''' </summary>
    Public Function ListaNotas(Periodo As Integer, DataMinima As String, ListaTurmasMatrizExportar As Dictionary(Of Integer, List(Of Integer))) As System.Collections.Generic.Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))
        Dim util = New GLOBAL_.UtilService
        Dim servMISI As New TalroZo.GLOBAL_.MISIService
        Dim ListaClassificacoes As New Dictionary(Of Integer, List(Of DALDTOs.DTOClassificacoesMISI))

        'Construir a lista de  notas por turma
        For Each idTurma As Integer In ListaTurmasMatrizExportar.Keys
            ' IDTurma is the enrolment's own Fk_Turma. It can differ from the class being exported
            ' when a student has lessons in another class.
            Dim strSql As String = "select distinct " & Matricula.Columns.Pk_Matricula & "," & Tables.Matricula & "." & Matricula.Columns.Fk_Turma & " AS IDTurma, "
            strSql &= LinhaMatricula.Columns.Fk_SituacaoMatricula & ", "
            strSql &= " " & LinhaMatricula.Columns.DataSituacao & ", "
            strSql &= " " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & ", "
            strSql &= " " & MatrizCurricular.Columns.Pk_MatrizCurricular & ", "
            strSql &= " " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", "
            strSql &= " " & Disciplina.Columns.NomeExtenso & ", "
            strSql &= " " & DisciplinaTurmaMISI.Columns.CodigoMISI & ", "
            strSql &= " " & DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI & ", "
            strSql &= " " & DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI & ", "
            strSql &= LinhaMatriculaNota.Columns.Nota1P & " Nota1P, "
            strSql &= LinhaMatriculaNota.Columns.Nota2P & " Nota2P, "
            strSql &= LinhaMatriculaNota.Columns.Nota3P & " Nota3P, "
            strSql &= "tblAlineas1P.Descricao as Alinea1P, "
            strSql &= "tblAlineas1P.PK_TabelaAvaliacaoAlinea as Pk_Alinea1P, "
            strSql &= "tblAlineas2P.Descricao as Alinea2P, "
            strSql &= "tblAlineas2P.PK_TabelaAvaliacaoAlinea as Pk_Alinea2P, "
            strSql &= "tblAlineas3P.Descricao as Alinea3P, "
            strSql &= "tblAlineas3P.PK_TabelaAvaliacaoAlinea as Pk_Alinea3P, "
            strSql &= LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos & ", "
            strSql &= LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos & ", "
            strSql &= LinhaMatriculaNotasSecundario.Columns.NotaCF & " "
            strSql &= "from " & Tables.Matricula & " "
            strSql &= "join " & Tables.LinhaMatricula & " on " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " "
            strSql &= "join " & Tables.OfertaTurno & " on " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " "
            strSql &= "join " & Tables.OfertaCurricular & " on " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            strSql &= "join " & Tables.Turma & " on " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & " "
            strSql &= "join " & Tables.MatrizCurricular & " on " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            ' Joins the MISI row on both matrix and class, so the code and parameter are those
            ' configured for this class's discipline.
            strSql &= "left outer join " & Tables.DisciplinaTurmaMISI & " on " & DisciplinaTurmaMISI.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            strSql &= "and " & DisciplinaTurmaMISI.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & " "
            strSql &= "join " & Tables.Disciplina & " on " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina & " "
            strSql &= "left outer join " & Tables.LinhaMatriculaNota & " on " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName & " "
            strSql &= "left outer join " & Tables.LinhaMatriculaNotasSecundario & " on " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn.QualifiedName & " "
            ' Joins TabelaAvaliacaoAlinea three times under separate aliases, one per period, so
            ' each period's alínea description and key come back as their own columns.
            strSql &= "left outer join " & Tables.TabelaAvaliacaoAlinea & " as tblAlineas1P "
            strSql &= "on tblAlineas1P.PK_TabelaAvaliacaoAlinea = " & LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " "
            strSql &= "left outer join " & Tables.TabelaAvaliacaoAlinea & " as tblAlineas2P "
            strSql &= "on tblAlineas2P.PK_TabelaAvaliacaoAlinea = " & LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " "
            strSql &= "left outer join " & Tables.TabelaAvaliacaoAlinea & " as tblAlineas3P "
            strSql &= "on tblAlineas3P.PK_TabelaAvaliacaoAlinea = " & LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " "
            ' Binds the class id through @t; the rest of the text is built from the schema
            ' constants.
            strSql &= "where " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @t"
            ' Disciplines with no DisciplinaTurmaMISI match give NULL here, which isnull turns
            ' into 0. As a result, only disciplines flagged for export survive the outer join.
            strSql &= " and isnull(" & DisciplinaTurmaMISI.ExportarParaMISIColumn.QualifiedName & ", 0) <> 0"

            Dim DT = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter(Of Integer)("t", idTurma))
            DT.UnNullify("")
            ' Each distinct enrolment in the result gets its own DTO list; a student with several
            ' discipline lines appears on many rows.
            Dim DTAlunosTurma As List(Of Integer) = DT.Distinct(Matricula.Columns.Pk_Matricula)

            For Each idMatricula As Integer In DTAlunosTurma
                Dim ListaDisciplinas As New List(Of DALDTOs.DTOClassificacoesMISI)

                'Ficam todas as classificações da matricula.
                Dim DT2 As DataTable = TalroZo.GLOBAL_.UtilService.SelectToDT(DT, Matricula.Columns.Pk_Matricula & " = " & idMatricula)
                For Each rowDisciplina As DataRow In DT2.Rows
                    ' Uses 0 as the fallback for the situation and an empty string for its date.
                    Dim situacao As Integer = util.TryGetValue(rowDisciplina(LinhaMatricula.Columns.Fk_SituacaoMatricula), 0)
                    Dim ultimaSitu As String = util.TryGetValue(rowDisciplina(LinhaMatricula.Columns.DataSituacao), "")
                    Dim nota As String = ""
                    Dim alinea As String = ""
                    Dim Pk_Alinea As Integer = 0
                    Dim codigoMisi As Integer = 0
                    Dim parametro As String = ""
                    Dim considera As Boolean = True

                    'Buscar o código da MISI à disciplina de turma
                    codigoMisi = util.TryGetValue(rowDisciplina("CodigoMISI"), 0)
                    parametro = util.TryGetValue(rowDisciplina("ParametroDisciplinaMISI"), "")
                    ' Lines with situation 9 or higher are left out entirely. Below 9, situations
                    ' 1 and 8 are always taken. Any other situation needs a date: without one the
                    ' line is skipped, and if the date is before DataMinima the DTO is still added
                    ' with considera False.
                    If situacao < 9 Then

                        If Not situacao = 1 And Not situacao = 8 Then
                            If ultimaSitu = "" Then
                                Continue For
                            Else
                                'verificar se a data da última situação é anterior à data mínima
                                If CDate(DataMinima) > GLOBAL_.UtilService.CDateMinha(ultimaSitu) Then
                                    considera = False
                                End If
                            End If
                        End If

                        '----Selecionar o parametro da disciplina da turma misi
                        If Not rowDisciplina("Pk_DisciplinaTurmaMISI") Is DBNull.Value Then
                            ' When a MISI row exists, the per-student parameter lookup receives
                            ' the enrolment, that row's key, the MISI code and the class-level
                            ' parameter. Its answer replaces the parameter.
                            parametro = servMISI.DaParametroDisciplinaTurmaMISIAluno(idMatricula, CInt(rowDisciplina("Pk_DisciplinaTurmaMISI")), codigoMisi, parametro)
                        End If

                        '-------------------------------

                        'continua na lista
                        Select Case Periodo
                            Case 1
                                nota = util.TryGetValue(rowDisciplina("Nota1P"), "")
                                alinea = util.TryGetValue(rowDisciplina("Alinea1P"), "")
                                Pk_Alinea = util.TryGetValue(rowDisciplina("Pk_Alinea1P"), 0)
                            Case 2
                                nota = util.TryGetValue(rowDisciplina("Nota2P"), "")
                                alinea = util.TryGetValue(rowDisciplina("Alinea2P"), "")
                                Pk_Alinea = util.TryGetValue(rowDisciplina("Pk_Alinea2P"), 0)
                            Case 3
                                nota = util.TryGetValue(rowDisciplina("Nota3P"), "")
                                alinea = util.TryGetValue(rowDisciplina("Alinea3P"), "")
                                Pk_Alinea = util.TryGetValue(rowDisciplina("Pk_Alinea3P"), 0)
                        End Select

                        Dim Pk_Disciplina As Integer = util.TryGetValue(rowDisciplina("FK_Disciplina"), 0)
                        Dim pp As Integer = 0
                        Dim ce1 As Integer = util.TryGetValue(rowDisciplina(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos), 0)
                        Dim ce2 As Integer = util.TryGetValue(rowDisciplina(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos), 0)
                        Dim NotaCF As String = util.TryGetValue(rowDisciplina(LinhaMatriculaNotasSecundario.Columns.NotaCF), "")
                        ' pp keeps the higher of the two exam point values, taking ce2 on a tie.
                        ' For example, ce1 = 120 and ce2 = 135 give 135, and ce2 is also passed on
                        ' its own below.
                        If ce1 > ce2 Then
                            pp = ce1
                        Else
                            pp = ce2
                        End If
                        Dim idTurmaAluno As Integer = 0
                        idTurmaAluno = util.TryGetValue(rowDisciplina("IDTurma"), 0)

                        ' The second argument is True only when the exported class equals the
                        ' enrolment's own Fk_Turma. The option-group column falls back to 0.
                        ListaDisciplinas.Add(New DALDTOs.DTOClassificacoesMISI(idTurma, idTurma = idTurmaAluno, Pk_Disciplina, util.TryGetValue(rowDisciplina("PK_MatrizCurricular"), 0), _
                                                   util.TryGetValue(rowDisciplina("NomeExtenso"), ""), CStr(codigoMisi), parametro, nota, Pk_Alinea, alinea, NotaCF, CStr(pp), considera, _
                                                   False, CStr(ce2), DataRows.Try(rowDisciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)))
                    End If
                Next


                ' An enrolment already seen in an earlier class keeps a single list, and this
                ' class's DTOs are appended to it. A student spread over two classes therefore
                ' ends up with both sets. An empty list is still stored.
                If ListaClassificacoes.ContainsKey(idMatricula) Then
                    Dim Lista As List(Of DALDTOs.DTOClassificacoesMISI) = ListaClassificacoes(idMatricula)
                    Lista.AddRange(ListaDisciplinas)
                Else
                    ListaClassificacoes.Add(idMatricula, ListaDisciplinas)
                End If
            Next
        Next

        ListaNotas = ListaClassificacoes
    End Function
    ''' <summary>
    ''' Maps the course Codigo_Interno of the class to a MISI course code and a type letter: CH, T,
    ''' A, or PP for code 659. When nothing matches, the code is 0 and the type is empty.
    ''' </summary>
    Public Function DaTipoDoCursoECodigoMisiPelaTurma(idTurma As Integer) As TalroZo.DALDTOs.DTOCursosMisi
        Dim listaCodigoCursoTurmaMisiCHCOD As New Dictionary(Of Integer, Integer) '----CHBAS
        Dim listaCodigoCursoTurmaMisiEFA As New Dictionary(Of Integer, Integer) '----EFA-CHBAS
        Dim listaCodigoCursoTurmaMisiArtistico As New Dictionary(Of Integer, Integer) '----Artistico
        'Cursos Articulados 2019/2020
        listaCodigoCursoTurmaMisiArtistico(340) = 21
        listaCodigoCursoTurmaMisiArtistico(341) = 22
        listaCodigoCursoTurmaMisiArtistico(342) = 23
        listaCodigoCursoTurmaMisiArtistico(343) = 20
        listaCodigoCursoTurmaMisiArtistico(344) = 10
        listaCodigoCursoTurmaMisiArtistico(345) = 4
        listaCodigoCursoTurmaMisiArtistico(346) = 3
        listaCodigoCursoTurmaMisiArtistico(347) = 1
        'Cursos DA
        listaCodigoCursoTurmaMisiArtistico(639) = 21
        listaCodigoCursoTurmaMisiArtistico(640) = 22
        listaCodigoCursoTurmaMisiArtistico(641) = 23
        listaCodigoCursoTurmaMisiArtistico(642) = 20
        listaCodigoCursoTurmaMisiArtistico(643) = 10
        listaCodigoCursoTurmaMisiArtistico(644) = 9
        listaCodigoCursoTurmaMisiArtistico(645) = 3
        listaCodigoCursoTurmaMisiArtistico(646) = 1
        'Cursos ARtisticos
        listaCodigoCursoTurmaMisiArtistico(486) = 22
        listaCodigoCursoTurmaMisiArtistico(487) = 22
        listaCodigoCursoTurmaMisiArtistico(647) = 22

        ' These keys come from the course singletons at run time. If one equals a literal key
        ' above, it replaces that entry.
        listaCodigoCursoTurmaMisiArtistico(CursoSecundarioDancaArticuladoSupletivo.Instance.ID) = 10
        listaCodigoCursoTurmaMisiArtistico(CursoSecundarioMusicaArticuladoSupletivo.Instance.ID) = 9
        listaCodigoCursoTurmaMisiArtistico(CursoSecundarioCantoArticuladoSupletivo.Instance.ID) = 3
        listaCodigoCursoTurmaMisiArtistico(CursoSecundarioCantoGregorianoArticuladoSupletivo.Instance.ID) = 1

        ' Codes in this dictionary give type CH.
        listaCodigoCursoTurmaMisiCHCOD(200) = 1 'GESTÃO
        listaCodigoCursoTurmaMisiCHCOD(201) = 2 'COMERCIAL
        listaCodigoCursoTurmaMisiCHCOD(202) = 6 'Comares
        listaCodigoCursoTurmaMisiCHCOD(203) = 5 'Produção na Área Floresta e do Papel
        'Novo curso de cheps
        listaCodigoCursoTurmaMisiCHCOD(278) = 1 'Qualidade
        listaCodigoCursoTurmaMisiCHCOD(279) = 2 'Comercial
        listaCodigoCursoTurmaMisiCHCOD(280) = 6 'Comares
        listaCodigoCursoTurmaMisiCHCOD(281) = 5 'Produção nautral
        'Cursos chefps 2020/2021
        listaCodigoCursoTurmaMisiCHCOD(613) = 1 'Qualidade
        listaCodigoCursoTurmaMisiCHCOD(614) = 2 'Comercial
        listaCodigoCursoTurmaMisiCHCOD(615) = 6 'Comares
        listaCodigoCursoTurmaMisiCHCOD(616) = 5 'Produção nautral
        'Cursos chefps 2020/2021
        listaCodigoCursoTurmaMisiCHCOD(635) = 1 'Qualidade
        listaCodigoCursoTurmaMisiCHCOD(636) = 2 'Comercial
        listaCodigoCursoTurmaMisiCHCOD(637) = 6 'Comares
        listaCodigoCursoTurmaMisiCHCOD(638) = 5 'Produção nautral
        '---CHBAS PROFISSIONAL
        listaCodigoCursoTurmaMisiEFA(204) = 4
        listaCodigoCursoTurmaMisiEFA(205) = 9
        listaCodigoCursoTurmaMisiEFA(206) = 10
        listaCodigoCursoTurmaMisiEFA(207) = 1
        listaCodigoCursoTurmaMisiEFA(208) = 2
        listaCodigoCursoTurmaMisiEFA(209) = 3
        listaCodigoCursoTurmaMisiEFA(210) = 5
        listaCodigoCursoTurmaMisiEFA(211) = 6
        listaCodigoCursoTurmaMisiEFA(212) = 8
        listaCodigoCursoTurmaMisiEFA(213) = 7

        'Buscar o tipo do curso pela turma
        Dim dt As DataTable = DB.Select(Curso.Columns.Codigo_Interno).From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)
        Dim codigointerno As Integer = 0
        ' A non-zero row count counts as True. Only the first row is used, and with no row the
        ' code stays 0.
        If dt.Rows.Count Then
            codigointerno = CInt(dt.Rows(0)(0))
        End If
        ' Code 659 skips the dictionaries and always returns MISI code 159 with type PP.
        If codigointerno = 659 Then
            Return New TalroZo.DALDTOs.DTOCursosMisi(idTurma, codigointerno, 159, "PP")
        Else
            Dim codigoMisiCurso As Integer = 0
            Dim TipoDoCurso As String = ""
            'Verificar que tipo de curso pertence. CH\BASEFA
            If listaCodigoCursoTurmaMisiCHCOD.ContainsKey(codigointerno) Then
                codigoMisiCurso = listaCodigoCursoTurmaMisiCHCOD(codigointerno)
                TipoDoCurso = "CH"
            End If
            If listaCodigoCursoTurmaMisiEFA.ContainsKey(codigointerno) Then
                codigoMisiCurso = listaCodigoCursoTurmaMisiEFA(codigointerno)
                TipoDoCurso = "T"
            End If
            If listaCodigoCursoTurmaMisiArtistico.ContainsKey(codigointerno) Then
                codigoMisiCurso = listaCodigoCursoTurmaMisiArtistico(codigointerno)
                TipoDoCurso = "A"
            End If

            ' An unmatched code returns codigoMisiCurso 0 and an empty TipoDoCurso.
            Dim Dto As New TalroZo.DALDTOs.DTOCursosMisi(idTurma, codigointerno, codigoMisiCurso, TipoDoCurso)
            Return Dto
        End If
    End Function

    ''' <summary>
    ''' Does the same kind of lookup against the InovarRecorrente database, but returns only a type
    ''' letter based on the course's CodigoInterno.
    ''' </summary>
    Public Function DaTipoDoCursoPelaTurma_Recorrente(idTurma As Integer) As String
        Dim codigointerno As Integer = 0
        Dim idCurso As String = "0"
        Dim tipoCurso = ""

        'Buscar o tipo do curso pela turma
        Dim Query_sel As String = DAL.DB.Select(DAL.Curso.Columns.CodigoInterno & " AS IDCurso").From(DAL.OfertaCurricular.Schema) _
                        .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(DAL.Curso.Pk_CursoColumn, DAL.MatrizCurricular.Fk_CursoColumn).BuildSqlStatement

        Query_sel = Query_sel + "WHERE (" & DAL.Tables.OfertaCurricular & "." & DAL.OfertaCurricular.Columns.Fk_Turma & " = @idTurma) "
        ' Grouping by CodigoInterno collapses a course repeated across the class's matrices into
        ' one row.
        Query_sel = Query_sel + "GROUP BY " & DAL.Curso.Columns.CodigoInterno & " "

        Dim dt As DataTable = SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, Query_sel, _
                                         SQL.Parameter(Of Integer)("idTurma", idTurma))


        ' With no row or a NULL code, idCurso stays "0", which falls into Case Else and gives T.
        If dt.Rows.Count Then
            If Not dt.Rows(0)(0) Is DBNull.Value Then
                idCurso = CStr(dt.Rows(0)(0))
            End If
        End If
        ' Codes are compared as strings: 1 to 5 and 20 give CH, 16 to 19 give A, and every other
        ' value gives T. For example, "21" gives T.
        Select Case idCurso
            Case "1", "2", "3", "4", "5"
                tipoCurso = "CH"
            Case "16", "17", "18", "19"
                tipoCurso = "A"
            Case "20"
                tipoCurso = "CH"
            Case Else
                tipoCurso = "T"
        End Select

        Return tipoCurso
    End Function

    ''' <summary>
    ''' Counts absences of types 1 and 4 per enrolment, for each discipline in each of the year's
    ''' three periods, in classes with Fk_Ano 14, 15 or 16. The result is keyed by enrolment id. It
    ''' holds one DTOFaltasMISI per period and discipline that had at least one such absence.
    ''' </summary>
    Public Function ConstroiListaFaltasSecundario(AnoLectivo As Integer) As Dictionary(Of Integer, List(Of DALDTOs.DTOFaltasMISI))
        Dim ListaAlunosFaltas As New Dictionary(Of Integer, List(Of DALDTOs.DTOFaltasMISI))

        Dim serviceUTIL As New GLOBAL_.UtilService

        ' Loads the AnoLectivo row whose Ano equals the parameter; its period start and end dates
        ' bound the three queries.
        Dim objAnoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, AnoLectivo)
        Dim dataInicio1P As Date = objAnoLectivo.P1DataInicio
        Dim dataTermo1P As Date = objAnoLectivo.P1DataFim
        Dim dataInicio2P As Date = objAnoLectivo.P2DataInicio
        Dim dataTermo2P As Date = objAnoLectivo.P2DataFim
        Dim dataInicio3P As Date = objAnoLectivo.P3DataInicio
        Dim dataTermo3P As Date = objAnoLectivo.P3DataFim


        ' Works as a template: {0} becomes the period number as a literal column and {1} the
        ' date-range condition, so one text serves all three periods.
        Dim sqlFaltas As String = "SELECT " & Turma.Columns.Pk_Turma & ", " & LinhaMatricula.Columns.Pk_LinhaMatricula & ", COUNT(" & MatriculaFaltum.Columns.Fk_TipoFalta & ") AS Faltas, "
        sqlFaltas = sqlFaltas & MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta, "
        sqlFaltas = sqlFaltas & Matricula.Columns.Pk_Matricula & " AS Fk_Matricula, "
        sqlFaltas = sqlFaltas & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina, "
        sqlFaltas = sqlFaltas & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " AS IDMatriz, {0} AS Periodo "
        sqlFaltas = sqlFaltas & "from " & Tables.Matricula & " "
        sqlFaltas = sqlFaltas & "join " & Tables.LinhaMatricula & " on " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & " "
        sqlFaltas = sqlFaltas & "join " & Tables.MatriculaFaltum & " on " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " "
        sqlFaltas = sqlFaltas & "join " & Tables.OfertaTurno & " on " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " "
        sqlFaltas = sqlFaltas & "join " & Tables.OfertaCurricular & " on " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " "
        sqlFaltas = sqlFaltas & "join " & Tables.Turma & " on " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & " "
        sqlFaltas = sqlFaltas & "join " & Tables.MatrizCurricular & " on " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
        sqlFaltas = sqlFaltas & "WHERE " & Turma.Columns.AnoLectivo & " = @AnoLectivo"
        sqlFaltas = sqlFaltas & " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 4) "
        sqlFaltas = sqlFaltas & "AND " & Turma.Columns.Fk_Ano & " IN (14, 15, 16) "
        sqlFaltas = sqlFaltas & "AND {1} "
        ' Groups counts by class, enrolment line, absence type, enrolment, discipline and matrix,
        ' so one discipline can produce several rows.
        sqlFaltas = sqlFaltas & "GROUP BY " & Turma.Columns.Pk_Turma & ", " & LinhaMatricula.Columns.Pk_LinhaMatricula & ", " & MatriculaFaltum.Columns.Fk_TipoFalta & ", " & Matricula.Columns.Pk_Matricula
        sqlFaltas = sqlFaltas & ", " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & ", " & OfertaCurricular.Columns.Fk_MatrizCurricular & " "
        sqlFaltas = sqlFaltas & "order by " & Turma.Columns.Pk_Turma & ", " & Matricula.Columns.Pk_Matricula & ", " & LinhaMatricula.Columns.Pk_LinhaMatricula


        ' FormatWith fills the placeholders. Each period gets its own parameter names for start
        ' and end, bound with the date part only.
        Dim Query_sel As String = sqlFaltas.FormatWith(1, serviceUTIL.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio1P", "dataTermo1P"))

        Dim DT1P As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Query_sel, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo) _
                                          , SQL.Parameter(Of Date)("dataInicio1P", dataInicio1P.Date) _
                                          , SQL.Parameter(Of Date)("dataTermo1P", dataTermo1P.Date))


        Query_sel = sqlFaltas.FormatWith(2, serviceUTIL.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio2P", "dataTermo2P"))
        ' Merges the period 2 and 3 results into the period 1 table. All rows then share one table
        ' and are told apart by the Periodo column.
        DT1P.Merge(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Query_sel, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo) _
                                         , SQL.Parameter(Of Date)("dataInicio2P", dataInicio2P.Date) _
                                         , SQL.Parameter(Of Date)("dataTermo2P", dataTermo2P.Date)))

        Query_sel = sqlFaltas.FormatWith(3, serviceUTIL.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio3P", "dataTermo3P"))
        DT1P.Merge(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Query_sel, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo) _
                                         , SQL.Parameter(Of Date)("dataInicio3P", dataInicio3P.Date) _
                                         , SQL.Parameter(Of Date)("dataTermo3P", dataTermo3P.Date)))


        ' Marks the merged rows as unchanged before the table is read and filtered.
        DT1P.AcceptChanges()

        For Each rowFalta As DataRow In DT1P.Rows

            Dim IDTurma As Integer = CInt(rowFalta(Turma.Columns.Pk_Turma))
            Dim Fk_LinhaMatricula As Integer = CInt(rowFalta(LinhaMatricula.Columns.Pk_LinhaMatricula))
            Dim Fk_Matricula As Integer = CInt(rowFalta("Fk_Matricula"))

            ' The first row of an enrolment builds that enrolment's whole list from the table, so
            ' later rows for the same enrolment are skipped. That first row's class and line ids
            ' are used for every DTO of the enrolment.
            If ListaAlunosFaltas.ContainsKey(Fk_Matricula) Then Continue For

            ' Loads the enrolment so its Fk_Turma can be compared with the class of the absence
            ' row.
            Dim Dto As New Matricula(Fk_Matricula)

            Dim listaDTO As New List(Of DALDTOs.DTOFaltasMISI)
            For periodo As Integer = 1 To 3

                Dim strFiltro As String
                strFiltro = "Fk_Matricula = " & Fk_Matricula & " AND " & "Periodo = " & periodo
                ' Tracks the disciplines already handled in this period, so each discipline yields
                ' one DTO even when it has rows for several lines or types.
                Dim disciplinasVistas As New HashSet(Of Integer)

                For Each rowAux As DataRow In DT1P.Select(strFiltro)
                    If Not disciplinasVistas.Add(CInt(rowAux("FK_Disciplina"))) Then Continue For
                    ' Both keys start at 0. The query returns only types 1 and 4, so the sum below
                    ' touches only these keys.
                    Dim Faltas As New Dictionary(Of Integer, Integer)
                    Faltas(1) = 0
                    Faltas(4) = 0
                    ' Sums across every row of this enrolment, period and discipline. For example,
                    ' type 1 counts of 3 and 2 on two lines plus a type 4 count of 1 give
                    ' Faltas(1) = 5 and Faltas(4) = 1.
                    For Each rowFalta1 In DT1P.Select(strFiltro & " AND " & "Fk_Disciplina = " & DataRows.Try(rowAux, "Fk_Disciplina", 0))
                        Faltas(DataRows.Try(rowFalta1, "Fk_TipoFalta", 0)) += CInt(rowFalta1("Faltas"))
                    Next

                    ' The type 4 total is passed before the type 1 total. IDMatriz is taken from
                    ' the first row found for the discipline.
                    listaDTO.Add(New DALDTOs.DTOFaltasMISI(IDTurma, IDTurma = Dto.Fk_Turma, Fk_LinhaMatricula, CInt(rowAux("FK_Disciplina")), CInt(rowAux("IDMatriz")), _
                                                       Faltas(4), Faltas(1), periodo))
                Next
            Next

            ListaAlunosFaltas(Fk_Matricula) = listaDTO
        Next

        ConstroiListaFaltasSecundario = ListaAlunosFaltas
    End Function
    ''' <summary>
    ''' Returns the MISI situation code for an enrolment: 2 or 4 when the student passes or
    ''' completes, 3 or 5 otherwise, with 4 and 5 used for Fk_Ano 16. An active
    ''' HabilitacoesSecundario record for the student takes priority over the TransitaExtenso text.
    ''' </summary>
    Public Function VerificaSituacaoAluno(IdMatricula As Integer, dataFinal3P As Date) As DALDTOs.DTOSituacaoAlunoMISI
        Dim MatriculaAtual As New Matricula(IdMatricula)
        Dim objHabilitacoes As DALIDENT.HabilitacoesSecundario = Nothing
        ' A record counts as active when Activo is not 0. When there is none, objHabilitacoes
        ' stays Nothing and the text branch below runs.
        objHabilitacoes = DALIDENT.DB.Select.From(DALIDENT.HabilitacoesSecundario.Schema) _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(MatriculaAtual.Fk_Aluno) _
            .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)
        Dim TurmaAtual As New Turma(MatriculaAtual.Fk_Turma)
        ' Sets the default outcome, which is kept when neither the text nor the records give a
        ' positive result.
        Dim codigoMISI As Integer = 3 'Retido
        If TurmaAtual.Fk_Ano = 16 Then
            codigoMISI = 5
        End If
        If objHabilitacoes Is Nothing Then
            'Verificar se tem a obervação do aluno
            If Not MatriculaAtual.TransitaExtenso Is DBNull.Value Then
                ' Compares in upper case, so the stored text may use any case. Text that matches
                ' neither group keeps the default 3 or 5.
                Select Case UCase(MatriculaAtual.TransitaExtenso)
                    Case "TRANSITA", "CONCLUIU"
                        If TurmaAtual.Fk_Ano = 16 Then
                            codigoMISI = 4
                        Else
                            codigoMISI = 2
                        End If

                    Case "NÃO TRANSITA", "NÃO CONCLUIU"
                        If TurmaAtual.Fk_Ano = 16 Then
                            codigoMISI = 5
                        Else
                            codigoMISI = 3
                        End If
                End Select
            End If
        Else
            ' Fk_Ano 14 and 15 rely on the stored transition flags, and 16 recalculates from the
            ' student's grades for years 14 to 16. Any other year keeps the default.
            Select Case TurmaAtual.Fk_Ano
                Case 14
                    If objHabilitacoes.Transita10Ano Then
                        codigoMISI = 2
                    End If
                Case 15
                    If objHabilitacoes.Transita11Ano Then
                        codigoMISI = 2
                    End If
                Case 16
                    ' Gathers the student's secondary grades for the record's curriculum and
                    ' passes them, with years 14, 15 and 16, to the transition calculation.
                    Dim ObjHabilitacoesSecundario As DALDTOs.DTOHabilitacoesSecundario = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(MatriculaAtual.Fk_Aluno, objHabilitacoes.Fk_Curriculo)
                    Dim transito As Boolean = New SecundarioService().CalculaTransicaoDeAno(ObjHabilitacoesSecundario.Lista_Notas, objHabilitacoes.Fk_Curriculo, {14, 15, 16}.ToList)
                    If transito Then
                        codigoMISI = 4
                    End If
            End Select
        End If
        ' dataFinal3P is only passed through to the DTO.
        Return New DALDTOs.DTOSituacaoAlunoMISI(IdMatricula, codigoMISI, dataFinal3P)
    End Function
    ''' <summary>
    ''' Returns the final grade stored in the student's secondary records for the matrix's
    ''' discipline and option group. It returns "0" when the record or the grade row is missing.
    ''' </summary>
    Public Function DaNotaFinalDaDisciplina_Secundario(fkMatriz As Integer, fkAluno As Integer) As String
        Dim objMatriz As New MatrizCurricular(fkMatriz)

        Dim objCurso As New Curso(objMatriz.Fk_Curso)

        'se existir também outra matriz com o novo código interno do curso utiliza-se esta!
        Dim newCurso As Curso = DB.Select.From(Curso.Schema).Where(Curso.Columns.CursoOficial).IsNotEqualTo(0).And(Curso.Columns.Codigo_Interno).IsEqualTo(objCurso.Codigo_Interno).ExecuteSingle(Of Curso)
        If newCurso Is Nothing Then
            newCurso = objCurso
        End If
        ' Matches the student record by curriculum and student.
        Dim ObjHabilitacoesSecundario As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(newCurso.Pk_Curso).And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkAluno).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)
        If ObjHabilitacoesSecundario Is Nothing Then
            'o aluno não tem habilitação do ensino secundário com o curso atribuído
            Return "0"
        Else

            Dim objHabilitacoesNota As DALIDENT.HabilitacoesSecundarioNota
            ' The grade row must match both discipline and option group. A matrix with option
            ' group 0 matches only grade rows that also hold 0 there.
            objHabilitacoesNota = DALIDENT.DB.Select.From(DALIDENT.HabilitacoesSecundarioNota.Schema).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(ObjHabilitacoesSecundario.Pk_HabilitacoesSecundario) _
                .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(objMatriz.Fk_Disciplina) _
                .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(objMatriz.Fk_GrupoOpcaoDisciplinar).ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)

            If objHabilitacoesNota Is Nothing Then
                Return "0"
            Else
                Return objHabilitacoesNota.NotaFinal
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists the distinct classes in which the enrolment has lines and whose DisciplinaTurmaMISI
    ''' rows are flagged for export. Each class becomes a DTO carrying only class data.
    ''' </summary>
    Public Function DaListaTurmasDaMatricula(idMatricula As Integer) As List(Of DALDTOs.DTOClassificacoesMISI)
        Dim objMatricula As New Matricula(idMatricula)
        ' The DisciplinaTurmaMISI join is on class only. Any flagged discipline of the class
        ' therefore qualifies it, even one the student doesn't take.
        Dim dt As DataTable = DB.Select("DISTINCT " & OfertaCurricular.Fk_TurmaColumn.QualifiedName).From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DisciplinaTurmaMISI.Fk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
            .And(DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0).ExecuteDataSet().Tables(0)

        Dim ListaClassificacoes As New List(Of DALDTOs.DTOClassificacoesMISI)
        For Each row As DataRow In dt.Rows
            Dim idTurma As Integer = CInt(row(OfertaCurricular.Columns.Fk_Turma))
            ' Only the class id and whether it is the enrolment's own class are filled. The other
            ' fields are zero or empty, and considera is True.
            ListaClassificacoes.Add(New DALDTOs.DTOClassificacoesMISI(idTurma, idTurma = objMatricula.Fk_Turma, 0, 0, "", "", "", _
                                                                      "", 0, "", "", "", True, False, "", 0))
        Next
        DaListaTurmasDaMatricula = ListaClassificacoes
    End Function

End Class
End Namespace
