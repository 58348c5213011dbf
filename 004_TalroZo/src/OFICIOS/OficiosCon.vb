Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data

Namespace OFICIOS

    ''' <summary>
    ''' The letters' data on the school's databases: the classes of a school year, their pupils with their guardians,
    ''' the identification records, and the record of each letter sent (table RegistoOficio of the Identificacao
    ''' database, created when missing: no file of the source shows the letters' store).
    ''' </summary>
    Public Class OficiosCon
        Implements IBDConOficios

        ''' <summary>The classes of the school year (Pk_Turma, Designacao, Fk_Escola, Fk_Ano), by school and name.</summary>
        Public Function ConstroiDTEscolaTurma(anoLectivo As Integer) As DataTable Implements IBDConOficios.ConstroiDTEscolaTurma
            ' Rows are ordered by Fk_Escola and then by Designacao, so the classes of one school
            ' come together. The first table of the returned data set is the result.
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Designacao,
                                             DALENSINOBASICO.Turma.Columns.Fk_Escola, DALENSINOBASICO.Turma.Columns.Fk_Ano).
                From(DALENSINOBASICO.Turma.Schema).
                Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Escola, DALENSINOBASICO.Turma.Columns.Designacao).
                ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>The pupils enrolled in the class (enrolled situations) with their guardian (the enrolment's), by class number.</summary>
        Public Function DaListaAlunosTurma(idturma As Integer) As List(Of DTOAlunoOficios) Implements IBDConOficios.DaListaAlunosTurma
            ' Only enrolments whose situation is in GetSituacoesMatriculado are read. Cast(Of
            ' Object) turns that list into the object array that In takes.
            Dim matriculas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                       DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma).
                From(DALENSINOBASICO.Matricula.Schema).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(idturma).
                And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(EnsinoBasico.UtilService.GetSituacoesMatriculado().Cast(Of Object)().ToArray()).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            ' Pupils are fetched in one query for all distinct student keys, not one query per
            ' enrolment, and are indexed by key. A null Fk_Aluno reads as 0 through Try.
            Dim alunos = DaListaIdentCollection(matriculas.Select(Function(r) r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)).Distinct().ToList()).ToDictionary(Function(a) a.Pk_IdentAluno)
            ' Guardian keys of 0, whether absent or null through Try, are dropped before the
            ' query. Such enrolments find no entry below and get an empty guardian.
            Dim ees = DaListaEECollection(matriculas.Select(Function(r) r.Try(DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao, 0)).Where(Function(x) x > 0).Distinct().ToList()).ToDictionary(Function(e) e.Pk_EncarregadoEducacao)
            Dim res As New List(Of DTOAlunoOficios)
            For Each r In matriculas
                Dim aluno As IdentAluno = Nothing
                ' An enrolment whose pupil has no identification record is left out of the result.
                If Not alunos.TryGetValue(r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0), aluno) Then Continue For
                Dim ee As EncarregadoEducacao = Nothing
                ' A miss is allowed here. ee stays Nothing, and the DTO then gets 0 for the
                ' guardian key and postal code and "" for the name and residence.
                ees.TryGetValue(r.Try(DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao, 0), ee)
                res.Add(New DTOAlunoOficios(aluno.Pk_IdentAluno, aluno.Nome, If(ee Is Nothing, 0, ee.Pk_EncarregadoEducacao), If(ee Is Nothing, "", ee.Nome),
                                            aluno.Residencia, If(ee Is Nothing, "", ee.Residencia), aluno.NumeroProcesso,
                                            If(ee Is Nothing, 0, ee.Fk_CodigoPostal), aluno.Id_Codigo_Postal,
                                            r.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), r.Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)))
            Next
            ' Sorted by class number, with equal numbers ordered by the pupil's name. An enrolment
            ' without a number reads 0 and so comes first.
            Return res.OrderBy(Function(x) x.NumeroOrdem).ThenBy(Function(x) x.NomeAluno).ToList()
        End Function

        ''' <summary>Writes the record of a letter sent (who, to which address, number, date, subject, text, kind, application, by e-mail).</summary>
        Public Sub GravaRegistoEnvioOficio(registooficio As RegistoOficio) Implements IBDConOficios.GravaRegistoEnvioOficio
            Using cn = New System.Data.SqlClient.SqlConnection(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
                cn.Open()
                Using cmd = cn.CreateCommand()
                    ' The table is created on first use in the same batch as the insert. CreatedOn
                    ' comes from the database server's clock through GETDATE, not from the caller.
                    cmd.CommandText = "IF OBJECT_ID('RegistoOficio') IS NULL CREATE TABLE RegistoOficio (Id INT IDENTITY(1,1) PRIMARY KEY, Endereco NVARCHAR(MAX), NumeroOficio NVARCHAR(100), " &
                                      "DataOficio DATETIME, Assunto NVARCHAR(MAX), ConteudoOficio NVARCHAR(MAX), Tipo NVARCHAR(100), Aplicacao NVARCHAR(100), Autor NVARCHAR(256), Email BIT, CreatedOn DATETIME); " &
                                      "INSERT INTO RegistoOficio (Endereco, NumeroOficio, DataOficio, Assunto, ConteudoOficio, Tipo, Aplicacao, Autor, Email, CreatedOn) " &
                                      "VALUES (@Endereco, @NumeroOficio, @DataOficio, @Assunto, @ConteudoOficio, @Tipo, @Aplicacao, @Autor, @Email, GETDATE())"
                    ' If(CObj(x), DBNull.Value) sends a Nothing string as SQL NULL. An ADO.NET
                    ' parameter whose value is Nothing counts as not supplied, and the command
                    ' would fail.
                    cmd.Parameters.AddWithValue("@Endereco", If(CObj(registooficio.Endereco), DBNull.Value))
                    cmd.Parameters.AddWithValue("@NumeroOficio", If(CObj(registooficio.NumeroOficio), DBNull.Value))
                    cmd.Parameters.AddWithValue("@DataOficio", registooficio.DataOficio)
                    cmd.Parameters.AddWithValue("@Assunto", If(CObj(registooficio.Assunto), DBNull.Value))
                    cmd.Parameters.AddWithValue("@ConteudoOficio", If(CObj(registooficio.ConteudoOficio), DBNull.Value))
                    cmd.Parameters.AddWithValue("@Tipo", If(CObj(registooficio.Tipo), DBNull.Value))
                    cmd.Parameters.AddWithValue("@Aplicacao", If(CObj(registooficio.Aplicacao), DBNull.Value))
                    cmd.Parameters.AddWithValue("@Autor", If(CObj(registooficio.Autor), DBNull.Value))
                    cmd.Parameters.AddWithValue("@Email", registooficio.Email)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>The identification records of the pupils.</summary>
        Public Function DaListaIdentCollection(lids As List(Of Integer)) As List(Of IdentAluno) Implements IBDConOficios.DaListaIdentCollection
            ' A missing or empty key list returns an empty list without a query.
            ' DaListaAlunosTurma reaches this when a class has no enrolments.
            If lids Is Nothing OrElse lids.Count = 0 Then Return New List(Of IdentAluno)
            Return DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lids).ExecuteTypedList(Of IdentAluno)()
        End Function

        ''' <summary>The guardians' records.</summary>
        Public Function DaListaEECollection(lids As List(Of Integer)) As List(Of EncarregadoEducacao) Implements IBDConOficios.DaListaEECollection
            ' Same guard as DaListaIdentCollection. DaListaAlunosTurma passes an empty list when
            ' no enrolment names a guardian.
            If lids Is Nothing OrElse lids.Count = 0 Then Return New List(Of EncarregadoEducacao)
            Return DALIDENT.DB.Select().From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(lids).ExecuteTypedList(Of EncarregadoEducacao)()
        End Function

    End Class
End Namespace
