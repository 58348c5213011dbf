Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' The classes fixed to a meeting block: the block-class rows of M_BlocosTrumasReunioes (the
    ''' block and the class key, "R" regular / "P" vocational and the class id, as
    ''' DTORestricoesTurmasBlocos.Turma builds it), keyed by the block's number (BlocoX).
    ''' </summary>
    Public Class RestricoesTurmasBlocosService

        ''' <summary>The numbers (BlocoX) of the stored blocks, in order.</summary>
        Public Function GetSavedBlocos() As List(Of Integer)
            ' Several stored blocks can share one BlocoX, so Distinct collapses them and each
            ' number appears once, in ascending order.
            Return New BlocoCollection().Load().Select(Function(x) x.BlocoX).Distinct().OrderBy(Function(x) x).ToList()
        End Function

        ''' <summary>
        ''' Block number to the classes of that school year fixed to the block.
        ''' </summary>
        Public Function GetRestricoesTurmasBlocos(anoLetivo As Integer) As Dictionary(Of Integer, List(Of DALDTOs.DTORestricoesTurmasBlocos))
            Dim res As New Dictionary(Of Integer, List(Of DALDTOs.DTORestricoesTurmasBlocos))
            ' Rows point to blocks by key (Fk_Blocos), while the result is keyed by block number,
            ' so this map translates one to the other. Several block keys with the same BlocoX put
            ' their classes into the same list.
            Dim blocos = New BlocoCollection().Load().ToDictionary(Function(x) x.Pk_Blocos, Function(x) x.BlocoX)
            Dim linhas = DB.Select().From(BlocosTrumasReunio.Schema).ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                Select(Function(r) New With {.Pk = r.Try(BlocosTrumasReunio.Columns.Pk_BlocosTrumasReunioes, 0),
                                             .Fk_Blocos = r.Try(BlocosTrumasReunio.Columns.Fk_Blocos, 0),
                                             .Turma = r.Try(BlocosTrumasReunio.Columns.Turma, "")}).ToList()

            Dim regulares As New List(Of Integer)
            Dim profissionais As New List(Of Integer)
            For Each l In linhas
                Dim id As Integer
                ' Turma is a letter followed by the class id, e.g. "R15" is regular class 15. An
                ' empty value, a lone letter or a non-numeric rest skips the row. Any letter other
                ' than "R" counts as vocational.
                If String.IsNullOrEmpty(l.Turma) OrElse Not Integer.TryParse(l.Turma.Substring(1), id) Then Continue For
                If l.Turma.StartsWith("R") Then regulares.Add(id) Else profissionais.Add(id)
            Next
            ' Class ids are checked against the school year in two separate queries, one on the
            ' regular Turma table and one on BriteRix.DAL.Turma. Each query runs only when it has
            ' ids, so no empty IN list is sent, and the set stays empty otherwise.
            Dim doAnoRegular As New HashSet(Of Integer)
            If regulares.Count > 0 Then
                doAnoRegular = New HashSet(Of Integer)(DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema).
                    Where(Turma.Columns.Pk_Turma).In(regulares).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                    ExecuteDataSet().Tables(0).Distinct(Of Integer)(Turma.Columns.Pk_Turma))
            End If
            Dim doAnoProfissional As New HashSet(Of Integer)
            If profissionais.Count > 0 Then
                doAnoProfissional = New HashSet(Of Integer)(BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma).From(BriteRix.DAL.Turma.Schema).
                    Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(profissionais).And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                    ExecuteDataSet().Tables(0).Distinct(Of Integer)(BriteRix.DAL.Turma.Columns.Pk_Turma))
            End If

            ' This second pass repeats the parsing rules of the first, so the same rows are kept
            ' and the ids match those looked up above.
            For Each l In linhas
                Dim id As Integer
                If String.IsNullOrEmpty(l.Turma) OrElse Not Integer.TryParse(l.Turma.Substring(1), id) Then Continue For
                Dim regular = l.Turma.StartsWith("R")
                ' A row whose class is not in that school year is dropped.
                If Not If(regular, doAnoRegular, doAnoProfissional).Contains(id) Then Continue For
                Dim blocoX As Integer
                ' A row whose Fk_Blocos is not among the loaded blocks is dropped.
                If Not blocos.TryGetValue(l.Fk_Blocos, blocoX) Then Continue For
                If Not res.ContainsKey(blocoX) Then res(blocoX) = New List(Of DALDTOs.DTORestricoesTurmasBlocos)
                res(blocoX).Add(New DALDTOs.DTORestricoesTurmasBlocos(l.Pk, id, l.Fk_Blocos, regular))
            Next
            ' Blocks with no valid rows for the year are absent from the dictionary rather than
            ' mapped to empty lists.
            Return res
        End Function

    End Class
End Namespace
