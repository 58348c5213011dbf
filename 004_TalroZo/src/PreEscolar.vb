Imports TalroZo.DALDTOs

''' <summary>
''' The pre-school part of the MISI student file (GeraFicheiro): one Escola element per pre-school
''' record stored for the school and moment (ExportacaoMISIService.LeDadosExportacaoMISIPreEscolar),
''' with its class count and its pupils by age (3 to 6) and sex. Rests on that record's fields, in
''' their order. No file shows a difference for moment zero, so both calls write the same.
''' </summary>
Public Module PreEscolar

    Function DadosPreEscolar(IDEscola As Integer, Momento As Integer) As List(Of XElement)
        Dim L As New List(Of XElement)
        For Each P As DTOExportacaoMisiPreEscolar In New GLOBAL_.ExportacaoMISIService().LeDadosExportacaoMISIPreEscolar(IDEscola, Momento)
            L.Add(<Escola Codigo=<%= P.CodEscola_MISI %>>
                      <TotalTurmas><%= P.Total_Turmas %></TotalTurmas>
                      <%= Idade(3, P.Idade3_SexoM, P.Idade3_SexoF) %>
                      <%= Idade(4, P.Idade4_SexoM, P.Idade4_SexoF) %>
                      <%= Idade(5, P.Idade5_SexoM, P.Idade5_SexoF) %>
                      <%= Idade(6, P.Idade6_SexoM, P.Idade6_SexoF) %>
                  </Escola>)
        Next
        Return L
    End Function

    Function DadosPreEscolar_0M(IDEscola As Integer, Momento As Integer) As List(Of XElement)
        Return DadosPreEscolar(IDEscola, Momento)
    End Function

    Private Function Idade(Anos As Integer, Masculino As Integer, Feminino As Integer) As XElement
        Return <Idade Anos=<%= Anos %>>
                   <Masculino><%= Masculino %></Masculino>
                   <Feminino><%= Feminino %></Feminino>
               </Idade>
    End Function

End Module
