' Reads and writes per-school-year configuration for electronic enrolment: the date windows for
' each curricular year, the basic-education disciplines offered for years 7 to 9, and the
' discipline offer of secondary courses. Each Get method queries its table through SubSonic and
' turns the rows into DTOs, adding placeholder entries with key 0 where rows are missing. Each
' Save method takes those DTOs back and writes them with BatchSave. GetDisciplinasOferta builds
' the discipline dictionary that GetInfoDisciplinasOferta expects, and GetInfoDisciplinasOferta
' leaves its query result in a field that each later call replaces. Both offer savers delete the
' rows marked as unused before batch-saving the rest.
Imports System.Collections.Generic
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports SubSonic

Namespace Consulta
Public Class ConfMatriculasElectronicasService


    ''' <summary>
    ''' Holds the discipline-offer rows last read by GetInfoDisciplinasOferta for the requested
    ''' school year. Each call replaces it, so an instance shared across calls keeps only the latest
    ''' year's rows.
    ''' </summary>
    Private dtDiscNaBd As DataTable
    ''' <summary>
    ''' Label of the pre-school entry. The filter in GetDatasParaMatElec repeats the same text as a
    ''' literal, so both must change together.
    ''' </summary>
    Private Const CrechePreId As String = "Creche/Pré"


#Region "Datas de MatElec"
    ''' <summary>
    ''' Takes the Ano of the first row flagged Activo and turns a null value into 0. The Object
    ''' result is converted to Integer on return.
    ''' </summary>
    Public Function GetAnoLectivoActivo() As Integer
        Dim qy As SqlQuery = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).From(InovarDal.DALIDENT.AnoLectivo.Schema).Where(InovarDal.DALIDENT.AnoLectivo.Columns.Activo).IsEqualTo(True)
        Dim dt As DataTable = qy.ExecuteDataSet().Tables(0)
        Dim anolectivo = dt.Rows(0)(0)
        If (anolectivo Is DBNull.Value) Then
            anolectivo = 0
        End If
        Return anolectivo
    End Function
    Public Function GetDatasParaMatElec(ByVal anolectivo As Integer) As List(Of DTODatasMatElec)

        Dim l As New List(Of DTODatasMatElec)

        ' Loads every date window stored for the school year, one row per curricular-year label.
        Dim qy As SqlQuery = DB.Select(EpocasMatriculaElectronica.Columns.Pk_EpocaME, EpocasMatriculaElectronica.Columns.AnoCurricular, _
                                           EpocasMatriculaElectronica.Columns.DataInicio, EpocasMatriculaElectronica.Columns.DataFim, EpocasMatriculaElectronica.Columns.DataFimAvaliacoes) _
                                   .From(EpocasMatriculaElectronica.Schema) _
                                   .Where(EpocasMatriculaElectronica.Columns.AnoLectivo).IsEqualTo(anolectivo)
        Dim dt As DataTable = qy.ExecuteDataSet().Tables(0)


        ' With nothing stored, builds the pre-school entry plus 1º to 8º, all with key 0 and empty
        ' dates. That makes 9 entries, so the block below then appends 9º to 12º, giving 13.
        If dt.Rows.Count = 0 Then 'não tem datas, devolve lista sem datas
            l.Add(New DTODatasMatElec(0, CrechePreId, "", "", "", False))
            For i = 1 To 8
                l.Add(New DTODatasMatElec(0, i & "º", "", "", "", True))
            Next i
        Else
            ' Adds a pre-school placeholder at the head of the list only when no stored row
            ' carries that label, so the entry is never duplicated.
            Dim rows = dt.Select(EpocasMatriculaElectronica.Columns.AnoCurricular & " = 'Creche/Pré'")
            If Not rows.Any Then
                l.Add(New DTODatasMatElec(0, CrechePreId, "", "", "", False))
            End If

            ' The school-wide flag is fetched once and then narrowed to each curricular year
            ' inside the loop.
            Dim averbamentoativo = AverbamentoPorDefeitoSecundarioService.EscolaComAverbamentoPorDefeitoAtivo(1)
            For Each dr As DataRow In dt.Rows
                Dim anocurr = dr.Try(EpocasMatriculaElectronica.Columns.AnoCurricular, "")
                Dim averbamentoativopoano = AverbamentoPorDefeitoSecundarioService.EscolaComAverbamentoPorDefeitoAtivoPorAnoCurricular(averbamentoativo, anocurr)
                ' Null dates fall back to 1 January 1900 and are formatted as dd/mm/yyyy strings
                ' like the stored dates.
                l.Add(New DTODatasMatElec(dr.Try(EpocasMatriculaElectronica.Columns.Pk_EpocaME, 0), anocurr, _
                                      dr.Try(EpocasMatriculaElectronica.Columns.DataInicio, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, dr.Try(EpocasMatriculaElectronica.Columns.DataFim, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, dr.Try(EpocasMatriculaElectronica.Columns.DataFimAvaliacoes, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, averbamentoativopoano))
            Next
        End If

        ' A count of exactly 9 is taken to mean pre-school plus 1º to 8º, so 9º to 12º are
        ' appended with key 0 and empty dates. Any other count, for example 10 stored rows, leaves
        ' the list unchanged.
        If l.Count = 9 Then
            'esolas apenas com ensino básico
            Dim averbamentoativo = AverbamentoPorDefeitoSecundarioService.EscolaComAverbamentoPorDefeitoAtivo(1)
            For i = 9 To 12
                Dim anocurr = i & "º"
                Dim averbamentoativopoano = AverbamentoPorDefeitoSecundarioService.EscolaComAverbamentoPorDefeitoAtivoPorAnoCurricular(averbamentoativo, anocurr)
                l.Add(New DTODatasMatElec(0, anocurr, "", "", "", averbamentoativopoano))
            Next i
        End If

        Return l

    End Function

    ''' <summary>
    ''' Writes every entry of the list for the given school year, whether it came from the database
    ''' or from a placeholder. A date string that util.EData rejects is stored as no value instead
    ''' of being assigned.
    ''' </summary>
    Sub SaveListaEpocas(ByVal epocaslist As List(Of DTODatasMatElec), ByVal anolectivo As Integer)
        Dim eme As New EpocasMatriculaElectronicaCollection

        Dim util As New GLOBAL_.UtilService
        For Each dto As DTODatasMatElec In epocaslist
            ' Loads the record by the entry's key. Placeholder entries carry key 0.
            Dim o As New EpocasMatriculaElectronica(dto.PK_EpocaME)
            o.AnoCurricular = dto.AnoCurricular
            o.AnoLectivo = anolectivo

            If (util.EData(dto.Inicio)) Then
                o.DataInicio = dto.Inicio
            Else
                o.DataInicioHasValue = False
            End If
            If (util.EData(dto.Fim)) Then
                o.DataFim = dto.Fim
            Else
                o.DataFimHasValue = False
            End If

            If (util.EData(dto.FimAvaliacoes)) Then
                o.DataFimAvaliacoes = dto.FimAvaliacoes
            Else
                o.DataFimAvaliacoesHasValue = False
            End If

            eme.Add(o)
        Next

        ' All records are saved together after the loop, so nothing is written if building the
        ' collection throws midway.
        eme.BatchSave()
    End Sub

    ''' <summary>
    ''' The idano argument is shifted by 4 to reach the curricular-year label, so idano 11 queries
    ''' "7º". The method returns True when the end date has a year of 1900 or earlier, or when the
    ''' end date falls after the given day. On the end day itself, or any later day, it returns
    ''' False.
    ''' </summary>
    Function VerificaSeEstaEmPeriodoAvaliacao(ByVal anolectivo As Integer, ByVal data As Date, ByVal idano As Integer) As Boolean
        'vai buscar a data de fim de avaliações do ano de escolaridade
        Dim qy As SqlQuery = DB.Select(EpocasMatriculaElectronica.Columns.DataFimAvaliacoes) _
          .From(EpocasMatriculaElectronica.Schema) _
          .Where(EpocasMatriculaElectronica.Columns.AnoLectivo).IsEqualTo(anolectivo) _
          .And(EpocasMatriculaElectronica.Columns.AnoCurricular).IsEqualTo(idano - 4 & "º")
        ' Only the first column of the first matching row is read.
        Dim dtfimperiodo As Date = qy.ExecuteScalar(Of Date)()
        If dtfimperiodo.Year <= 1900 Then
            Return True 'não há data logo "nunca" está em periodo avaliação
        End If
        'compara as 2 datas (a data do sistema - tem horas) ou (a data que vem em parametro - por norma uma data sem horas)
        'para evitar problemas de comparação com horas fixa as duas datas a 00:00 horas
        Return dtfimperiodo.Date > data.Date
    End Function

    ''' <summary>
    ''' Builds one DTO per discipline in DCTotalDisc for the school year, following the dictionary's
    ''' order. Stored rows whose discipline is not in the dictionary are ignored. With mostratudo
    ''' False, disciplines without a stored row are left out, so an empty table yields an empty list
    ''' through the Else branch.
    ''' </summary>
    Function GetInfoDisciplinasOferta(ByVal p_anolectivo As Integer, ByVal DCTotalDisc As Dictionary(Of Integer, String), ByVal mostratudo As Boolean) As List(Of DTODisciplinasOferta)
        Dim l As New List(Of DTODisciplinasOferta)

        dtDiscNaBd = (DB.Select(DisciplinasOfertaEscola.Columns.Pk_DisciplinaOferta, DisciplinasOfertaEscola.Columns.Fk_Disciplina, DisciplinasOfertaEscola.Columns.Uso7Ano, _
            DisciplinasOfertaEscola.Columns.Uso8Ano, DisciplinasOfertaEscola.Columns.Uso9Ano, DisciplinasOfertaEscola.Columns.Uso7AnoComp, DisciplinasOfertaEscola.Columns.Uso8AnoComp, DisciplinasOfertaEscola.Columns.Uso9AnoComp) _
                        .From(DisciplinasOfertaEscola.Schema) _
                        .Where(DisciplinasOfertaEscola.Columns.AnoLectivo).IsEqualTo(p_anolectivo)).ExecuteDataSet().Tables(0)

        'se nao houver, cria com defeitos (todos False)
        If (dtDiscNaBd).Rows.Count = 0 And mostratudo Then
            For Each kvp As KeyValuePair(Of Integer, String) In DCTotalDisc
                'use, use Comp
                l.Add(New DTODisciplinasOferta(0, kvp.Key, kvp.Value, False, False, False, False, False, False, False))
            Next
        Else 'senao ve qual a que falta, cria se necessário (branco)
            'faz o contrario, ve quais as que estao na bd e compara com a lista, assim despreza as que possam existir na bd e nao estar na dll
            For Each kvp As KeyValuePair(Of Integer, String) In DCTotalDisc
                ' The key is concatenated into the DataTable filter. If several rows match, only
                ' the first is used.
                Dim rows = dtDiscNaBd.Select(DisciplinasOfertaEscola.Columns.Fk_Disciplina & " = " & kvp.Key)
                If rows.Length = 0 Then
                    If Not mostratudo Then
                        Continue For
                    End If
                    l.Add(New DTODisciplinasOferta(0, kvp.Key, kvp.Value, False, False, False, False, False, False, False))
                Else
                    ' Stored entries get the row's key and flags, plus True in the last argument,
                    ' while the default entries above pass False there.
                    l.Add(New DTODisciplinasOferta(rows(0).Try(DisciplinasOfertaEscola.Columns.Pk_DisciplinaOferta, 0), kvp.Key, kvp.Value, rows(0).Try(DisciplinasOfertaEscola.Columns.Uso7Ano, False), _
                                                   rows(0).Try(DisciplinasOfertaEscola.Columns.Uso8Ano, False), _
                                                   rows(0).Try(DisciplinasOfertaEscola.Columns.Uso9Ano, False), rows(0).Try(DisciplinasOfertaEscola.Columns.Uso7AnoComp, False), _
                                                   rows(0).Try(DisciplinasOfertaEscola.Columns.Uso8AnoComp, False), rows(0).Try(DisciplinasOfertaEscola.Columns.Uso9AnoComp, False), True))
                End If
            Next
        End If
        Return l
    End Function

    ''' <summary>
    ''' Collects the distinct disciplines used in the curriculum matrices of courses with
    ''' Fk_NivelEnsino 4 and AnoLectivoFim 0, keyed by discipline key. The result is the dictionary
    ''' input for GetInfoDisciplinasOferta.
    ''' </summary>
    Function GetDisciplinasOferta() As Dictionary(Of Integer, String)
        Dim d As New Dictionary(Of Integer, String)


        Dim dt As DataTable = (DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso) _
                                           .From(Disciplina.Schema) _
                                           .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                                           .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                           .Where(Curso.Columns.Fk_NivelEnsino).IsEqualTo(4).And(Curso.Columns.AnoLectivoFim).IsEqualTo(0)).ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows
            ' Dictionary.Add throws on a repeated key, so one discipline key returned with two
            ' different names would stop the build.
            d.Add(dr.Try(Disciplina.Columns.Pk_Disciplina, 0), dr.Try(Disciplina.Columns.NomeExtenso))
        Next

        Return d
    End Function

    ''' <summary>
    ''' An entry with all six flags False is queued for deletion by its key, and every other entry
    ''' is written for the school year. For example, an entry with only Uso8AnoComp True is saved,
    ''' while one with all flags False is removed.
    ''' </summary>
    Sub SaveListaOfertas(ByVal disclist As List(Of DTODisciplinasOferta), ByVal p_anolectivo As Integer)

        Dim ofertalist As New DisciplinasOfertaEscolaCollection
        Dim idstodel As New List(Of Integer)
        'guardar so o necessario na bd
        For Each doferta As DTODisciplinasOferta In disclist

            Dim oferta As New DisciplinasOfertaEscola(doferta.PK_DiscOFerta)
            If Not doferta.Uso7Ano AndAlso Not doferta.Uso8Ano AndAlso Not doferta.Uso9Ano AndAlso Not doferta.Uso7AnoComp AndAlso Not doferta.Uso8AnoComp AndAlso Not doferta.Uso9AnoComp Then
                idstodel.Add(doferta.PK_DiscOFerta)
            Else
                oferta.Fk_Disciplina = doferta.Pk_Disciplina
                oferta.Uso7Ano = doferta.Uso7Ano
                oferta.Uso8Ano = doferta.Uso8Ano
                oferta.Uso9Ano = doferta.Uso9Ano
                oferta.Uso7AnoComp = doferta.Uso7AnoComp
                oferta.Uso8AnoComp = doferta.Uso8AnoComp
                oferta.Uso9AnoComp = doferta.Uso9AnoComp
                oferta.AnoLectivo = p_anolectivo
                ofertalist.Add(oferta)
            End If

        Next
        'retirar todos as que nao tem nenhuma checked
        Dim qdel As SqlQuery = DB.Delete().From(DisciplinasOfertaEscola.Schema).Where(DisciplinasOfertaEscola.Columns.Pk_DisciplinaOferta).In(idstodel)
        ' The delete runs as its own call before the batch save, so a failure in BatchSave leaves
        ' the deletions already applied.
        qdel.Execute()
        ofertalist.BatchSave()
    End Sub
#End Region

#Region "Secundário"

    Function GetTipoDisciplinaSecundario(pk_matrizcurricular As Integer) As Integer

        ' Loads the correspondence record whose Fk_MatrizCurricular equals the argument and
        ' returns its Fk_TipoDisciplina.
        Return New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, pk_matrizcurricular).Fk_TipoDisciplina

    End Function


    ''' <summary>
    ''' Returns every stored secondary offer row for the course, whatever the school year, numbered
    ''' 1, 2, 3 and so on in table order. The discipline name is left empty, missing Uso flags
    ''' default to True and missing Bloq flags default to False.
    ''' </summary>
    Public Function GetAlteracoesCurso(pk_curso As Integer) As List(Of DTODisciplinasSecundarioOferta)
        Dim l As New List(Of DTODisciplinasSecundarioOferta)
        Dim dt = DB.Select().From(DisciplinasSecundarioOfertaEscola.Schema).Where(DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).IsEqualTo(pk_curso).ExecuteDataSet.Tables(0)
        Dim orderlist = 1

        For Each dr As DataRow In dt.Rows
            l.Add(New DTODisciplinasSecundarioOferta(orderlist, dr.Try(DisciplinasSecundarioOfertaEscola.Columns.Pk_DisciplinaSecundarioOferta, 0), _
                                                     dr.Try(DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, 0), "", dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Uso10Ano, True), _
                                                     dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Uso11Ano, True), _
                                                     dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Uso12Ano, True), _
                                                     dr.Try(DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso, 0), _
                                                     dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Bloq10Ano, False), _
                                                     dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Bloq11Ano, False), dr.Try(Of Boolean)(DisciplinasSecundarioOfertaEscola.Columns.Bloq12Ano, False), _
                                                dr.Try(DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, 0), dr.Try(DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina, 0)))
            orderlist += 1
        Next

        Return l
    End Function

    ''' <summary>
    ''' An entry is deleted when, for each of years 10 to 12, its Uso flag equals its Bloq flag. For
    ''' example, Uso10 True with Bloq10 True and all other flags False is deleted, while Uso10 True
    ''' with Bloq10 False is kept. Kept entries are written together with their course, option group
    ''' and discipline type.
    ''' </summary>
    Sub SaveListaOfertasSecundario(ByVal disclist As List(Of DTODisciplinasSecundarioOferta), ByVal p_anolectivo As Integer)
        Dim ofertalist As New DisciplinasSecundarioOfertaEscolaCollection
        Dim idstodel As New List(Of Integer)
        'guardar so o necessario na bd
        For Each doferta As DTODisciplinasSecundarioOferta In disclist

            Dim oferta As New DisciplinasSecundarioOfertaEscola(doferta.PK_DiscSecOferta)
            'só existirá um tipo de discplina, o que não estiver selecionado em nada será apagado
            If doferta.Uso10ano = doferta.Bloq10ano AndAlso doferta.Uso11ano = doferta.Bloq11ano AndAlso doferta.Uso12ano = doferta.Bloq12ano Then
                idstodel.Add(doferta.PK_DiscSecOferta)
            Else
                oferta.Fk_Disciplina = doferta.Pk_Disciplina
                oferta.Uso10Ano = doferta.Uso10ano
                oferta.Uso11Ano = doferta.Uso11ano
                oferta.Uso12Ano = doferta.Uso12ano
                oferta.AnoLectivo = p_anolectivo
                oferta.Fk_Curso = doferta.FK_Curso
                oferta.Bloq10Ano = doferta.Bloq10ano
                oferta.Bloq11Ano = doferta.Bloq11ano
                oferta.Bloq12Ano = doferta.Bloq12ano
                oferta.Fk_GrupoOpcaoDisciplinar = doferta.fk_grupoopcaodisciplinar
                oferta.Fk_TipoDisciplina = doferta.fk_tipodisciplina
                ofertalist.Add(oferta)
            End If

        Next
        'retirar todos as que nao tem nenhuma checked
        Dim qdel As SqlQuery = DB.Delete().From(DisciplinasSecundarioOfertaEscola.Schema).Where(DisciplinasSecundarioOfertaEscola.Columns.Pk_DisciplinaSecundarioOferta).In(idstodel)
        ' As with the basic-education offer, the deletion is executed before the batch save and is
        ' not undone if the save fails.
        qdel.Execute()
        ofertalist.BatchSave()
    End Sub
#End Region
End Class
End Namespace
