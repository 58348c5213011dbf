' Reads and writes student portfolio entries and turns them into DTOs for callers. The fetch
' methods query PortfolioAluno rows for a student, optionally narrowed to one subject through its
' descriptors. They then fill each DTO with a subject ID from CadernetaService and attachments
' from FicheirosService, and sort the results by date. Dates are kept as text: saving formats them
' with To_ddmmyyyy_ZeroPadded, and reading parses them with UtilService.CDateMinha. Removal
' deletes the attachments before the row, and a last query returns the school year of the
' student's class in a given academic year.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace CadernetaDoAluno

    Public Class PortfoliosService

        ''' <summary>
        ''' Each row triggers two more service calls, one for the subject and one for the
        ''' attachments, so the cost grows with the number of entries. This overload truncates dates
        ''' to midnight with .Date, which the subject-filtered overload does not do.
        ''' </summary>
        Public Function FetchAllLinesOfProtfolioAluno(ByVal idAluno As Integer) As List(Of TalroZo.DALDTOs.DtoPortfolioAluno)
            Dim fiservice As New FicheirosService()
            Dim map As New List(Of TalroZo.DALDTOs.DtoPortfolioAluno)
            Dim cadsservice As New CadernetaService
            Dim portfolios As PortfolioAlunoCollection = DB.Select() _
                .From(PortfolioAluno.Schema) _
                .Where(PortfolioAluno.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .ExecuteAsCollection(Of PortfolioAlunoCollection)()

            For Each portfolio As PortfolioAluno In portfolios
                Dim item As New TalroZo.DALDTOs.DtoPortfolioAluno(portfolio.Pk_PortfolioAluno, portfolio.Fk_Aluno, portfolio.Fk_NivelDeEnsino, portfolio.Fk_AnoEscolar, portfolio.Fk_Descritor, portfolio.RegistoDeObservacoes, UtilService.CDateMinha(portfolio.Data).Date)
                item.IdDisciplina = cadsservice.GetIdDisciplinaByIdDescritor(portfolio.Fk_Descritor)
                item.Anexos = fiservice.GetFilesByPortfolioAluno(portfolio.Pk_PortfolioAluno)
                map.Add(item)
            Next

            ' Sorting happens in memory after mapping, and Order By is stable, so entries with
            ' equal dates keep the order the query returned them in.
            Return (From x In map Order By x.Data).ToList()
        End Function

        Public Function FetchAllLinesOfProtfolioAluno(ByVal idAluno As Integer, ByVal idDisciplina As Integer) As List(Of TalroZo.DALDTOs.DtoPortfolioAluno)
            Dim fiservice As New FicheirosService()
            Dim cadsservice As New CadernetaService
            Dim map As New List(Of TalroZo.DALDTOs.DtoPortfolioAluno)

            ' The subject filter works indirectly through the chain descriptor, content, domain,
            ' subject. It collects every descriptor whose domain belongs to idDisciplina, and
            ' those IDs then restrict the portfolio query.
            Dim descritorIds As DataTable = DB.Select(Descritore.Columns.Pk_Descritor) _
                        .From(Descritore.Schema) _
                        .InnerJoin(Conteudo.Pk_ConteudoColumn, Descritore.Fk_ConteudoColumn) _
                        .InnerJoin(Dominio.Pk_DominioColumn, Conteudo.Fk_DominioColumn) _
                        .Where(Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteDataSet.Tables(0)

            Dim descritorIdList As New List(Of Integer)
            For Each row As DataRow In descritorIds.Rows
                descritorIdList.Add(row.[Try](Descritore.Columns.Pk_Descritor, 0))
            Next

            Dim portfolios As PortfolioAlunoCollection = DB.Select() _
                .From(PortfolioAluno.Schema) _
                .Where(PortfolioAluno.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(PortfolioAluno.Columns.Fk_Descritor).In(descritorIdList) _
                .ExecuteAsCollection(Of PortfolioAlunoCollection)()

            For Each portfolio As PortfolioAluno In portfolios
                ' The date is not truncated here, so any time part that CDateMinha yields stays on
                ' the DTO and affects the sort.
                Dim item As New TalroZo.DALDTOs.DtoPortfolioAluno(portfolio.Pk_PortfolioAluno, portfolio.Fk_Aluno, portfolio.Fk_NivelDeEnsino, portfolio.Fk_AnoEscolar, portfolio.Fk_Descritor, portfolio.RegistoDeObservacoes, UtilService.CDateMinha(portfolio.Data))
                item.Anexos = fiservice.GetFilesByPortfolioAluno(portfolio.Pk_PortfolioAluno)
                item.IdDisciplina = cadsservice.GetIdDisciplinaByIdDescritor(portfolio.Fk_Descritor)
                map.Add(item)
            Next

            Return (From x In map Order By x.Data).ToList()
        End Function

        ''' <summary>
        ''' The DTO passed in is changed and also returned. After Save, the entity's key is copied
        ''' into IdPortfolioAluno, so the caller holds the stored ID for later saves or removal.
        ''' </summary>
        Public Function SavePortfolio(ByVal dto As TalroZo.DALDTOs.DtoPortfolioAluno, ByVal anoLectivo As Integer) As TalroZo.DALDTOs.DtoPortfolioAluno
            Dim obj As New PortfolioAluno(dto.IdPortfolioAluno)
            obj.Fk_Descritor = dto.IdDescritor
            obj.Fk_NivelDeEnsino = dto.IdNivelDeEnsino
            obj.Fk_AnoEscolar = dto.IdAnoEscolar
            obj.Fk_Aluno = dto.IdAluno
            obj.RegistoDeObservacoes = dto.RegistoDeObservacoes
            obj.AnoLectivo = anoLectivo
            ' The date is stored as zero-padded day-month-year text.
            ' FetchAllLinesOfProtfolioAlunoT compares Data by plain string equality, so both
            ' places must produce the same text.
            obj.Data = dto.Data.To_ddmmyyyy_ZeroPadded()
            obj.Save()
            dto.IdPortfolioAluno = obj.Pk_PortfolioAluno

            Return dto
        End Function

        ''' <summary>
        ''' Attachments are removed one by one, taking dto.Anexos as the list. The files are removed
        ''' before the row, and any file not listed in the DTO is left alone.
        ''' </summary>
        Public Sub RemovePortfolio(ByVal dto As TalroZo.DALDTOs.DtoPortfolioAluno)
            Dim fiserv As New FicheirosService
            For Each f As TalroZo.DALDTOs.DtoFicheirosPortfolioAluno In dto.Anexos
                fiserv.RemoveFilesPortfolio(f.IdFicheiroPortfolioAluno)
            Next
            PortfolioAluno.Delete(dto.IdPortfolioAluno)
        End Sub

        ''' <summary>
        ''' Looks up one entry by student, academic year, descriptor and exact date text. The data
        ''' argument must be in the same format that SavePortfolio writes. IdDisciplina is not set
        ''' in either branch.
        ''' </summary>
        Public Function FetchAllLinesOfProtfolioAlunoT(ByVal idAluno As Integer, ByVal idDesctricor As Integer, ByVal anoLectivo As Integer, ByVal data As String) As TalroZo.DALDTOs.DtoPortfolioAluno
            Dim fiservice As New FicheirosService()
            Dim itematual As TalroZo.DALDTOs.DtoPortfolioAluno
            Dim cadservice As New CadernetaService()
            Dim portfolio As PortfolioAluno = DB.Select() _
                    .From(PortfolioAluno.Schema) _
                    .Where(PortfolioAluno.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                    .And(PortfolioAluno.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(PortfolioAluno.Columns.Data).IsEqualTo(data) _
                    .And(PortfolioAluno.Columns.Fk_Descritor).IsEqualTo(idDesctricor) _
                    .ExecuteSingle(Of PortfolioAluno)()

            If portfolio IsNot Nothing Then
                itematual = New TalroZo.DALDTOs.DtoPortfolioAluno(portfolio.Pk_PortfolioAluno, portfolio.Fk_Aluno, portfolio.Fk_NivelDeEnsino, portfolio.Fk_AnoEscolar, portfolio.Fk_Descritor, portfolio.RegistoDeObservacoes, UtilService.CDateMinha(portfolio.Data))
                itematual.Anexos = fiservice.GetFilesByPortfolioAluno(itematual.IdPortfolioAluno)
            Else

                ' When nothing matches, this returns a blank DTO as a new entry. It has ID 0,
                ' level and year 0, empty observations, today's date and an empty attachment list,
                ' so callers can bind it without checking for Nothing.
                itematual = New TalroZo.DALDTOs.DtoPortfolioAluno(0, idAluno, 0, 0, idDesctricor, "", Now.Date)
                itematual.Anexos = New List(Of TalroZo.DALDTOs.DtoFicheirosPortfolioAluno)
            End If

            Return itematual
        End Function

        ''' <summary>
        ''' ExecuteScalar reads the first column of the first row. If the student has several
        ''' enrolments in that academic year, only one Fk_AnoNaTurma is returned.
        ''' </summary>
        Public Function GetAnoPreParaPortfolio(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As Integer
            Dim anoEscolar As Integer = DB.Select(Matricula.Columns.Fk_AnoNaTurma) _
               .From(Matricula.Schema) _
               .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
               .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
               .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
               .ExecuteScalar(Of Integer)()

            Return anoEscolar
        End Function

    End Class

End Namespace
