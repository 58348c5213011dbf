' Bundles a set of absence totals with the keys needed to look up their details later. Each shared
' factory fills only the ids that matter for one combination of activity type and application
' context, and leaves every other id at 0 or Nothing. Code that reads DadosPrincipais therefore
' has to pick its lookup keys from Tipo and AppItem together, since a 0 id cannot be told apart
' from a field that was never set. TotaisDeFaltasItem carries the counters themselves and can nest
' child items to build a tree of totals.
Imports MilaLia.Core.Shared

Namespace AppServices.Models

    Public Class TotaisDeFaltas

        ''' <summary>
        ''' Holds lookup keys for several kinds of activity at once, and only a subset is filled for
        ''' any one instance. Which fields carry meaning depends on the Tipo and AppItem pair set by
        ''' the factory that created it.
        ''' </summary>
        Public Class DadosParaDetalhes

            Public Property IdTurma As Integer

            Public Property AppItem As MilaLia.Core.Shared.AppItem

            Public Property Tipo As FaltaTipoAtividade

            ''' <summary>
            ''' Lessons in the class director context are keyed by IdLinhaMatricula, while the
            ''' professional and recurrent lesson factories use IdMatricula.
            ''' </summary>
            Public Property IdLinhaMatricula As Integer
            Public Property IdMatricula As Integer


            Public Property IdDisciplina As Integer

            Public Property IdProfessorApoio As Integer

            Public Property GrupoApoio As String

            Public Property IdComponenteFormacao As Integer

            Public Property IdAtividadeNaoLetivaProf As Integer

            Public Property IdAluno As Integer
        End Class

        Public Property DadosPrincipais As DadosParaDetalhes

        Public Property Item As TotaisDeFaltasItem

        ''' <summary>
        ''' Stores both references as given, with no checks, so either one can be Nothing if the
        ''' caller passes it.
        ''' </summary>
        Public Sub New(dados As DadosParaDetalhes, item As TotaisDeFaltasItem)
            DadosPrincipais = dados
            Me.Item = item
        End Sub

        Public Shared Function FromAula(idTurma As Integer, idLinhaMatricula As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdTurma = idTurma,
                                      .IdLinhaMatricula = idLinhaMatricula,
                                      .Tipo = FaltaTipoAtividade.Aula,
                                      .AppItem = AppItem.DiretorTurma
                                      }, item)
        End Function

        ''' <summary>
        ''' Unlike FromApoioProfissional, this sets IdProfessorApoio and IdMatricula instead of
        ''' IdAluno, so consumers must branch on AppItem even when Tipo is Apoio.
        ''' </summary>
        Public Shared Function FromApoio(idDisciplina As Integer, idProfessorApoio As Integer, grupoApoio As String, idMatricula As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdDisciplina = idDisciplina,
                                      .IdProfessorApoio = idProfessorApoio,
                                      .GrupoApoio = grupoApoio,
                                     .IdMatricula = idMatricula,
                                      .Tipo = FaltaTipoAtividade.Apoio,
                                      .AppItem = AppItem.DiretorTurma
                                      }, item)
        End Function

        ''' <summary>
        ''' Sets the same fields as FromAtividadeProfissional, and the two differ only in AppItem.
        ''' </summary>
        Public Shared Function FromAtividade(idAtividadeProfessor As Integer, idAluno As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdAtividadeNaoLetivaProf = idAtividadeProfessor,
                                      .IdAluno = idAluno,
                                      .Tipo = FaltaTipoAtividade.Atividade,
                                      .AppItem = AppItem.DiretorTurma
                                      }, item)
        End Function


        Public Shared Function FromApoioProfissional(idDisciplina As Integer, grupoApoio As String, idAluno As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdDisciplina = idDisciplina,
                                      .GrupoApoio = grupoApoio,
                                      .IdAluno = idAluno,
                                      .Tipo = FaltaTipoAtividade.Apoio,
                                      .AppItem = AppItem.ProfissionalDeEducacao
                                      }, item)
        End Function

        ''' <summary>
        ''' The only factory that fills IdComponenteFormacao; for the same inputs,
        ''' FromAulaRecorrente gives the same result without that id and with AppItem set to
        ''' Recorrente.
        ''' </summary>
        Public Shared Function FromAulaProfissional(idTurma As Integer, idDisciplina As Integer, idComponenteFormacao As Integer, idMatricula As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdTurma = idTurma,
                                      .IdDisciplina = idDisciplina,
                                      .IdComponenteFormacao = idComponenteFormacao,
                                      .IdMatricula = idMatricula,
                                      .Tipo = FaltaTipoAtividade.Aula,
                                      .AppItem = AppItem.ProfissionalDeEducacao
                                      }, item)
        End Function

        Public Shared Function FromAtividadeProfissional(idAtividadeProfessor As Integer, idAluno As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdAtividadeNaoLetivaProf = idAtividadeProfessor,
                                      .IdAluno = idAluno,
                                      .Tipo = FaltaTipoAtividade.Atividade,
                                      .AppItem = AppItem.ProfissionalDeEducacao
                                      }, item)
        End Function

        Public Shared Function FromAulaRecorrente(idTurma As Integer, idDisciplina As Integer, idMatricula As Integer, item As TotaisDeFaltasItem) As TotaisDeFaltas
            Return New TotaisDeFaltas(New DadosParaDetalhes With {
                                      .IdTurma = idTurma,
                                      .IdDisciplina = idDisciplina,
                                      .IdMatricula = idMatricula,
                                      .Tipo = FaltaTipoAtividade.Aula,
                                      .AppItem = AppItem.Recorrente
                                      }, item)
        End Function

    End Class


    ''' <summary>
    ''' Plain counter holder for one row of absence totals, labelled with a subject and teacher name
    ''' and tagged with how its percentage is computed.
    ''' </summary>
    Public Class TotaisDeFaltasItem

        Public Property FaltaI As Integer
        Public Property FaltaJ As Integer
        Public Property FaltaM As Integer
        Public Property FaltaD As Integer
        ''' <summary>
        ''' N tem trabalho
        ''' </summary>
        Public Property FaltaP As Integer
        Public Property Falta_TPC As Integer
        Public Property Faltas_RecuperaI As Integer
        Public Property Faltas_RecuperaJ As Integer
        Public Property FaltaMx As Integer
        ''' <summary>
        ''' The property default and the constructor's optional argument are both True, so
        ''' UsaFaltaMx is False only when a caller asks for it.
        ''' </summary>
        Public Property UsaFaltaMx As Boolean = True
        Public Property Disciplina As String
        Public Property NomeDocente As String
        Public Property TipoPercentagemFaltas As TipoPercentagemFaltas


        ''' <summary>
        ''' Starts as an empty list, so child rows can be added without a null check unless
        ''' something assigns Nothing to the property. Children are of the same type, so totals can
        ''' nest to any depth.
        ''' </summary>
        Public Property Items As New List(Of TotaisDeFaltasItem)
#Region "Constructor"

        ''' <summary>
        ''' The class's only constructor, so every instance needs all counters, names and the
        ''' percentage type up front. Arguments are copied to the properties one to one, with no
        ''' validation or summing, and the Items list keeps its empty initial value.
        ''' </summary>
        Public Sub New(disciplina As String, faltaI As Integer, faltaJ As Integer, faltaM As Integer, faltaD As Integer, faltaP As Integer, falta_TPC As Integer, faltas_RecuperaI As Integer, faltas_RecuperaJ As Integer, faltaMx As Integer, nomeDocente As String, tipoPercentagemFaltas As TipoPercentagemFaltas, Optional usafaltaMx As Boolean = True)
            Me.Disciplina = disciplina
            Me.FaltaI = faltaI
            Me.FaltaJ = faltaJ
            Me.FaltaM = faltaM
            Me.FaltaD = faltaD
            Me.FaltaP = faltaP
            Me.Falta_TPC = falta_TPC
            Me.Faltas_RecuperaI = faltas_RecuperaI
            Me.Faltas_RecuperaJ = faltas_RecuperaJ
            Me.FaltaMx = faltaMx
            Me.NomeDocente = nomeDocente
            Me.TipoPercentagemFaltas = tipoPercentagemFaltas
            Me.UsaFaltaMx = usafaltaMx
        End Sub

#End Region

    End Class


End Namespace
