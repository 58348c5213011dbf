Imports InovarDal

Namespace Importacao.MatriculaElectronica
    ''' <summary>
    ''' The regular (basic and secondary) import of electronic enrolments: the schools of the group the applications
    ''' name, the classes an import creates for students placed in no class, and the guardians.
    ''' </summary>
    Public Class ServiceRegimeRegular
        Inherits ServiceBase

        ''' <summary>
        ''' Each school code of the applications (the school of the group's code, as EscolasAgrupamento holds it) with
        ''' its school of the group; a code the group does not hold gives 0 (no school).
        ''' </summary>
        Protected Function DaEscolaAgrupamentoParaMatriculasElectronicas(codigosEscola As IEnumerable(Of String), bySubSonic As String, pkAnoLectivo As Integer, fkAno As Integer) As Dictionary(Of String, Integer)
            Dim escolas = New DALIDENT.EscolasAgrupamentoCollection().Load().ToList()
            Dim res As New Dictionary(Of String, Integer)
            For Each codigo In codigosEscola.Where(Function(c) c IsNot Nothing).Distinct()
                Dim e = escolas.FirstOrDefault(Function(x) String.Equals(If(x.CodigoEscola, "").Trim(), codigo.Trim(), StringComparison.OrdinalIgnoreCase) OrElse
                                                           String.Equals(If(x.CodigoEscolaMISI, "").Trim(), codigo.Trim(), StringComparison.OrdinalIgnoreCase))
                res(codigo) = If(e Is Nothing, 0, e.Pk_EscolaAgrupamento)
            Next
            Return res
        End Function

        ''' <summary>
        ''' Creates, for each school of the group given, one class of the year and school year without a name (the
        ''' school then names it and sets its order), and returns them by school. Schools 0 (unknown) get none.
        ''' </summary>
        Protected Function GravaTurma_MatriculaElectronica(pksEscolaAgrupamento As IEnumerable(Of Integer), pkEscola As Integer, anoLectivo As Integer, bySubSonic As String, fkAno As Integer, ip As String) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            For Each pkEscolaAgrup In pksEscolaAgrupamento.Where(Function(x) x > 0).Distinct()
                Dim t As New DALENSINOBASICO.Turma()
                t.AnoLectivo = anoLectivo
                t.Fk_Ano = fkAno
                t.Fk_Escola = pkEscolaAgrup
                t.Designacao = ""
                t.Save(bySubSonic)
                res(pkEscolaAgrup) = t.Pk_Turma
            Next
            Return res
        End Function

        ''' <summary>Deletes the classes the import created that got no enrolment.</summary>
        Protected Sub ApagaTurmasEmExcesso(pksTurma As IEnumerable(Of Integer), user As String, ip As String)
            For Each pkTurma In pksTurma.Distinct()
                Dim n = DALENSINOBASICO.DB.Select("COUNT(*)").From(DALENSINOBASICO.Matricula.Schema) _
                        .Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)()
                If n = 0 Then DALENSINOBASICO.Turma.Delete(pkTurma)
            Next
        End Sub

        ''' <summary>
        ''' The application's guardian in the identification records (EncEdc_PK set): the enrolment's guardian when it
        ''' has one (updated with the application's data when updateIdent is set), else a new record; the enrolment
        ''' (Aluno_PK_Matricula) is then tied to it. An application without the guardian's name has none.
        ''' </summary>
        Protected Sub GaranteEncEdc(ByRef m As DTO.Matricula, user As String, ip As String, updateIdent As Boolean)
            If String.IsNullOrWhiteSpace(m.EncEdc_NomeProprio) Then Exit Sub
            Dim by = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)

            Dim mat As DALENSINOBASICO.Matricula = Nothing
            If m.Aluno_PK_Matricula > 0 Then mat = New DALENSINOBASICO.Matricula(m.Aluno_PK_Matricula)
            Dim pkEE = If(m.EncEdc_PK > 0, m.EncEdc_PK, If(mat IsNot Nothing AndAlso Not mat.IsNew, mat.Fk_EncarregadoEducacao, 0))

            Dim ee As DALIDENT.EncarregadoEducacao = If(pkEE > 0, New DALIDENT.EncarregadoEducacao(pkEE), New DALIDENT.EncarregadoEducacao())
            If ee.IsNew OrElse updateIdent Then
                ee.Nome = m.EncEdc_NomeProprio.Trim()
                If m.EncEdc_Parentesco > 0 Then ee.Tipo = m.EncEdc_Parentesco
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Sexo) Then ee.Sexo = m.EncEdc_Sexo
                Dim nascimento = ParseData(m.EncEdc_DataNascimento)
                If nascimento.Year > 1900 Then ee.DataNascimento = nascimento
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Residencia) Then ee.Residencia = m.EncEdc_Residencia
                Dim idCp = DaIdCodigoPostal(m.EncEdc_CP4, m.EncEdc_CP3)
                If idCp > 0 Then ee.Fk_CodigoPostal = idCp
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Doc) Then ee.DocIdent = m.EncEdc_Doc
                Dim idTipoDoc = DaIdTipoDoc(m.EncEdc_ID_Doc)
                If idTipoDoc > 0 Then ee.IdTipoDoc = idTipoDoc
                Dim nif As Integer
                If Integer.TryParse(If(m.EncEdc_NIF, "").Trim(), nif) AndAlso nif > 0 Then ee.Nif = nif
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Niss) Then ee.Niss = m.EncEdc_Niss
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Email) Then ee.Email = m.EncEdc_Email
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Telf) Then ee.Telefone = m.EncEdc_Telf
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Telm) Then ee.Telemovel = m.EncEdc_Telm
                If m.EncEdc_ID_SituacaoProfissao > 0 Then ee.Fk_SituacaoEmprego = m.EncEdc_ID_SituacaoProfissao
                ee.Save(by)
            End If
            m.EncEdc_PK = ee.Pk_EncarregadoEducacao

            If mat IsNot Nothing AndAlso Not mat.IsNew AndAlso mat.Fk_EncarregadoEducacao <> m.EncEdc_PK Then
                mat.Fk_EncarregadoEducacao = m.EncEdc_PK
                mat.Save(by)
            End If
        End Sub

    End Class
End Namespace
