' Builds class summaries and answers cross-class lookups for the school's classes, mostly through
' the DB query builder and raw SQL. The private list builder loads year, school, course and
' teaching-level data in bulk into dictionaries, then sorts and maps each class to a DTO. Other
' methods find the class behind an offering shift, match lesson slots of one class to slots with
' the same Tempo in other classes, and list a year's class keys. For two-year CEF/VOC courses,
' some methods follow the shared course to a class or enrollment in another school year. One
' method bulk-updates the block and publish evaluation flags stored in each class's extra data.
Imports i9.Services.Modelos
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico
Partial Public Class TurmaService

#Region "Methods: Private"

    'Tem de ser um enumerable para filtrar os anos.
    Private Function Get_ListaTurmas(ByVal Turmas As IEnumerable(Of Turma), ByVal IncluirTurmasSemCurso As Boolean) As List(Of DTOTurmas)
        ' With no items the result is a new empty list, so callers can still add to it.
        If Not Turmas.HasItems Then Return New List(Of DTOTurmas)

        ' Materialized once because the classes are enumerated for three lookups, the ordering
        ' query and the loop.
        Dim listaTurma = Turmas.ToList

        'Obter as equivalências dos tempos, dados do curso e do nivelensino
        Dim svcCurriculos As New CurriculosServiceNovoLayout
        Dim utilSvc As New GLOBAL_.UtilService

        ' Each lookup is loaded once for the whole set and keyed by id, instead of being queried
        ' once per class.
        Dim hashAno = UtilService.HashNomeAnoEscolar(listaTurma.Select(Function(x) x.Fk_Ano))
        Dim hashEscola = UtilService.HashEscolaAgrupamento(listaTurma.Select(Function(x) x.Fk_Escola))
        Dim hashTurmaCurso = svcCurriculos.DaDadosCursosPelasTurmas(listaTurma.Select(Function(x) x.Pk_Turma))

        ' Levels are taken from the loaded year records, so this must run after hashAno is filled.
        Dim hashNivel = UtilService.HashNivelEnsino(hashAno.Values.Select(Function(x) x.Fk_NivelEnsino))

        'Obter o campo da ordem para criar uma ordem
        Dim item = From t In listaTurma
                   Let anoNivel = hashAno.Try(t.Fk_Ano, New NomeAnoEscolar), nivelAno = hashNivel.Try(anoNivel.Fk_NivelEnsino, New DALMISI.NivelEnsino)
                   Order By nivelAno.Ordem, t.Fk_Ano, t.Designacao
                   Select t

        'Criar lista de turmas,
        Dim res = New List(Of DTOTurmas)
        ' Classes are ordered by their level's Ordem, then year key, then designation. A year or
        ' level missing from the lookups falls back to a new default object instead of failing.
        For Each Turma In item
            ' Course data is a two-string list of key and name. The default {"0", ""} makes CInt
            ' return 0, which is how a class without a course is detected below.
            Dim cursos = hashTurmaCurso.Try(Turma.Pk_Turma, {"0", ""}.ToList)
            Dim pkCurso As Integer = CInt(cursos(0)), nomecurso As String = cursos(1)
            ' Example: pkCurso 0 with IncluirTurmasSemCurso False skips the class, while True
            ' keeps it with an empty course name.
            If pkCurso = 0 AndAlso Not IncluirTurmasSemCurso Then Continue For
            ' A school missing from the lookup yields a default EscolasAgrupamento, so the DTO
            ' gets that object's NomeEscola.
            Dim e = hashEscola.Try(Turma.Fk_Escola, New EscolasAgrupamento)
            Dim anoescolar = hashAno.Try(Turma.Fk_Ano, New NomeAnoEscolar)

            Dim nomeAnoAbreviado As String = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(Turma.Fk_Ano, Turma.AnoLectivo, anoescolar)
            ' The attendance start and end times fall back to "" and the sub-director to 0 through
            ' TryGetValue.
            Dim t As New DTOTurmas(Turma.Pk_Turma, Turma.Fk_Ano, Turma.Fk_Escola, Turma.Designacao, anoescolar.Designacao, nomeAnoAbreviado, e.NomeEscola, Turma.MigrouTurmaParaNovoAno, pkCurso, nomecurso, Turma.Fk_ProfessorDirectorTurma, Turma.DTDiaSemanaAtende, Turma.Fk_Gestor, utilSvc.TryGetValue(Of String)(Turma.HoraInicioDTAtende, ""), utilSvc.TryGetValue(Of String)(Turma.HoraTermoDTAtende, ""), Turma.AnoLectivo, utilSvc.TryGetValue(Of Integer)(Turma.Fk_ProfessorSubDirectorTurma, 0), Turma.Fk_ProfessorSecretario)
            ' The teaching level is not a constructor argument, so it is set afterwards from the
            ' year record.
            t.FK_NivelEnsino = anoescolar.Fk_NivelEnsino
            res.Add(t)
        Next

        Return res

    End Function

#End Region

#Region "Methods: Public"

    Public Function Get_PKTurmaPelaOfertaTurno(ByVal pkOfertaTurno As Integer) As Integer
        ' Joins the offering shift to its curricular offer to reach the offer's class key, then
        ' reads the first cell of the result.
        Using dtt = DB.Select(OfertaCurricular.Columns.Fk_Turma).From(Tables.OfertaTurno).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno).ExecuteDataSet.Tables(0)
            Return dtt.FirstCell(Of Integer)(0)
        End Using
    End Function

    Public Function Get_EquivalenciaTempoParaTurmas(ByVal pkTempoLectivoTurmaA As Integer, ByVal pksTurmaX As List(Of Integer)) As Dictionary(Of Integer, TempoLectivoTurma)
        'Preencher dicionario
        Dim res As New Dictionary(Of Integer, TempoLectivoTurma)

        ' Loads the given slot by key; its Tempo is the value matched in the other classes.
        Dim tempoTurmaA As New TempoLectivoTurma(pkTempoLectivoTurmaA)
        ' Fetches every slot of the listed classes that has the same Tempo as the given slot.
        Dim tempoTurmaX = DB.Select().From(TempoLectivoTurma.Schema).Where(TempoLectivoTurma.Columns.Fk_Turma).In(pksTurmaX).And(TempoLectivoTurma.Columns.Tempo).IsEqualTo(tempoTurmaA.Tempo).ExecuteAsCollection(Of TempoLectivoTurmaCollection)()

        For Each item In tempoTurmaX
            ' Keyed by class, so if a class has several rows with that Tempo, the last one read is
            ' kept.
            res(item.Fk_Turma) = item
        Next

        ' Written after the loop, so the given slot replaces any entry already stored for its own
        ' class.
        res(tempoTurmaA.Fk_Turma) = tempoTurmaA
        Return res
    End Function

    Public Function Get_EquivalenciaTemposParaTurmas(ByVal pkTempoLectivoTurmaMinA As Integer, ByVal pkTempoLectivoTurmaMaxA As Integer, ByVal pksTurmaX As List(Of Integer)) As Dictionary(Of Integer, List(Of TempoLectivoTurma))
        'Preencher dicionario
        Dim res As New Dictionary(Of Integer, List(Of TempoLectivoTurma))

        ' Base slots are all rows whose primary key lies between min and max inclusive, whatever
        ' class they belong to.
        Dim tempoTurmaBase = DB.Select().From(TempoLectivoTurma.Schema).Where(TempoLectivoTurma.Columns.Pk_TempoLectivoTurma).IsBetweenAnd(pkTempoLectivoTurmaMinA, pkTempoLectivoTurmaMaxA).ExecuteAsCollection(Of TempoLectivoTurmaCollection)()
        ' Picks slots of the listed classes whose Tempo equals any Tempo among the base slots.
        Dim tempoTurmaX = DB.Select().From(TempoLectivoTurma.Schema).Where(TempoLectivoTurma.Columns.Fk_Turma).In(pksTurmaX).And(TempoLectivoTurma.Columns.Tempo).In(From x In tempoTurmaBase Select x.Tempo).ExecuteAsCollection(Of TempoLectivoTurmaCollection)()

        ' Rows are grouped by class. Base rows come after the listed classes' rows, so a class's
        ' list holds its rows in that order.
        For Each item In tempoTurmaX.Concat(tempoTurmaBase)
            If res.ContainsKey(item.Fk_Turma) Then
                res(item.Fk_Turma).Add(item)
            Else
                res(item.Fk_Turma) = {item}.ToList
            End If
        Next

        Return res
    End Function

    Public Function Get_PKsTurmaAnoLectivo(ByVal anoLectivo As Integer) As List(Of Integer)
        ' The column is aliased so Distinct can find it by the name "Pk_Turma".
        Using dtt = DB.Select(Turma.Columns.Pk_Turma + " Pk_Turma").From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)
            Return dtt.Distinct("Pk_Turma")
        End Using
    End Function

    Public Function Get_TurmaAndMatriculaDoutroAnoDoCursoCEFOuVOC(ByVal pkMatricula As Integer) As List(Of Integer)
        ' The result is [class key, enrollment key]. It stays {0, 0} when the level is not a
        ' two-year course or no match is found.
        Dim res = {0, 0}.ToList()

        Dim matricula As New Matricula(pkMatricula)

        ' Only enrollments whose Fk_Nivel is in the two-year CEF or VOC sets go on to the query.
        If Not UtilService._CEFs2Anos.Contains(matricula.Fk_Nivel) AndAlso Not UtilService._VOCs2Anos.Contains(matricula.Fk_Nivel) Then Return res

        Dim sqlText As String

        ' Walks from the enrollment (CM) to its class (CT), offer and matrix to reach the course.
        ' It then takes every matrix, offer and class (OT) of that course, and the same student's
        ' enrollment (OM) in OT, keeping only rows from a different school year.
        sqlText = "SELECT TOP 1 OT." & Turma.Columns.Pk_Turma & " PK_Turma, OM." & Matricula.Columns.Pk_Matricula & " PK_Matricula" & _
        " FROM " & Tables.Matricula & " CM" & _
        " JOIN " & Tables.Turma & " CT ON CT." & Turma.Columns.Pk_Turma & " = CM." & Matricula.Columns.Fk_Turma & _
        " JOIN " & Tables.OfertaCurricular & " COC ON CT." & Turma.Columns.Pk_Turma & " = COC." & OfertaCurricular.Columns.Fk_Turma & _
        " JOIN " & Tables.MatrizCurricular & " CMC ON COC." & OfertaCurricular.Columns.Fk_MatrizCurricular & " = CMC." & MatrizCurricular.Columns.Pk_MatrizCurricular & _
        " JOIN " & Tables.MatrizCurricular & " OMC ON CMC." & MatrizCurricular.Columns.Fk_Curso & " = OMC." & MatrizCurricular.Columns.Fk_Curso & _
        " JOIN " & Tables.OfertaCurricular & " OOC ON OMC." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = OOC." & OfertaCurricular.Columns.Fk_MatrizCurricular & _
        " JOIN " & Tables.Turma & " OT ON OOC." & OfertaCurricular.Columns.Fk_Turma & " = OT." & Turma.Columns.Pk_Turma & _
        " JOIN " & Tables.Matricula & " OM ON CM." & Matricula.Columns.Fk_Aluno & " = OM." & Matricula.Columns.Fk_Aluno & " AND OM." & Matricula.Columns.Fk_Turma & " = OT." & Turma.Columns.Pk_Turma & _
        " WHERE OT." & Turma.Columns.AnoLectivo & " <> CT." & Turma.Columns.AnoLectivo & _
        " AND CM." & Matricula.Columns.Pk_Matricula & " = @pkMatricula "

        ' The enrollment key is passed as the @pkMatricula parameter, not concatenated into the
        ' text.
        Dim dtt = SQL.Q(BdItem.EnsinoBasico, sqlText, SQL.Parameter("pkMatricula", pkMatricula))

        If dtt.Rows.Count > 0 Then
            ' Try falls back to 0 for each column if its value cannot be read.
            res(0) = dtt.Rows(0).Try("PK_Turma", 0)
            res(1) = dtt.Rows(0).Try("PK_Matricula", 0)
        End If

        Return res
    End Function

    Public Function Get_TurmaAnoAnteriorDoCursoCEFOuVOC(ByVal pkTurma As Integer) As Integer
        Dim turmaActual As New Turma(pkTurma)
        ' Here the class's Fk_Ano is checked against the same two-year sets, and any other class
        ' returns 0 without querying.
        If Not UtilService._CEFs2Anos.Contains(turmaActual.Fk_Ano) AndAlso Not UtilService._VOCs2Anos.Contains(turmaActual.Fk_Ano) Then Return 0

        Dim sqlText As String
        ' Follows the same course path as the enrollment query, but only to classes with an
        ' earlier school year than the given class.
        sqlText = "SELECT TOP 1 OT." & Turma.Columns.Pk_Turma & _
        " FROM " & Tables.Turma & " CT" & _
        " JOIN " & Tables.OfertaCurricular & " CO ON CT." & Turma.Columns.Pk_Turma & " = CO." & OfertaCurricular.Columns.Fk_Turma & _
        " JOIN " & Tables.MatrizCurricular & " CM ON CO." & OfertaCurricular.Columns.Fk_MatrizCurricular & " = CM." & MatrizCurricular.Columns.Pk_MatrizCurricular & _
        " JOIN " & Tables.MatrizCurricular & " OM ON CM." & MatrizCurricular.Columns.Fk_Curso & " = OM." & MatrizCurricular.Columns.Fk_Curso & _
        " JOIN " & Tables.OfertaCurricular & " OO ON OM." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = OO." & OfertaCurricular.Columns.Fk_MatrizCurricular & _
        " JOIN " & Tables.Turma & " OT ON OO." & OfertaCurricular.Columns.Fk_Turma & " = OT." & Turma.Columns.Pk_Turma & _
        " WHERE OT." & Turma.Columns.AnoLectivo & " < CT." & Turma.Columns.AnoLectivo & _
        " AND CT." & Turma.Columns.Pk_Turma & " = @pkTurma "

        Using dtt = SQL.Q(BdItem.EnsinoBasico, sqlText, SQL.Parameter("pkTurma", pkTurma))
            Return dtt.FirstCell(0)
        End Using

    End Function

    ''' <summary>
    ''' For each option, -1 means leave unchanged, 1 sets True and any other value sets False. Only
    ''' block1p and publish1p decide whether their group of three is applied. Example: block1p = 1
    ''' with block2p left at -1 sets Bloquear1P True and Bloquear2P False.
    ''' </summary>
    Public Sub SetCommonSettingsOnThisSchoolYear(ByVal schoolyear As Integer, ByVal user As String, ByVal ip As String, Optional ByVal block1p As Integer = -1, Optional block2p As Integer = -1, Optional block3p As Integer = -1, Optional ByVal publish1p As Integer = -1, Optional ByVal publish2p As Integer = -1, Optional ByVal publish3p As Integer = -1)
        Dim s = New DadosExtraTurmaService

        ' Visits every class of the given school year, reading its key and the raw extra-data
        ' text.
        For Each row As System.Data.DataRow In DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.DadosExtra).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(schoolyear).ExecuteDataSet().Tables(0).Rows
            Dim pkTurma = row.Try(Turma.Columns.Pk_Turma, 0)

            Dim dadosExtra = row.Try(Turma.Columns.DadosExtra, "")
            ' Turns the stored extra data into the evaluation settings object that is changed
            ' below.
            Dim configs = s.[Get](Of DataStructRegular.ConfigTurmaAvaliacao)(dadosExtra)
            Dim considerChanges As Boolean = False

            If block1p <> -1 Then
                configs.Bloquear1P = (block1p = 1)
                configs.Bloquear2P = (block2p = 1)
                configs.Bloquear3P = (block3p = 1)
                considerChanges = True
            End If

            If publish1p = -1 Then
            Else
                configs.Publicar1P = (publish1p = 1)
                configs.Publicar2P = (publish2p = 1)
                configs.Publicar3P = (publish3p = 1)
                considerChanges = True
            End If

            ' A class is written back only when at least one group was supplied, so calling with
            ' all defaults changes nothing.
            If Not considerChanges Then Continue For
            ' Saves the updated settings for this class, passing the user and ip along with them.
            s.[Set](Of DataStructRegular.ConfigTurmaAvaliacao)(pkTurma, configs, user, ip)
        Next
    End Sub

#End Region

End Class
End Namespace
