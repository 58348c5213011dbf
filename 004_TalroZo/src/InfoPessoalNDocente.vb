Imports TalroZo.DALDTOs

''' <summary>
''' The non-teaching staff of the MISI staff file. A non-teaching staff member is the same record as a
''' teacher (DTOExpPessoalMISIFuncionario, kept apart only by the list that holds it), so each layout is
''' the teacher builder of that layout run on D.Pessoal_NaoDocente, with each Docente element named
''' NaoDocente (rests on the shared DTO and Root's PessoalNaoDocente beside PessoalDocente).
''' </summary>
Public Module InfoPessoalNDocente

    Function XMLPessoal_NDocente(D As DTOExpPessoalMISI) As List(Of XElement)
        Return ComoNaoDocentes(InfoPessoalDocente.XMLPessoal_Docente(SoNaoDocentes(D)))
    End Function

    Function XMLPessoal_NDocente_2014(D As DTOExpPessoalMISI) As List(Of XElement)
        Return ComoNaoDocentes(InfoPessoalDocente.XMLPessoal_Docente_2014(SoNaoDocentes(D)))
    End Function

    Function XMLPessoal_NDocente_2021(D As DTOExpPessoalMISI) As List(Of XElement)
        Return ComoNaoDocentes(InfoPessoalDocente.XMLPessoal_Docente_2021(SoNaoDocentes(D)))
    End Function

    ''' <summary>
    ''' A copy of the export header whose teacher list is the non-teaching staff (an empty list when
    ''' there is none).
    ''' </summary>
    Private Function SoNaoDocentes(D As DTOExpPessoalMISI) As DTOExpPessoalMISI
        Return New DTOExpPessoalMISI(D.PK_Exportacao, D.Codigo_EscolaAgrup, D.Data_Exportacao, D.Ano_Lectivo, D.Ano_Exportacao, D.Mes_Exportacao,
                                     D.NIF_Escola, D.Nome_Responsavel, D.Email_Responsavel, D.Telefone_Responsavel, D.Fax_Responsavel, D.Observacoes_Exportacao,
                                     D.Exportacao_LOG, If(D.Pessoal_NaoDocente, New List(Of DTOExpPessoalMISIFuncionario)), New List(Of DTOExpPessoalMISIFuncionario),
                                     D.Requisicao_Fundos, D.Aplicacao_Verbas, D._OutrosMontantesRequisitados)
    End Function

    Private Function ComoNaoDocentes(L As List(Of XElement)) As List(Of XElement)
        For Each x As XElement In L
            x.Name = "NaoDocente"
        Next
        Return L
    End Function

End Module
