' Carries a curriculum programme from the previous school year into a given one, and reports which
' distributions or disciplines already have domains. The first copy duplicates Dominio, Conteudo,
' Descritore and AnosDescritore rows, rewiring each child's foreign key through old-to-new id
' dictionaries and flagging the source domains as migrated. The second reads the same hierarchy as
' one joined table and recreates it as distribution domains, objectives and descriptors through
' the CurriculosService in sc. It passes each new parent id to its children. The lookup functions
' return distinct ids found in Dominio or DominioMetum rows.
Imports TalroZo.EnsinoBasico
Imports TalroZo.CadernetaDoAluno.BusinessLayer
Imports TalroZo.DALDTOs
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Namespace CadernetaDoAluno
Public Class ImportacoesProgramasService


    ''' <summary>
    ''' Used by CopyProgramaByIDDisciplinaAnoLetivo2 to save each new domain, objective and
    ''' descriptor and to get back their ids.
    ''' </summary>
    Private sc As New CurriculosService
    ''' <summary>
    ''' Each level must be saved before the next, so its new keys exist for remapping the children.
    ''' A level with no rows ends the copy, because nothing can sit below it.
    ''' </summary>
    Public Sub CopyProgramaByIDDisciplinaAnoLetivo(idNivel As Integer, anolectivo As Integer)

        Dim anoLetivoAnterior = anolectivo - 1

        Dim dicIndiceDominioOldNew As New Dictionary(Of Integer, Integer)()
        Dim dicIndiceConteudoOldNew As New Dictionary(Of Integer, Integer)()
        Dim dicIndiceDescritorOldNew As New Dictionary(Of Integer, Integer)()

        ' The IS NULL branch is needed because a NULL Migrado fails the <> 1 test in SQL, so
        ' never-migrated domains would otherwise be skipped.
        Dim dominioList = New SubSonic.InlineQuery("SubSonicProviderEnsinoBasico").ExecuteAsCollection(Of DALENSINOBASICO.DominioCollection)(DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Dominio.Schema).BuildSqlStatement() + " WHERE " + DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino + " = @idNivel  AND " + DALENSINOBASICO.Dominio.Columns.AnoLectivo + " = @AnoLetivoAnterior  AND ( " + DALENSINOBASICO.Dominio.Columns.Migrado + " <>  1 OR " + DALENSINOBASICO.Dominio.Columns.Migrado + " IS NULL )", idNivel, anoLetivoAnterior)

        If (dominioList.Count = 0) Then
            Return
        End If


        ' Old keys are captured first because Save on a record marked new writes the generated key
        ' into that same object.
        Dim lidDominio As List(Of Integer) = dominioList.Select(Function(x) x.Pk_Dominio).ToList()

        For Each d In dominioList
            ' MarkNew makes Save insert a copy instead of updating the source row; only AnoLectivo
            ' differs.
            d.MarkNew()
            d.AnoLectivo = anolectivo
            d.Save()

        Next


        ' Mapping is by position: index i holds the old key in the list and the new key in the
        ' saved record. Domains 10 and 11 saved as 50 and 51 give {10→50, 11→51}.
        For indice = 0 To lidDominio.Count - 1
            dicIndiceDominioOldNew(lidDominio(indice)) = dominioList(indice).Pk_Dominio
        Next


        ' Only the source rows are flagged, so a later run for the same level and year skips them.
        DALENSINOBASICO.DB.Update(Of DALENSINOBASICO.Dominio)().Set(DALENSINOBASICO.Dominio.Columns.Migrado).EqualTo(1).Where(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).In(lidDominio).Execute()

        Dim conteudoColl = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Conteudo.Schema).Where(DALENSINOBASICO.Conteudo.Columns.Fk_Dominio).In(lidDominio).ExecuteAsCollection(Of DALENSINOBASICO.ConteudoCollection)()
        Dim lidConteudo As List(Of Integer) = conteudoColl.Select(Function(x) x.Pk_Conteudo).ToList()

        For Each c In conteudoColl
            c.MarkNew()
            ' Every content was read by an old domain key, so the dictionary lookup finds its new
            ' domain.
            c.Fk_Dominio = dicIndiceDominioOldNew.Item(c.Fk_Dominio)
            c.Save()
        Next

        For indice = 0 To lidConteudo.Count - 1
            dicIndiceConteudoOldNew(lidConteudo(indice)) = conteudoColl(indice).Pk_Conteudo
        Next

        ' With no contents there are no descriptors to copy.
        If (lidConteudo.Count = 0) Then
            Return
        End If

        Dim descritorColl = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Descritore.Schema).Where(DALENSINOBASICO.Descritore.Columns.Fk_Conteudo).In(lidConteudo).ExecuteAsCollection(Of DALENSINOBASICO.DescritoreCollection)()
        Dim lidDescritores As List(Of Integer) = descritorColl.Select(Function(x) x.Pk_Descritor).ToList()

        For Each d In descritorColl
            d.MarkNew()
            d.Fk_Conteudo = dicIndiceConteudoOldNew.Item(d.Fk_Conteudo)
            d.Save()
        Next

        For indice = 0 To lidDescritores.Count - 1
            dicIndiceDescritorOldNew(lidDescritores(indice)) = descritorColl(indice).Pk_Descritor
        Next

        If (lidDescritores.Count = 0) Then
            Return
        End If

        ' Year links are the leaves, so they are remapped to the new descriptors and written in
        ' one BatchSave; their own new keys are not needed.
        Dim AnosDescritoreColl = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AnosDescritore.Schema).Where(DALENSINOBASICO.AnosDescritore.Columns.Fk_Descritivo).In(lidDescritores).ExecuteAsCollection(Of DALENSINOBASICO.AnosDescritoreCollection)()

        For Each AD In AnosDescritoreColl
            AD.MarkNew()
            AD.Fk_Descritivo = dicIndiceDescritorOldNew.Item(AD.Fk_Descritivo)
        Next
        AnosDescritoreColl.BatchSave()

    End Sub

    ''' <summary>
    ''' This copy leaves the source rows untouched and builds a new structure linked to
    ''' idDistribuicaoCurriclular, limited to one discipline and one year name. The inner joins drop
    ''' any domain or content without a descriptor that has an AnosDescritore row for idAno.
    ''' </summary>
    Public Sub CopyProgramaByIDDisciplinaAnoLetivo2(idDistribuicaoCurriclular As Integer, idDisciplina As Integer, anolectivo As Integer, idNivel As Integer, idAno As Integer)
        Dim bll As New CadernetaBll
        Dim dtdom = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " DescricaoDominio ",
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " DescricaoConteudo ",
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " DescricaoDescritor ",
                                             DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome,
                                             DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor,
                                             DALENSINOBASICO.AnosDescritore.Columns.Estado).From(DALENSINOBASICO.Dominio.Schema) _
                         .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
                         .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
                         .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
                         .Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
                         .And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anolectivo - 1) _
                         .And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                         .And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).ExecuteDataSet().Tables(0)

        DataTables.UnNullify(dtdom, False)
        Dim listDominios = DataTables.Distinct(dtdom, DALENSINOBASICO.Dominio.Columns.Pk_Dominio)
        For Each dominio As Integer In listDominios
            ' Every joined row of a domain repeats its description, so the first match is enough.
            Dim R1 = dtdom.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio & " = " & dominio)(0)
            ' Id 0 requests a new domain; the returned id becomes the parent of the objectives
            ' saved below.
            Dim idDominio = Me.sc.Save_DominioDistruicao(New DTODominioDaDistribuicao(0, DataRows.Try(R1, "DescricaoDominio"), anolectivo, idDistribuicaoCurriclular), "")
            ' Narrows the rows to this domain so that the distinct content ids come only from it.
            Dim dtcont = GLOBAL_.UtilService.SelectToDT(dtdom, DALENSINOBASICO.Dominio.Columns.Pk_Dominio & " = " & dominio)
            Dim listConteudos = DataTables.Distinct(dtcont, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo)
            For Each conteudo As Integer In listConteudos
                ' A content id of 0 yields no objective and none of its descriptors are copied.
                If (conteudo = 0) Then
                    Continue For
                End If
                Dim R2 = dtcont.Select(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo & " = " & conteudo)(0)
                Dim idConteudo = Me.sc.Save_ObjectivosDominio(New DTOObjectivoDoDominio(0, DataRows.Try(R2, "DescricaoConteudo"), idDominio), "")
                Dim dtdesc = GLOBAL_.UtilService.SelectToDT(dtcont, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo & " = " & conteudo)
                Dim listDescritor = DataTables.Distinct(dtdesc, DALENSINOBASICO.Descritore.Columns.Pk_Descritor)
                ' Each row of the content yields one descriptor under the new objective, so a
                ' descriptor present in several rows is saved once per row.
                For Each dr As DataRow In dtdesc.Rows
                    Dim R3 = dtcont.Select(DALENSINOBASICO.Descritore.Columns.Pk_Descritor & " = " & DataRows.Try(dr, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0))(0)
                    Dim idDescritor = Me.sc.Save_DescritoresObjectivo(New DTODescritorDoObjectivo(0, DataRows.Try(dr, "DescricaoDescritor"), idConteudo), "")
                Next
            Next
        Next

    End Sub


    ''' <summary>Devolve os ids das distribuições curriculares que já têm domínios no ano letivo</summary>
    Public Function GetLDistribuicaoJaTemDominioDominio(lidDistribuicaoCurricular As List(Of Integer), anoLetivo As Integer) As List(Of Integer)
        Dim couts As DALENSINOBASICO.DominioMetumCollection

        Dim ls As New List(Of Integer)

        couts = _
          DALENSINOBASICO.DB.Select() _
         .From(DALENSINOBASICO.DominioMetum.Schema) _
         .Where(DALENSINOBASICO.DominioMetum.Columns.Fk_DistribuicaoCurricular).In(lidDistribuicaoCurricular) _
        .And(DALENSINOBASICO.DominioMetum.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
        .ExecuteAsCollection(Of DALENSINOBASICO.DominioMetumCollection)()

        ' Keeps each distribution id once, in first-seen order, though a distribution may have
        ' many DominioMetum rows.
        For Each dc As DALENSINOBASICO.DominioMetum In couts
            If (Not ls.Contains(dc.Fk_DistribuicaoCurricular)) Then
                ls.Add(dc.Fk_DistribuicaoCurricular)
            End If
        Next

        Return ls
    End Function


    ''' <summary>Devolve os ids das disciplinas que têm domínios no nível e ano letivo</summary>
    Public Function GetLDisciplinaNaoTemDominioDominio(lidDisciplinas As List(Of Integer), idNivel As Integer, anoLetivo As Integer) As List(Of Integer)
        Dim couts As DALENSINOBASICO.DominioCollection

        Dim ls As New List(Of Integer)

        couts = _
          DALENSINOBASICO.DB.Select() _
         .From(DALENSINOBASICO.Dominio.Schema) _
         .Where(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(lidDisciplinas) _
         .And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
        .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
         .ExecuteAsCollection(Of DALENSINOBASICO.DominioCollection)()

        ' Collapses the domains of a discipline to one entry per discipline id, in first-seen
        ' order.
        For Each dc As DALENSINOBASICO.Dominio In couts
            If (Not ls.Contains(dc.Fk_Disciplina)) Then
                ls.Add(dc.Fk_Disciplina)
            End If
        Next

        Return ls
    End Function

End Class
End Namespace
