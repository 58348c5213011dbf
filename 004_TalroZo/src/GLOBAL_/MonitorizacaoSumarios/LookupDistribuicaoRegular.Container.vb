Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Enums.Base
Imports MilaLia.Core.[Shared]
Imports MilaLia.Enums
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios.LookupDistribuicaoRegular


Namespace GLOBAL_.MonitorizacaoSumarios

''' <summary>
''' Uma atribuição de uma aula de um docente. Contém os dados de planeado e real.
''' </summary>
''' <remarks></remarks>
Public Class AtribuicaoAula
    ''' <summary>
    ''' O que está no PT
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Planeado As DocenteAula

    ''' <summary>
    ''' O titular, que está de baixa
    ''' </summary>
    ''' <remarks></remarks>
    Property Titular As DocenteAula

    ''' <summary>
    ''' O temporário, que substitui o titular
    ''' </summary>
    ''' <remarks></remarks>
    Property Temporario As DocenteAula

    ''' <summary>
    ''' O professor que leciona a aula, podendo ser o temporário ou uma subst pontual.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property IdProfessorLecionou As Integer

    ''' <summary>
    ''' Algumas substituições são temporárias, seja através de docente temporário, seja com trocas entre os titulares. Neste caso o tipo de lecionou passa a 2
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property TipoLecionou As String

End Class


''' <summary>
''' O container expoe os populadores de planeado e efetivo,
''' sem diferenças entre Regular e profissional
''' </summary>
''' <remarks></remarks>
Public Class LookupDistribuicaoContainer
    ''' <summary>
    ''' _profissional stays Nothing when the subsystem has no vocational courses. Every
    ''' Profissionais branch checks for that and returns Nothing instead of failing.
    ''' </summary>
    Private ReadOnly _regular As LookupDistribuicaoRegular
    Private ReadOnly _profissional As LookupDistribuicaoProfissional

    Sub New(anoLetivo As Integer, Optional idProfessorOpcional As Integer = 0)
        _regular = New LookupDistribuicaoRegular(anoLetivo, idProfessorOpcional)
        If SubSistema.TemProfissional(False) Then
            _profissional = New LookupDistribuicaoProfissional(anoLetivo, idProfessorOpcional)
        End If
    End Sub

    ''' <summary>
    ''' For Profissionais this returns the reduced info (InfoLegado), which carries only the start
    ''' and end dates. Any AppItem other than the two handled returns Nothing.
    ''' </summary>
    Public Function GetOfertaProfessorInfo(aplicacao As AppItem, idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As OfertaProfessorInfo
        If aplicacao = AppItem.EnsinoRegular Then
            Return _regular.GetOfertaProfessorInfo(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        ElseIf aplicacao = AppItem.Profissionais AndAlso _profissional IsNot Nothing Then
            Return _profissional.GetOfertaProfessorInfo(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Lê sempre toda a informação de OfertaProfessor, sem integrar as substituições
    ''' </summary>
    ''' <param name="aplicacao"></param>
    ''' <param name="idProfessor"></param>
    ''' <param name="dia"></param>
    ''' <param name="idTurma"></param>
    ''' <param name="idDisciplina"></param>
    ''' <param name="idGrupo"></param>
    ''' <param name="idTipoD"></param>
    ''' <param name="turno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOfertaProfessorInfoCompleta(aplicacao As AppItem, idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer) As OfertaProfessorInfo
        ' This differs from GetOfertaProfessorInfo only for Profissionais, where the full Info is
        ' returned so that substitution fields reach MontarAtribuicao.
        If aplicacao = AppItem.EnsinoRegular Then
            Return _regular.GetOfertaProfessorInfo(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        ElseIf aplicacao = AppItem.Profissionais AndAlso _profissional IsNot Nothing Then
            Return _profissional.GetOfertaProfessorInfoCompleta(idProfessor, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        End If
        Return Nothing
    End Function

    Public Function GetOfertaProfessorPorId(aplicacao As AppItem, idOfertaProfessor As Integer) As OfertaProfessorInfo
        If aplicacao = AppItem.EnsinoRegular Then
            Return _regular.GetOfertaProfessorPorId(idOfertaProfessor)
        ElseIf aplicacao = AppItem.Profissionais AndAlso _profissional IsNot Nothing Then
            Return _profissional.GetOfertaProfessorPorId(idOfertaProfessor)
        End If
        Return Nothing
    End Function


    Public Function GetAtribuicaoAula(aplicacao As AppItem, idProfessor As Integer, dia As Date, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoD As Integer, turno As Integer, Optional idProfessorSubstituidoPontual As Integer = 0, Optional idOfertaTurnoSubstituida As Integer = 0) As AtribuicaoAula
        ' True only for a punctual substitution by a different professor. The planned assignment
        ' is then looked up under the replaced professor, not the one who taught.
        Dim soPTporOT As Boolean = idProfessorSubstituidoPontual > 0 AndAlso idProfessorSubstituidoPontual <> idProfessor

        'se é substituição pontual, vai tentar saber o ID exato da ofertaProfessorTurno correspondente
        'a ofertaTurno de onde vai sair:
        Dim idProfessorPesquisa = If(soPTporOT, idProfessorSubstituidoPontual, idProfessor)
        Dim ofertaProfessorInfo As OfertaProfessorInfo
        ' The lookup by oferta-turno exists only for the regular lookup and needs a positive id.
        ' Profissionais always goes through the turma/disciplina/turno lookup.
        If soPTporOT AndAlso idOfertaTurnoSubstituida > 0 AndAlso aplicacao = AppItem.EnsinoRegular Then
            ofertaProfessorInfo = _regular.GetOfertaProfessorInfoPorOfertaTurno(idProfessorPesquisa, idOfertaTurnoSubstituida, dia)
        Else
            ofertaProfessorInfo = GetOfertaProfessorInfoCompleta(aplicacao, idProfessorPesquisa, dia, idTurma, idDisciplina, idGrupo, idTipoD, turno)
        End If

        ' Monta a atribuição: cria-se um DocenteAula para o planeado, 
        ' com base na info (que pode estar nula).
        ' Por fim, aplica-se o resolver de substituições para descobrir, 
        ' a partir do planeado, o temporário e o titular
        Return MontarAtribuicao(idProfessor, New DocenteAula() With {.IdProfessor = idProfessorPesquisa, .Info = ofertaProfessorInfo}, soPTporOT, Function(id) GetOfertaProfessorPorId(aplicacao, id))
    End Function


    ''' <summary>
    ''' Usado quando existe substituicao, para montar os dois docentes, temporario e titular, a partir do planeado
    ''' </summary>
    ''' <param name="idProfessorLecionou"></param>
    ''' <param name="planeado"></param>
    ''' <param name="pontual"></param>
    ''' <param name="porId"></param>
    ''' <returns></returns>
    Public Shared Function MontarAtribuicao(idProfessorLecionou As Integer, planeado As DocenteAula, pontual As Boolean, porId As Func(Of Integer, OfertaProfessorInfo)) As AtribuicaoAula
        Dim atribuicao As New AtribuicaoAula() With {.Planeado = planeado, .IdProfessorLecionou = idProfessorLecionou}
        'o tipo de lecionou é 2 em substituições, pontuais ou não
        atribuicao.TipoLecionou = If(pontual OrElse planeado.IsSubstituicao, "2", "1")
        ' If the planned assignment is itself a substitution, it is the temporary teacher. Titular
        ' is set only when the chain resolves to a different professor; otherwise it stays
        ' Nothing.
        If planeado.IsSubstituicao Then
            atribuicao.Temporario = planeado
            'vai tentar resolver a substituição, para chegar ao titular.
            Dim titularInfo = ResolverTitular(planeado.Info, porId)
            If titularInfo IsNot Nothing AndAlso titularInfo.IdProfessor <> planeado.IdProfessor Then
                atribuicao.Titular = New DocenteAula() With {.IdProfessor = titularInfo.IdProfessor, .Info = titularInfo}
            End If
        Else
            ' Temporario stays Nothing here. Planeado may have a Nothing Info and still be taken
            ' as titular.
            atribuicao.Titular = planeado
        End If
        Return atribuicao
    End Function

    ''' <summary>
    ''' Descobre o titular a partir do temporário (ainda por substituição), e devolve a respetiva OfertaProfessorInfo.
    ''' Caso seja inválido (ciclo, substituído em falta ou de outra OfertaTurno), devolve Nothing
    ''' </summary>
    ''' <param name="inicio"></param>
    ''' <param name="porId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ResolverTitular(inicio As OfertaProfessorInfo, porId As Func(Of Integer, OfertaProfessorInfo)) As OfertaProfessorInfo
        ' Enquanto o inicio é uma substituição, resolve-se o substituído 
        ' e passa-se a este para que o loop possa continuar; se em alguma 
        ' iteração a substituição não tem um ofertaProfessor substituído 
        ' associado, devolvemos nothing; se já foi visitado, devolvemos 
        ' nothing; o mesmo é válido caso a OfertaProfessor resolvida seja 
        ' de outra OfertaTurno; se no fim não é substituição, é o titular.
        Dim visitados = New HashSet(Of Integer)
        ' The loop ends when opInfo is Nothing or is no longer a substitution. If porId finds
        ' nothing, opInfo becomes Nothing and the result is Nothing.
        Dim opInfo = inicio
        While opInfo IsNot Nothing AndAlso
            opInfo.Fk_MotivoSubstituicao.HasValue 'É a etapa de substituição
            'Quer dizer que temos um ciclo, pois encontrou a mesma OfertaProfessor. Devolver nothing
            If Not visitados.Add(opInfo.IdOfertaProfessor) Then
                Return Nothing
            End If
            ' Temos uma substituição sem OfertaProfessor substituída
            ' associada. Devolve nothing
            If Not opInfo.IdOfertaProfessorSubstituido.HasValue Then
                Return Nothing
            End If
            ' Resolve-se o substituído e faça-se com que opInfo passe 
            ' a ser este; caso seja de outra oferta-turno que não a 
            ' inicial, não devemos fazer a resolução
            Dim temp = porId(opInfo.IdOfertaProfessorSubstituido.Value)
            ' The check compares with the link just followed, and only when both OfertaTurno ids
            ' are positive. A 0 on either side lets the step through.
            If temp IsNot Nothing AndAlso opInfo.IdOfertaTurno > 0 AndAlso temp.IdOfertaTurno > 0 AndAlso temp.IdOfertaTurno <> opInfo.IdOfertaTurno Then
                Return Nothing
            End If
            opInfo = temp
        End While

        Return opInfo
    End Function

End Class
End Namespace
