' Reads a matricula's identity and support proposals by id and saves proposal lists per user.
Imports InovarDal
Imports TalroZo.API

Public Interface IGestorDePropostasDeApoio
    Function GetIdentMatricula(idMatricula As Integer) As DALIDENT.IdentAluno
    Function GetPropostasAApoio(idMatricula As Integer) As List(Of PropostaDeApoio)
    Sub SavePropostas(lista As List(Of PropostaDeApoio), user As String)
End Interface
