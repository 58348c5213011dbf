' Builds the lists of subjects, support lessons and saved grid names that a timetable import needs
' for a class or a teacher. GetDisciplinasTurma reads a class's curriculum offerings per shift and
' labels each group through GetGruposOpacao. For each subject offered in more than one shift, it
' adds an extra entry with shift "0" and flags the related entries.
' GetDisciplinasTurmaProfissional does the same for vocational classes, starting from a DataTable.
' The grid-name accessors store and read preferences through the two shared Comum helpers, under
' keys built as "Grelha...Importador#year".
Imports InovarDal
Imports InovarDal.DALGERAL
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Collections.Lists
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Extensions.Data.DataTables
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.SQL

Public Class HelperImportacaoHorarios
    ''' <summary>
    ''' Returns one entry per offering row plus, for each subject/group/type key offered in more
    ''' than one distinct IDOfertaTurno, one extra aggregate entry with Turno "0".
    ''' </summary>
    Public Shared Function GetDisciplinasTurma(idTurma As Integer) As List(Of DisciplinasGalmelioImportarHorarios)

        Dim listTotal As New List(Of DisciplinasGalmelioImportarHorarios)

        ' The left outer join keeps subjects that have no type correspondence; for those,
        ' Fk_TipoDisciplina comes back empty and is read below as 0. Rows are ordered by class and
        ' then by matrix Ordem, so the list follows the curriculum order.
        Dim dtDisciplinasTurma As DataTable = DALEnsinoBasico.DB.Select(
               DALEnsinoBasico.OfertaTurno.Columns.Numero,
               DALEnsinoBasico.Disciplina.Columns.Pk_Disciplina,
               DALEnsinoBasico.Disciplina.Columns.NomeExtenso,
               DALEnsinoBasico.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
               DALEnsinoBasico.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
               DALEnsinoBasico.OfertaCurricular.Columns.Fk_Turma,
               DALEnsinoBasico.OfertaTurno.Columns.Pk_OfertaTurno
               ).From(DALEnsinoBasico.Disciplina.Schema).InnerJoin(DALEnsinoBasico.MatrizCurricular.Fk_DisciplinaColumn, DALEnsinoBasico.Disciplina.Pk_DisciplinaColumn) _
                            .InnerJoin(DALEnsinoBasico.OfertaCurricular.Fk_MatrizCurricularColumn, DALEnsinoBasico.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                .InnerJoin(DALEnsinoBasico.OfertaTurno.Fk_OfertaCurricularColumn, DALEnsinoBasico.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .LeftOuterJoin(DALEnsinoBasico.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALEnsinoBasico.MatrizCurricular.Pk_MatrizCurricularColumn) _
                           .Where(DALEnsinoBasico.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                .OrderAsc(DALEnsinoBasico.OfertaCurricular.Columns.Fk_Turma, DALEnsinoBasico.MatrizCurricular.Columns.Ordem) _
                           .ExecuteDataSet().Tables(0)

        ' Loaded once per call. A grupo of 0, or one missing from the dictionary, gets "" as its
        ' description through the Try default.
        Dim cfDic = GetGruposOpacao()

        For Each row As DataRow In dtDisciplinasTurma.Rows

            Dim numeroDiscNook = row.Try(DALEnsinoBasico.OfertaTurno.Columns.Numero, 0)
            Dim pkDisc = row.Try(DALEnsinoBasico.Disciplina.Columns.Pk_Disciplina, 0)
            Dim nomeDisc = row.Try(Of String)(DALEnsinoBasico.Disciplina.Columns.NomeExtenso, "")
            Dim grupo = row.Try(DALEnsinoBasico.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim abrevTipo = row.Try(DALEnsinoBasico.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
            Dim pkOfertaTurno = row.Try(DALEnsinoBasico.OfertaTurno.Columns.Pk_OfertaTurno, 0)

            Dim descGrupo = cfDic.Try(grupo, "")


            ' Rows whose subject key reads as 0 are dropped.
            If pkDisc = 0 Then
                Continue For
            Else

                ' MostraTipo starts true only when a type id was found (abrevTipo > 0).
                listTotal.Add(New DisciplinasGalmelioImportarHorarios() With {
                              .GrupoDescricao = descGrupo,
                              .Disciplina = nomeDisc,
                              .Grupo = grupo,
                              .IDTipo = abrevTipo,
                              .Turno = numeroDiscNook.ToString(),
                              .IDOfertaTurno = pkOfertaTurno,
                              .MostraTipo = abrevTipo > 0,
                              .IDDisciplina = pkDisc
                              })
            End If
        Next

        Dim listSoAdd As New List(Of DisciplinasGalmelioImportarHorarios)
        Dim listaRepetidaTurno As New List(Of System.Tuple(Of Integer, Integer, Integer))
        ' Example: subject 5, group 2, type 0 offered in shift 1 and shift 2 gives two distinct
        ' IDOfertaTurno values, so the tuple (5,2,0) is recorded.
        For Each keys In (From l In listTotal Select l.IDDisciplina, l.Grupo, l.IDTipo).Distinct()

            If ((From l In listTotal Where l.IDDisciplina = keys.IDDisciplina And l.Grupo = keys.Grupo And l.IDTipo = keys.IDTipo).Distinct(Function(x) x.IDOfertaTurno).Count) > 1 Then
                listaRepetidaTurno.Add(New Tuple(Of Integer, Integer, Integer)(keys.IDDisciplina, keys.Grupo, keys.IDTipo))
            End If
        Next

        For Each keys In listaRepetidaTurno

            ' Because the filter fixes all three keys, each of the two inner loops runs for a
            ' single value. Exactly one aggregate is therefore built per recorded tuple.
            Dim gruposRepetidos As IEnumerable(Of DisciplinasGalmelioImportarHorarios) = (From l In listTotal Where l.IDDisciplina = keys.Item1 AndAlso l.Grupo = keys.Item2 AndAlso l.IDTipo = keys.Item3)

            For Each IDTipoDiscplinarList In (From l In gruposRepetidos Select l.IDTipo).Distinct()

                For Each grupoDisciplinarList In (From l In gruposRepetidos Where l.IDTipo = IDTipoDiscplinarList Select l.Grupo).Distinct().ToList()
                    Dim n = gruposRepetidos.FirstOrDefault(Function(l) l.Grupo = grupoDisciplinarList AndAlso l.IDTipo = IDTipoDiscplinarList)

                    If n IsNot Nothing Then

                        ' The aggregate copies the first matching entry but uses shift "0",
                        ' IDOfertaTurno 0 and MostraTipo False.
                        listSoAdd.Add(New DisciplinasGalmelioImportarHorarios With {
                        .GrupoDescricao = n.GrupoDescricao, .Disciplina = n.Disciplina, .Grupo = n.Grupo, .IDTipo = n.IDTipo, .MostraTipo = False, .Turno = "0", .IDOfertaTurno = 0, .IDDisciplina = n.IDDisciplina})
                    End If
                Next
            Next
        Next

        ' The aggregates are added only after the loops finish, because gruposRepetidos is a lazy
        ' query over listTotal and changing the list during that enumeration would throw.
        listTotal.AddRange(listSoAdd)
        For Each keys In listaRepetidaTurno

            ' For the example, this now holds the shift 1, shift 2 and shift 0 entries.
            Dim list = (From l In listTotal Where l.IDDisciplina = keys.Item1 AndAlso l.Grupo = keys.Item2 AndAlso l.IDTipo = keys.Item3).ToList()

            Dim mostratem As Boolean = (list.Distinct(Function(x) x.IDTipo).Count > 1)
            Dim temMaisQueUmturno As Boolean = (list.Distinct(Function(x) x.IDOfertaTurno).Count > 1)

            ' MostraTipo is only OR-ed here, so it can turn true but is never cleared. Entries
            ' whose key is not in listaRepetidaTurno keep TemMaisQueUmturno untouched.
            For Each item In list
                item.MostraTipo = item.MostraTipo OrElse mostratem
                item.TemMaisQueUmturno = temMaisQueUmturno
            Next
        Next


        Return listTotal
    End Function

    ''' <summary>
    ''' Maps each GrupoOpcaoDisciplinar key to its Abreviatura, read fresh from the database on
    ''' every call.
    ''' </summary>
    Private Shared Function GetGruposOpacao() As Dictionary(Of Integer, String)
        Dim grupos = DALMISI.DB.Select().From(DALMISI.GrupoOpcaoDisciplinar.Schema).ExecuteAsCollection(Of DALMISI.GrupoOpcaoDisciplinarCollection)()
        Return grupos.ToDictionary(Function(k) k.Pk_GrupoOpcaoDisciplinar, Function(v) v.Abreviatura)
    End Function

    ''' <summary>
    ''' Vocational variant; its rows come already shaped from
    ''' HorarioProfissional.GetDisciplinasTurma with columns Pk_Disciplina, NomeExtenso,
    ''' FK_GrupoOpcaoDisciplinar, Numero and FK_ComponenteFormacao.
    ''' </summary>
    Public Shared Function GetDisciplinasTurmaProfissional(idTurma As Integer) As List(Of DisciplinasGalmelioImportarHorariosProfissional)
        Dim listTotal As New List(Of DisciplinasGalmelioImportarHorariosProfissional)

        Dim DisciplinasTurma As DataTable = BriteRix.Profissional.HorarioProfissional.GetDisciplinasTurma(idTurma)
        Dim Disciplinas As List(Of Integer) = DisciplinasTurma.Distinct("Pk_Disciplina")

        Dim Repetidos As New Dictionary(Of Integer, Boolean)

        For Each item In Disciplinas
            Dim drDisciplinas As DataRow() = DisciplinasTurma.Select(" Pk_Disciplina = " & item)
            ' Counts rows, not distinct Numero values. Example: subject 7 appearing in rows with
            ' Numero 1 and 2 gives True.
            Repetidos(item) = (From x In drDisciplinas Select x("Numero")).Count > 1
        Next

        For Each row As DataRow In DisciplinasTurma.Rows

            Dim disciplinaId = row.Try("Pk_Disciplina", 0)
            Dim disciplinaNome = row.Try("NomeExtenso")
            Dim idGrupo = row.Try("FK_GrupoOpcaoDisciplinar", 0)
            Dim turno = row.Try("Numero", 0)
            Dim idTipoDisciplina = row.Try("FK_ComponenteFormacao", 0)
            ' Repetidos has an entry for every Pk_Disciplina value read above, so the lookup here
            ' finds a key for each row.
            listTotal.Add(New DisciplinasGalmelioImportarHorariosProfissional(disciplinaId, disciplinaNome, idGrupo, turno, Repetidos(disciplinaId), idTipoDisciplina))
        Next

        Dim lista As IEnumerable(Of Integer) = (From l In Repetidos Where l.Value = True Select l.Key)

        For Each disciplina In lista
            ' Iterates a ToList snapshot, so adding to listTotal inside the loop is allowed.
            For Each item In listTotal.Where(Function(x) x.IDDisciplina = disciplina).ToList()
                ' Re-reads listTotal on every pass, so at most one shift-0 entry is added per
                ' repeated subject. None is added if the data already contains a row with Numero
                ' 0.
                If listTotal.Where(Function(x) x.IDDisciplina = item.IDDisciplina AndAlso CInt(x.Turno) = 0).Count = 0 Then
                    listTotal.Add(New DisciplinasGalmelioImportarHorariosProfissional(disciplina, item.Disciplina, item.IDGrupo, 0, True, item.TipoDisciplina))

                End If
            Next
        Next

        ' The sort key is whatever AgregaPropriadades returns for each entry.
        Return listTotal.OrderBy(Function(x) x.AgregaPropriadades()).ToList()
    End Function

    Public Shared Function GetHistorico(anoLetivo As Integer) As List(Of String)
        Dim sqlCommand = "SELECT item FROM H_CorrespondenciasHorarios WHERE item LIKE @pAno"

        ' Example: anoLetivo 2024 gives the pattern "%2024#%", which matches items containing 2024
        ' followed by '#'.
        Dim p As System.Data.SqlClient.SqlParameter = New System.Data.SqlClient.SqlParameter("pAno", "%" & anoLetivo & "#%")
        Dim listSql = SQL.Q(BdItem.GalmelioEntidades, sqlCommand, p)


        Dim result = listSql.Distinct(Of String)("item")

        Dim resultDates As New List(Of String)

        For Each item In result
            ' The text after the first '#' is taken as a date; items without a '#' are skipped.
            Dim separador As String() = item.ToString().Split("#"c)
            If separador.Count < 2 Then
                Continue For
            End If

            ' CDate parses with the current culture and throws InvalidCastException on text it
            ' cannot read.
            Dim data As Date = CDate(separador(1))
            ' Keeps dates from 1 September of the previous year onward; for anoLetivo 2024 the
            ' cutoff is 2023-09-01.
            If data < New Date(anoLetivo - 1, 9, 1) Then
                Continue For
            End If
            resultDates.Add(separador(1))
        Next

        ' Removes duplicate strings and orders them newest first by parsed date rather than by
        ' text.
        Return (From x In resultDates.Distinct() Order By CDate(x) Descending).ToList()
    End Function

    ''' <summary>
    ''' Combines basic-education support lessons with vocational ones when that subsystem exists,
    ''' then groups them by subject, name, group and class type. The result has one entry per
    ''' combination, however many lessons share it.
    ''' </summary>
    Public Shared Function GetApoiosProfessor(idProfessor As Integer, anoLectivo As Integer) As List(Of ApoiosGalmelioImportarHorarios)
        Dim apService = New TalroZo.EnsinoBasico.ApoiosService()
        Dim aEB = apService.DaListaAulasApoio(idProfessor, anoLectivo)

        ' The vocational service is called only when SubSistema.TemProfissional(False) returns
        ' true.
        If SubSistema.TemProfissional(False) Then
            Dim _apService = New TalroZo.GLOBAL_.Profissional.ProfissionalApoiosService()
            Dim aPRF = _apService.DaListaAulasApoio(idProfessor, anoLectivo, False)
            aEB.AddRange(aPRF)
        End If


        Return (From a In aEB
                Let tipo = If(a.ModalidadeEnsino = ModalidadeDeEnsino.Profissional, TipoTurma.Profissional, TipoTurma.Classe)
                Group a By key = New With {Key .IDDisciplina = a.FK_Disciplina, Key .Disciplina = a.Disciplina, Key .GrupoApoio = a.Grupo, Key .TipoTurma = tipo}
                Into Apoios = Group
                Select New ApoiosGalmelioImportarHorarios With {.IDProfessor = idProfessor _
                , .IDDisciplina = key.IDDisciplina _
                , .Disciplina = key.Disciplina _
                , .GrupoApoio = key.GrupoApoio _
                , .TipoTurma = key.TipoTurma}).ToList()
    End Function

    ''' <summary>
    ''' Metodo que devolve o nome da grelha guardada nas preferencias.
    ''' </summary>
    Public Shared Function GetNomeGrelhaCargos(anoLectivo As Integer) As String
        ' The year in the key keeps one saved grid name per school year.
        Return GetNomeGrelhaComum($"GrelhaParaCargosImportador#{anoLectivo}")
    End Function

    ''' <summary>
    ''' Metodo que insere a nova grelha nos preferencia.
    ''' </summary>
    Public Sub SetNomeGrelhaCargos(anoLectivo As Integer, nomeGrelha As String)
        SetNomeGrelhaComum($"GrelhaParaCargosImportador#{anoLectivo}", nomeGrelha)
    End Sub

    ''' <summary>
    ''' Metodo que devolve o nome da grelha guardada nas preferencias.
    ''' </summary>
    Public Shared Function GetNomeGrelhaApoios(anoLectivo As Integer) As String
        Return GetNomeGrelhaComum($"GrelhaParaApoiosImportador#{anoLectivo}")
    End Function

    ''' <summary>
    ''' Metodo que insere a nova grelha nos preferencia.
    ''' </summary>
    Public Sub SetNomeGrelhaApoios(anoLectivo As Integer, nomeGrelha As String)
        SetNomeGrelhaComum($"GrelhaParaApoiosImportador#{anoLectivo}", nomeGrelha)
    End Sub

    Private Shared Function GetNomeGrelhaComum(key As String) As String
        ' A missing preference comes back as Nothing and is turned into "", so callers always get
        ' a string.
        Dim nome As String = NewModelPersistence.DeSerializeModel(Of String)(key)
        If nome Is Nothing Then nome = ""
        Return nome
    End Function

    Private Sub SetNomeGrelhaComum(key As String, nomeGrelha As String)
        ' SerializeModel takes the value first and the key second, the reverse of
        ' SetNomeGrelhaComum's parameters.
        NewModelPersistence.SerializeModel(Of String)(nomeGrelha, key)
    End Sub
End Class
