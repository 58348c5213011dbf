Imports InovarDal

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' A guardian's data taken from the student's identification (D_IdentAluno, by the student's id):
        ''' the father's fields for Tipo 1, the mother's for Tipo 2, the student's own for Tipo 9 (the
        ''' guardian kinds whose data ProfissionalMatriculaService copies onto the guardian); any other
        ''' Tipo, or no identification, gives a blank guardian of that Tipo. The parents' profession,
        ''' academic level and employment are the identification's Codigo_Prof_, Codigo_Nivel_ and
        ''' Id_SituacaoEmp_ fields.
        ''' </summary>
        Public Function ListarDadosFiliacaoOuProprio(pkAluno As Integer, tipo As Integer) As DALDTOs.DTOEncEducacao
            Dim dto As New DALDTOs.DTOEncEducacao With {.Tipo = tipo}
            Dim a As New DALIDENT.IdentAluno(pkAluno)
            If a.IsNew Then Return dto

            Select Case tipo
                Case 1
                    dto.Nome = a.Pai : dto.Residencia = a.MoradaPai : dto.CP4 = a.CP4Pai : dto.CP3 = a.CP3Pai : dto.Localidade = a.CPLocalidadePai
                    dto.Telemovel = a.Telemovel_Pai : dto.Email = a.Email_Pai : dto.Nif = a.NFiscalPAI
                    dto.Fk_Nacionalidade = a.Id_Nacionalidade_Pai : dto.Fk_Naturalidade = a.Id_Naturalidade_Pai
                    dto.Fk_Profissao = a.Codigo_Prof_Pai : dto.Fk_FormacaoProfissional = a.Codigo_Nivel_Pai : dto.Fk_SituacaoEmprego = a.Id_SituacaoEmp_Pai
                    dto.DocIdent = a.DocIdent_Pai : dto.IdTipoDoc = a.IdTipoDocPai : dto.Sexo = a.SexoPai
                    dto.DataNascimento = a.DataNascimento_Pai : dto.EntidadeEmpregadora = a.EntidadeEmpregadoraPai
                    dto.Parentesco = "Pai"
                Case 2
                    dto.Nome = a.Mae : dto.Residencia = a.MoradaMae : dto.CP4 = a.CP4Mae : dto.CP3 = a.CP3Mae : dto.Localidade = a.CPLocalidadeMae
                    dto.Telemovel = a.Telemovel_Mae : dto.Email = a.Email_Mae : dto.Nif = a.NFiscalMAE
                    dto.Fk_Nacionalidade = a.Id_Nacionalidade_Mae : dto.Fk_Naturalidade = a.Id_Naturalidade_Mae
                    dto.Fk_Profissao = a.Codigo_Prof_Mae : dto.Fk_FormacaoProfissional = a.Codigo_Nivel_Mae : dto.Fk_SituacaoEmprego = a.Id_SituacaoEmp_Mae
                    dto.DocIdent = a.DocIdent_Mae : dto.IdTipoDoc = a.IdTipoDocMae : dto.Sexo = a.SexoMae
                    dto.DataNascimento = a.DataNascimento_Mae : dto.EntidadeEmpregadora = a.EntidadeEmpregadoraMae
                    dto.Parentesco = "Mãe"
                Case 9
                    dto.Nome = a.Nome : dto.Residencia = a.Residencia : dto.Fk_CodigoPostal = a.Id_Codigo_Postal : dto.Fk_Freguesia = a.Id_Freguesia_Residencia
                    dto.Telefone = a.TELEFONE1 : dto.Telemovel = a.Telemovel : dto.Fax = a.Fax : dto.Email = a.Email : dto.EmailInstitucional = a.EmailInstitucional
                    dto.Nif = a.NFiscal : dto.Fk_Nacionalidade = a.Id_Nacionalidade : dto.Fk_Naturalidade = a.Id_Naturalidade
                    dto.DocIdent = a.Bi : dto.IdTipoDoc = a.Id_TipoDocIdent : dto.Sexo = a.Sexo : dto.DataNascimento = a.Nascimento
                    dto.Parentesco = "Próprio"
            End Select
            Return dto
        End Function

    End Class
End Namespace
