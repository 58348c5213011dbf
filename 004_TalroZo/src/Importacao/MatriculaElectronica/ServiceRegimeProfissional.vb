Namespace Importacao.MatriculaElectronica
    ''' <summary>
    ''' The vocational import of electronic enrolments: its enrolments and guardians live in the vocational records
    ''' (BriteRix.DAL), the students' identification in the common one.
    ''' </summary>
    Public Class ServiceRegimeProfissional
        Inherits ServiceBase

        ''' <summary>
        ''' The application's guardian in the vocational records (EncEdc_PK set): the enrolment's guardian when it has
        ''' one (updated with the application's data when updateIdent is set), else a new record, then tied to the
        ''' enrolment (Aluno_PK_Matricula), as ServiceRegimeRegular.GaranteEncEdc does for the regular records.
        ''' </summary>
        Protected Sub GaranteEncEdc(ByRef m As DTO.Matricula, user As String, ip As String, updateIdent As Boolean)
            If String.IsNullOrWhiteSpace(m.EncEdc_NomeProprio) Then Exit Sub
            Dim by = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)

            Dim mat As BriteRix.DAL.Matricula = Nothing
            If m.Aluno_PK_Matricula > 0 Then mat = New BriteRix.DAL.Matricula(m.Aluno_PK_Matricula)
            Dim pkEE = If(m.EncEdc_PK > 0, m.EncEdc_PK, If(mat IsNot Nothing AndAlso Not mat.IsNew, mat.EncarregadoEducacao, 0))

            Dim ee As BriteRix.DAL.EncarregadoEducacao = If(pkEE > 0, New BriteRix.DAL.EncarregadoEducacao(pkEE), New BriteRix.DAL.EncarregadoEducacao())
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
                If idTipoDoc > 0 Then ee.TipoDocumentoIdentificacao = idTipoDoc
                Dim nif As Integer
                If Integer.TryParse(If(m.EncEdc_NIF, "").Trim(), nif) AndAlso nif > 0 Then ee.Nif = nif
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Niss) Then ee.Niss = m.EncEdc_Niss
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Email) Then ee.Email = m.EncEdc_Email
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Telf) Then ee.Telefone = m.EncEdc_Telf
                If Not String.IsNullOrWhiteSpace(m.EncEdc_Telm) Then ee.Telemovel = m.EncEdc_Telm
                ee.Save(by)
            End If
            m.EncEdc_PK = ee.Pk_EncarregadoEducacao

            If mat IsNot Nothing AndAlso Not mat.IsNew AndAlso mat.EncarregadoEducacao <> m.EncEdc_PK Then
                mat.EncarregadoEducacao = m.EncEdc_PK
                mat.Save(by)
            End If
        End Sub

    End Class
End Namespace
