' Maintains a course's qualitative grading scale and the curriculum parameter data around it,
' reading through a fluent query builder and a session-based store. Save is the central path: it
' compares the incoming scale with what GetEquivalencias returns, rewrites matching Nota and
' NotaDescricao values on stored evaluation syntheses, then inserts or updates each scale entry.
' GetEquivalencias falls back to a five-step default scale when nothing is stored for the course
' and school year. The Hash functions turn sets of ids into id-keyed lookups of text or order, and
' Converter reshapes a flat list of domain and parameter rows into an ordered list with synthetic
' sub-domain headers.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs


Public Class GestaoCriteriosEspeciaisHelper

    ''' <summary>
    ''' Looks up the evaluation type configured for the course, discipline and year through the
    ''' curricular matrix, and answers True only when the first row's type equals 5.
    ''' </summary>
    Public Shared Function AvaliacaoQualitativa(idCurso As Integer, idDisciplina As Integer, idAno As Integer) As Boolean
        Dim idt = DALENSINOBASICO.DB.Select(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao) _
            .From(DistribuicaoCurricular.Schema) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno) _
            .ExecuteDataSet().Tables(0)

        ' Only the first row is inspected; with several matching distributions the rest are
        ' ignored.
        Return idt.FirstCell(Of Integer)(0) = 5
    End Function

    Public Class AnoEscolar
        Public Property ID As Integer
        Public Property Nome As String
    End Class

    ''' <summary>
    ''' Renames an abbreviation on every evaluation synthesis of the course and school year whose
    ''' Nota equals oldv, loading and saving each record one by one.
    ''' </summary>
    Public Shared Sub UpdateAbreviatura(newv As String, oldv As String, idcurso As Integer, anoletivo As Integer)
        Dim idt = DALENSINOBASICO.DB.Select(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao) _
            .From(ProfessorSintesesAvaliacao.Schema) _
            .InnerJoin(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, ParametroCurriculoDisciplina.Fk_MatrizCurricularColumn) _
            .Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoletivo) _
            .And(ProfessorSintesesAvaliacao.Columns.Nota).IsEqualTo(oldv) _
            .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idcurso) _
            .ExecuteDataSet().Tables(0)

        For Each r As DataRow In idt.Rows
            Dim i = r.Try(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao, 0)
            ' A key that reads as 0 through Try is treated as missing and skipped rather than
            ' loaded.
            If i = 0 Then Continue For
            Dim t As New ProfessorSintesesAvaliacao(i)
            t.Nota = newv
            t.Save()
        Next
    End Sub

    ''' <summary>
    ''' Same flow as UpdateAbreviatura, but it matches and rewrites the NotaDescricao column instead
    ''' of Nota.
    ''' </summary>
    Public Shared Sub UpdateDescricao(newv As String, oldv As String, idcurso As Integer, anoletivo As Integer)
        Dim idt = DALENSINOBASICO.DB.Select(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao) _
            .From(ProfessorSintesesAvaliacao.Schema) _
            .InnerJoin(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, ParametroCurriculoDisciplina.Fk_MatrizCurricularColumn) _
            .Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoletivo) _
            .And(ProfessorSintesesAvaliacao.Columns.NotaDescricao).IsEqualTo(oldv) _
            .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idcurso) _
            .ExecuteDataSet().Tables(0)


        For Each r As DataRow In idt.Rows
            Dim i = r.Try(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao, 0)
            If i = 0 Then Continue For
            Dim t As New ProfessorSintesesAvaliacao(i)
            t.NotaDescricao = newv
            t.Save()
        Next
    End Sub

    ''' <summary>
    ''' Returns the synthesis keys whose given column equals valor for the course and school year,
    ''' without modifying anything, so that Save can collect every target before writing.
    ''' </summary>
    Private Shared Function IdsSinteses(coluna As String, valor As String, idcurso As Integer, anoletivo As Integer) As List(Of Integer)
        Dim idt = DALENSINOBASICO.DB.Select(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao) _
            .From(ProfessorSintesesAvaliacao.Schema) _
            .InnerJoin(ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn, ProfessorSintesesAvaliacao.Fk_ParametroCurriculoDisciplinaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, ParametroCurriculoDisciplina.Fk_MatrizCurricularColumn) _
            .Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoletivo) _
            .And(coluna).IsEqualTo(valor) _
            .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idcurso) _
            .ExecuteDataSet().Tables(0)

        Dim ids As New List(Of Integer)
        For Each r As DataRow In idt.Rows
            Dim i = r.Try(ProfessorSintesesAvaliacao.Columns.Pk_ProfessorSinteseAvaliacao, 0)
            If i = 0 Then Continue For
            ids.Add(i)
        Next
        Return ids
    End Function

    ''' <summary>
    ''' Course and school year are taken from the first entry only, so every entry in l is expected
    ''' to share them; an empty list is returned untouched and nothing is written.
    ''' </summary>
    Public Shared Function Save(l As List(Of EscalaCriterios)) As List(Of EscalaCriterios)
        If l.Count = 0 Then Return l
        Dim ano = l.First.AnoLetivo
        Dim curso = l.First.IDCurso

        ' When nothing is stored yet this returns the default entries with Id 0, which can never
        ' match the non-zero ids checked below, so a first save renames nothing.
        Dim list = GetEquivalencias(curso, ano)


        ' The grades to rename are all found before any is renamed, so a chain or a swap of values
        ' renames each grade once.
        Dim renames As New List(Of Tuple(Of List(Of Integer), String, String))
        For Each row In l
            Dim rowvar = row
            ' New entries (Id 0) have no stored previous value to rename from, so they only take
            ' part in the insert below.
            If rowvar.Id = 0 Then Continue For
            ' A rename is queued only when the stored entry with the same Id has a different
            ' Qualitativa; the stored value is the old text to search for.
            Dim pair = list.FirstOrDefault(Function(x) x.Id = rowvar.Id AndAlso x.Qualitativa <> rowvar.Qualitativa)
            If pair IsNot Nothing Then
                Dim novo = rowvar.Qualitativa
                Dim antigo = pair.Qualitativa

                ' For example, swapping "Bom" and "Muito Bom" between two entries queues the ids
                ' holding "Bom" (to become "Muito Bom") and the ids holding "Muito Bom" (to become
                ' "Bom"); renaming the first set at once would make the second query also return
                ' them.
                renames.Add(Tuple.Create(IdsSinteses(ProfessorSintesesAvaliacao.Columns.NotaDescricao, antigo, CInt(curso), CInt(ano)), ProfessorSintesesAvaliacao.Columns.NotaDescricao, novo))
            End If

            ' The same comparison is made on Abreviatura, which maps onto the synthesis Nota
            ' column rather than NotaDescricao.
            Dim correcta = list.FirstOrDefault(Function(x) x.Id = rowvar.Id AndAlso x.Abreviatura <> rowvar.Abreviatura)
            If correcta IsNot Nothing Then
                Dim novo = rowvar.Abreviatura
                Dim antigo = correcta.Abreviatura

                renames.Add(Tuple.Create(IdsSinteses(ProfessorSintesesAvaliacao.Columns.Nota, antigo, CInt(curso), CInt(ano)), ProfessorSintesesAvaliacao.Columns.Nota, novo))
            End If
        Next

        ' Syntheses are rewritten before the scale itself is saved, each through SetColumnValue
        ' with the column name carried in the tuple.
        For Each renomeia In renames
            For Each i In renomeia.Item1
                Dim t As New ProfessorSintesesAvaliacao(i)
                t.SetColumnValue(renomeia.Item2, renomeia.Item3)
                t.Save()
            Next
        Next

        ' Each entry is persisted in its own session: Id 0 means insert, any other Id means update
        ' of the stored entry.
        For Each item In l
            Using s = GLOBAL_.DBSiso.GetSession
                If item.Id = 0 Then
                    s.Insert(item)
                    item.Id = item.Id
                Else
                    s.Update(item)
                End If
            End Using
        Next

        Return l
    End Function

    ''' <summary>
    ''' Resolves the course's education level and lists that level's school years, sorted by their
    ''' position within the level.
    ''' </summary>
    Public Shared Function DaListaAnosDoCurso(idCurso As Integer) As List(Of AnoEscolar)
        Dim l As New List(Of AnoEscolar)
        Dim curso = New Curso(idCurso)
        Dim idNiv = curso.Fk_NivelEnsino

        Dim ser = New EnsinoBasico.CurriculosServiceNovoLayout
        ' The second argument is passed as 0 to the service; the result is only reordered and
        ' mapped to ID and name pairs.
        Dim listAnos = ser.DaListaAnosNivelEnsino(idNiv, 0)
        For Each a In listAnos.OrderBy(Function(x) x.OrdemNoNivel)
            l.Add(New AnoEscolar With {.ID = a.PK_NomeAnoEscolar, .Nome = a.Designacao})
        Next

        Return l
    End Function

    ''' <summary>
    ''' Builds a lookup from parameter key to parameter text for the given keys; keys that match no
    ''' row are simply absent from the result.
    ''' </summary>
    Public Shared Function HashParametros(idsParametros As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Return DALENSINOBASICO.DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina).In(idsParametros).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().ToDictionary(Function(k) k.Pk_ParametroCurriculoDisciplina, Function(v) v.Parametro)
    End Function

    ''' <summary>
    ''' Same lookup as above, but covering every curriculum parameter of one school year.
    ''' </summary>
    Public Shared Function HashParametros(anoLetivo As Integer) As Dictionary(Of Integer, String)
        Return DALENSINOBASICO.DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLetivo).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().ToDictionary(Function(k) k.Pk_ParametroCurriculoDisciplina, Function(v) v.Parametro)
    End Function

    ''' <summary>
    ''' Key-to-text lookup over the global evaluation parameters, a different table from the
    ''' curriculum parameters above.
    ''' </summary>
    Public Shared Function HashParametrosGlobais(idsParametros As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Return DALENSINOBASICO.DB.Select().From(ParametroAvaliacao.Schema).Where(ParametroAvaliacao.Columns.Pk_ParametroAvaliacao).In(idsParametros).ExecuteAsCollection(Of ParametroAvaliacaoCollection)().ToDictionary(Function(k) k.Pk_ParametroAvaliacao, Function(v) v.Parametro)
    End Function

    Public Shared Function HashDominios(idsDominios As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Return DALENSINOBASICO.DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(idsDominios).ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)().ToDictionary(Function(k) k.Pk_AreaParametroCurriculoDisciplina, Function(v) v.DescricaoArea)
    End Function

    ''' <summary>
    ''' Key-to-position lookup for domain areas, used where areas must be sorted rather than
    ''' labelled.
    ''' </summary>
    Public Shared Function HashOrdemDominios(idsDominios As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Return DALENSINOBASICO.DB.Select().From(AreaParametroCurriculoDisciplina.Schema).Where(AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina).In(idsDominios).ExecuteAsCollection(Of AreaParametroCurriculoDisciplinaCollection)().ToDictionary(Function(k) k.Pk_AreaParametroCurriculoDisciplina, Function(v) v.OrdemArea)
    End Function

    Public Shared Function HashOrdemParametros(idsParametros As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        Return DALENSINOBASICO.DB.Select().From(ParametroCurriculoDisciplina.Schema).Where(ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina).In(idsParametros).ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection)().ToDictionary(Function(k) k.Pk_ParametroCurriculoDisciplina, Function(v) v.OrdemParametro)
    End Function

    ''' <summary>
    ''' One step of a course's qualitative scale: numeric Valor, its descriptive text and
    ''' abbreviation, scoped by course and school year.
    ''' </summary>
    Public Class EscalaCriterios
        Public Property Id As Integer
        Public Property Valor As Integer
        Public Property Qualitativa As String
        Public Property Abreviatura As String
        Public Property IDCurso As Integer
        Public Property AnoLetivo As Integer
    End Class
    ''' <summary>
    ''' The session query only returns entries stored for exactly this course and school year; an
    ''' empty result yields the default scale instead of an empty list.
    ''' </summary>
    Public Shared Function GetEquivalencias(idCurso As Integer, anoLetivo As Integer) As List(Of EscalaCriterios)
        Using s = GLOBAL_.DBSiso.GetSession
            Dim q = s.Query(Of EscalaCriterios).Where(Function(x) x.IDCurso = idCurso AndAlso x.AnoLetivo = anoLetivo).ToList
            If q.Count = 0 Then Return GetEquivalenciasDefault(idCurso, anoLetivo)
            Return q
        End Using
    End Function

    Public Class EscalaCriteriosHelper
        Public Property Id As Integer
        Public Property Valor As Integer
        Public Property Qualitativa As String
        Public Property Abreviatura As String
        Public Property IDCurso As Integer
        Public Property AnoLetivo As Integer
    End Class
    ''' <summary>
    ''' Produces five unsaved entries with Valor 1 to 5, empty Qualitativa and Id left at 0, so a
    ''' later Save inserts them.
    ''' </summary>
    Private Shared Function GetEquivalenciasDefault(idCurso As Integer, anoLetivo As Integer) As List(Of EscalaCriterios)
        Dim l As New List(Of EscalaCriterios)
        For i = 1 To 5
            l.Add(New EscalaCriterios With {.AnoLetivo = anoLetivo, .IDCurso = idCurso, .Valor = i, .Qualitativa = ""})
        Next
        Return l
    End Function

    ''' <summary>
    ''' Carries every field of the base DTO plus a SubDominio flag that Converter sets to True only
    ''' on the header rows it synthesises.
    ''' </summary>
    Public Class ParametrosDecorados
        Inherits DTOSintesesParametrosDominiosAvaliacao


        Public Property SubDominio As Boolean

        ''' <summary>
        ''' Passes each field of d to the base constructor in order, so adding a field to the DTO
        ''' requires extending this call.
        ''' </summary>
        Public Sub New(d As DTOSintesesParametrosDominiosAvaliacao, subDominio As Boolean)
            MyBase.New(
                d.PK_ProfessorSinteseDominioAvaliacao _
                , d.FK_LinhaMatriculaNota _
                , d.FK_AreaParametroCurriculoDisciplina _
                , d.Nome_Dominio _
                , d.Descricao_Avaliacao _
                , d.Tipo_E_Dominio _
                , d.Nome_Area _
                , d.Valor_Avaliacao _
                , d.Positiva_Avaliacao _
                , d.Descricao_Avaliacao_Area _
                , d.Ordem _
                )
            Me.SubDominio = subDominio
        End Sub
    End Class

    ''' <summary>
    ''' Walks each area in turn: the area's domain row first, then, per name prefix, an optional
    ''' synthetic header, the prefixed parameters, then the unprefixed ones.
    ''' </summary>
    Public Shared Function Converter(l As List(Of DTOSintesesParametrosDominiosAvaliacao)) As List(Of ParametrosDecorados)
        Dim result As New List(Of ParametrosDecorados)


        ' Prefix before the first ':' of each non-domain row's name; a name without ':' yields the
        ' whole name.
        Dim areas = (From x In l Where Not x.Tipo_E_Dominio Select x.Nome_Dominio.Split(":")(0)).Distinct
        Dim areas2 = (From x In l Select x.Nome_Area).Distinct

        For Each area In areas2
            ' An area with no domain row contributes nothing at all, not even its parameters.
            Dim obj = l.FirstOrDefault(Function(x) x.Nome_Area = area AndAlso x.Tipo_E_Dominio)

            If obj Is Nothing Then Continue For

            result.Add(New ParametrosDecorados(obj, False))

            For Each area_ In areas
                ' Rows named "prefix:detail" belonging to this area and prefix.
                Dim model1 = l.Where(Function(x) x.Nome_Dominio.Contains(":") AndAlso x.Nome_Dominio.Split(":")(0) = area_ AndAlso x.Nome_Area = area AndAlso x.Tipo_E_Dominio = False)
                ' Rows whose whole name equals the prefix, with no ':' part; for example,
                ' "Oralidade" lands here while "Leitura:Fluência" lands in the query above.
                Dim model2 = l.Where(Function(x) Not x.Nome_Dominio.Contains(":") AndAlso x.Nome_Dominio.Split(":")(0) = area_ AndAlso x.Nome_Area = area AndAlso x.Tipo_E_Dominio = False)
                ' The header is built from the area's domain row, then its name is set to the
                ' prefix and its keys, value and area description are cleared so it carries no
                ' evaluation of its own.
                Dim parent = Objects.DeepClone(obj)
                parent.Nome_Dominio = area_
                parent.Tipo_E_Dominio = False
                parent.PK_ProfessorSinteseDominioAvaliacao = 0
                parent.Valor_Avaliacao = ""
                parent.FK_LinhaMatriculaNota = 0
                parent.Descricao_Avaliacao_Area = ""

                ' A header is emitted only when prefixed rows exist, so a prefix that matches only
                ' unprefixed rows gets no header line.
                If model1.Count <> 0 Then result.Add(New ParametrosDecorados(parent, True))
                For Each k In model1
                    result.Add(New ParametrosDecorados(k, False))
                Next
                For Each k In model2
                    result.Add(New ParametrosDecorados(k, False))
                Next
            Next
        Next

        Return result
    End Function
End Class
