Imports TalroZo.DALDTOs

''' <summary>
''' The school part of the MISI staff file, written under AgrupamentoPessoal before Pessoal: the
''' export header's school, year and month, and the extraction block (date, person responsible,
''' software) in the shape of the student file's EscolaBasico.Extracao. Rests on DTOExpPessoalMISI's
''' header fields, in their order, and on the caller's SoftwareVersao.
''' </summary>
Public Module InfoEscola

    Function XMLPessoal_Escola(D As DTOExpPessoalMISI, SoftwareVersao As String) As List(Of XElement)
        Dim L As New List(Of XElement)
        L.Add(<Codigo><%= D.Codigo_EscolaAgrup %></Codigo>)
        L.Add(<AnoLectivo><%= D.Ano_Lectivo %></AnoLectivo>)
        L.Add(<Ano><%= D.Ano_Exportacao %></Ano>)
        L.Add(<Mes><%= D.Mes_Exportacao %></Mes>)
        L.Add(<NIF><%= D.NIF_Escola %></NIF>)
        Dim DataExtracao As Date = DateTime.Now.Date
        If IsDate(D.Data_Exportacao) Then DataExtracao = GLOBAL_.UtilService.CDateMinha(D.Data_Exportacao)
        L.Add(EscolaBasico.Extracao(DataExtracao, D.Nome_Responsavel, D.Email_Responsavel, D.Telefone_Responsavel, D.Fax_Responsavel, SoftwareVersao))
        If Trim(D.Observacoes_Exportacao) <> "" Then L.Add(<Observacoes><%= D.Observacoes_Exportacao %></Observacoes>)
        Return L
    End Function

End Module
