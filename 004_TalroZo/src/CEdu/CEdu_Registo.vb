' Holds one registo built from a form. The constructor creates one section per distinct
' questionnaire order, and the registo then tracks which section is current and who takes part.
' Section states drive progress: GetSeccaoAtual picks the current section from those states, and
' UpdateOrdemAtual copies its order and title into OrdemSeccaoAtual and SeccaoAtual, so it has to
' be run again after states change. Participants are kept in Intervenientes, and for certain roles
' SetInterveniente keeps at most one user by replacing the previous one.
Imports InovarDal.QuestionariosCommonObjects

Namespace CEdu
Public Class CEdu_Registo

    Public Property IDFormulario As Guid

    Public Property Id As Integer
    Public Property NumeroRegisto As Integer

    Public Property Aluno As CEdu_Aluno
    Public Property Turma As CEdu_Turma

    Public Property IdDisciplina As Integer
    Public Property Disciplina As String
    Public Property AnoLectivo As Integer
    Public Property TempoLectivo As CEdu_TempoLetivo
    Public Property Data As Date

    Public Property EncaminhadoPor As CEdu_EncaminhadoPor
    Public Property TipoEncaminhamentoDirecao As CEdu_TipoEncaminhamentoDirecao
    Public Property TipoEncaminhamentoDirecao_Outro As String

    Public Property Encerrado As Boolean
    Public Property EncerradoComSucesso As Boolean
    Public Property Deleted As Boolean
    Public Property DeletedOn As Nullable(Of DateTime)

    Public Property Seccoes As List(Of CEdu_Registo_Seccao)
    Public Property OrdemSeccaoAtual As Integer
    Public Property SeccaoAtual As String
    Public Property Intervenientes As List(Of CEdu_Utilizador)

    ''' <summary>
    ''' Sections follow the order of formulario.Questionarios and are not sorted by Ordem. When two
    ''' questionnaires share an Ordem, only the first one becomes a section. Inactive questionnaires
    ''' start as Submetido, so GetSeccaoAtual counts them as already done.
    ''' </summary>
    Public Sub New(formulario As CEdu_Formulario, anoLectivo As Integer)
        Seccoes = New List(Of CEdu_Registo_Seccao)
        Intervenientes = New List(Of CEdu_Utilizador)
        IDFormulario = formulario.ID
        Me.AnoLectivo = anoLectivo
        ' An Id of 0 makes IsNew return True.
        Id = 0
        NumeroRegisto = 1
        ' Student, class and time slot start as placeholders with -1 ids and empty text.
        Me.Aluno = New CEdu_Aluno(-1, -1, -1, String.Empty, -1)
        Me.Turma = New CEdu_Turma() With {.Id = -1, .Nome = String.Empty, .ModalidadeEnsino = ModalidadeDeEnsino.Regular}
        TempoLectivo = New CEdu_TempoLetivo(-1, String.Empty, String.Empty)
        Data = Date.Now

        For Each q In formulario.Questionarios
            Dim ordem As Integer = q.Ordem
            Dim secao As CEdu_Registo_Seccao = Seccoes.Find(Function(x) x.Ordem = ordem)
            If secao Is Nothing Then
                Dim estado As CEdu_Registo_Seccao_Estado = If(q.Ativo, CEdu_Registo_Seccao_Estado.Ativo, CEdu_Registo_Seccao_Estado.Submetido)
                secao = New CEdu_Registo_Seccao(q.Ordem, q.Titulo, estado)
                secao.IDQuestionario = q.ID
                Seccoes.Add(secao)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any Id of zero or below counts as not yet saved.
    ''' </summary>
    Public Function IsNew() As Boolean
        Return Me.Id <= 0
    End Function

    ''' <summary>
    ''' The defaults are order 0 and "Início". They stay in place when GetSeccaoAtual returns
    ''' Nothing, which happens only when there are no sections.
    ''' </summary>
    Public Sub UpdateOrdemAtual()
        Me.OrdemSeccaoAtual = 0
        Me.SeccaoAtual = "Início"
        Dim seccaoAtual As CEdu_Registo_Seccao = Me.GetSeccaoAtual
        If seccaoAtual IsNot Nothing Then
            Me.OrdemSeccaoAtual = seccaoAtual.Ordem
            Me.SeccaoAtual = seccaoAtual.Titulo
        End If
    End Sub
    ''' <summary>
    ''' Picks the current section by list position, not by Ordem. If nothing is submitted it returns
    ''' the first section, if everything is submitted it returns the last, and otherwise it returns
    ''' the first Ativo one. Example: states Submetido, Ativo, Ativo give the second section. States
    ''' Submetido, Inativo have no Ativo section, so the order-0 placeholder from
    ''' GetSeccaoInicioFake is returned.
    ''' </summary>
    Public Function GetSeccaoAtual() As CEdu_Registo_Seccao
        If Me.Seccoes.Count = 0 Then Return Nothing
        Dim result As CEdu_Registo_Seccao = Nothing
        Dim total = Me.Seccoes.Count
        Dim submetidas = Me.Seccoes.FindAll(Function(x) x.Estado = CEdu_Registo_Seccao_Estado.Submetido).Count
        'nada foi submetido logo a primeira seccao é a atual
        If submetidas = 0 Then
            result = Me.Seccoes.First()
        Else

            If total = submetidas Then
                'Se todas estao submetidas então a ultima é a atual 
                result = Me.Seccoes.Last()
            Else
                'Caso contrario vamos encontrar a primeira não submetida
                For Each s In Me.Seccoes
                    If s.Estado = CEdu_Registo_Seccao_Estado.Ativo Then
                        result = s
                        Exit For
                    End If
                Next
                'Caso nao tenha sido encontrada alguma não submetida
                If result Is Nothing Then
                    'se a ultima é a primeira, o titulo da seccao atual será o inicio
                    result = GetSeccaoInicioFake()
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds a new detached section on each call, and that section is never added to Seccoes.
    ''' </summary>
    Private Function GetSeccaoInicioFake() As CEdu_Registo_Seccao
        'Esta funçao é usada apenas para dar a ordem se o atual passar para 0 => inicio
        'pq o registo apaga as seccoes e respostas quando passa para inativa e a seccao unica ativa acaba por ser uma seccao de ordem 2
        Return New CEdu_Registo_Seccao(0, "Início", CEdu_Registo_Seccao_Estado.Ativo)
    End Function

    ''' <summary>
    ''' Keeps both Ativo and Submetido sections in list order and drops only Inativo ones.
    ''' </summary>
    Public Function SeccoesPorSubmeter() As List(Of CEdu_Registo_Seccao)
        Return Me.Seccoes.Where(Function(x) x.Estado <> CEdu_Registo_Seccao_Estado.Inativo).ToList
    End Function

    ''' <summary>
    ''' Any Ativo or Inativo section makes this False, and an empty list gives True.
    ''' </summary>
    Public Function TodasSeccoesSubmetidas() As Boolean
        Return (Me.Seccoes.All(Function(x) x.Estado = CEdu_Registo_Seccao_Estado.Submetido))
    End Function

    ''' <summary>
    ''' For CoordenadorTurma, DiretorTurma, ProfessorTitular and EducadorCEEI, earlier holders of
    ''' that type are removed first, so the role ends up with only this user. Other types are
    ''' appended even when the same user is already present. The method always returns True.
    ''' </summary>
    Public Function SetInterveniente(interveniente As CEdu_Utilizador) As Boolean

        If interveniente.Tipo = QTipoUtilizador.CoordenadorTurma Or
            interveniente.Tipo = QTipoUtilizador.DiretorTurma Or
            interveniente.Tipo = QTipoUtilizador.ProfessorTitular Or
            interveniente.Tipo = QTipoUtilizador.EducadorCEEI Then

            Me.RemoveIntervenientes(interveniente.Tipo)
        End If

        Intervenientes.Add(interveniente)
        Return True
    End Function

    Public Function SetInterveniente(tipo As QTipoUtilizador, pk_Professor As Integer, nome As String) As Boolean
        Dim inter As New CEdu_Utilizador(tipo, pk_Professor, nome)
        Return Me.SetInterveniente(inter)
    End Function

    ''' <summary>
    ''' Removes only the first entry that Equals interveniente, and does nothing when none matches.
    ''' </summary>
    Public Sub RemoveInterveniente(interveniente As CEdu_Utilizador)
        Intervenientes.Remove(interveniente)
    End Sub
    ''' <summary>
    ''' Returns how many users of that type were removed, or 0 when there were none.
    ''' </summary>
    Public Function RemoveIntervenientes(tipo As QTipoUtilizador) As Integer
        Return Intervenientes.RemoveAll(Function(x) x.Tipo = tipo)
    End Function

    ''' <summary>
    ''' EducadorCEEI is not blocked here, although SetInterveniente treats it as a single-holder
    ''' role.
    ''' </summary>
    Public Function CanRemoveInterveniente(tipo As QTipoUtilizador) As Boolean
        Return tipo <> QTipoUtilizador.CoordenadorTurma AndAlso
                tipo <> QTipoUtilizador.DiretorTurma AndAlso
                tipo <> QTipoUtilizador.ProfessorTitular
    End Function

    ''' <summary>
    ''' Returns the name of the first user whose Id matches, or an empty string when there is none.
    ''' The overload by type works the same way for the first user of that type.
    ''' </summary>
    Public Function GetNomeInterveniente(idUtilizador As Integer) As String
        Dim interveniente = Me.Intervenientes.Find(Function(x) x.Id = idUtilizador)
        If interveniente IsNot Nothing Then
            Return interveniente.Nome
        Else
            Return String.Empty
        End If
    End Function

    Public Function GetNomeInterveniente(tipo As QTipoUtilizador) As String
        Dim interveniente = Me.Intervenientes.Find(Function(x) x.Tipo = tipo)
        If interveniente IsNot Nothing Then
            Return interveniente.Nome
        Else
            Return String.Empty
        End If
    End Function

    Public Function GetNomesIntervenientes(tipo As QTipoUtilizador) As List(Of String)
        Return Me.Intervenientes.Where(Function(i) i.Tipo = tipo).Select(Function(i) i.Nome).ToList
    End Function
    ''' <summary>
    ''' Names keep their insertion order. When no user has that type, the result is an empty string.
    ''' </summary>
    Public Function GetNomesIntervenientes(tipo As QTipoUtilizador, separador As String) As String

        Dim lista As String() = Me.Intervenientes.Where(Function(i) i.Tipo = tipo).Select(Function(i) i.Nome).ToArray
        Return String.Join(separador, lista)
    End Function

End Class
End Namespace
