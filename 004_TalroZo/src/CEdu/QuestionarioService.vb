' Stores and retrieves CEdu forms through ModelPersister, keying each one as "QuestionariosCEdu#"
' plus its ID. Loading falls back to the built-in default form when nothing is found, unless the
' caller opts out. Copying gives a form a fresh ID, title and inactive state, then saves it.
' Activation makes one form active and saves every form that changes. Two helper classes build
' fixed sections whose question IDs copying treats as locked.
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects

Namespace CEdu
Public Class CEdu_QuestionarioService

    ''' <summary>
    ''' Builds the storage key; for example, id "abc" becomes "QuestionariosCEdu#abc". Save, Delete
    ''' and Load must all use it so that they refer to the same record.
    ''' </summary>
    Public Shared Function GetKey(id As String) As String
        Return "QuestionariosCEdu#" + id
    End Function
    Public Shared Sub Save(questionario As CEdu_Formulario)
        ' An unset ID or creation date is filled in before saving, so the key and the newest-first
        ' ordering in LoadAll always have values.
        If questionario.ID = Nothing Then questionario.ID = Guid.NewGuid()
        If questionario.DataCriacao = Nothing Then questionario.DataCriacao = DateTime.Now
        ModelPersister.UpsertWithKeySuplement(questionario, questionario.ID, GetKey(questionario.ID.ToString))
    End Sub

    Public Shared Sub Delete(questionario As CEdu_Formulario)
        If questionario Is Nothing Then Exit Sub

        ModelPersister.Delete(GetKey(questionario.ID.ToString))
    End Sub
    ''' <summary>
    ''' Seeds the store with the default form only when it holds no forms at all.
    ''' </summary>
    Public Shared Sub SaveDefaultIfEmpty()
        Dim all = ModelPersister.GetModels(Of CEdu_Formulario)()
        If all Is Nothing Or all.Count = 0 Then
            'deve ser adicionado o default
            Dim qDefault = GetQuestionarioDefault()
            Save(qDefault)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first form that has Ativo set. If no form is active, it returns the default
    ''' form, which is not saved.
    ''' </summary>
    Public Shared Function LoadAtivo() As CEdu_Formulario
        Dim all = ModelPersister.GetModels(Of CEdu_Formulario)()
        Dim ativos = all.Where(Function(x) x.Value.Ativo)
        If ativos Is Nothing Or ativos.Count = 0 Then
            Return GetQuestionarioDefault()
        Else
            Return ativos.Select(Function(x) x.Value).First
        End If


    End Function

    Public Shared Function Load(id As Guid, Optional returnDefaultIfNone As Boolean = True) As CEdu_Formulario
        Return Load(id.ToString(), returnDefaultIfNone)
    End Function

    Private Shared Function Load(id As String, Optional returnDefaultIfNone As Boolean = True) As CEdu_Formulario

        ' The lookup is filtered by this form's key, so at most the first match is used.
        Dim dict = ModelPersister.GetModels(Of CEdu_Formulario)(GetKey(id))
        If (dict Is Nothing Or dict.Count = 0) Then
            If returnDefaultIfNone Then
                Return GetQuestionarioDefault()
            Else
                Return Nothing
            End If

        End If

        Return dict.First.Value

    End Function

    ''' <summary>
    ''' With a filter, an empty result stays empty and no default is added. Matches are returned
    ''' newest first by DataCriacao.
    ''' </summary>
    Public Shared Function LoadAll(whereClause As Func(Of KeyValuePair(Of String, CEdu_Formulario), Boolean)) As IEnumerable(Of CEdu_Formulario)
        Dim all = ModelPersister.GetModels(Of CEdu_Formulario)().Where(whereClause)
        If all Is Nothing Or all.Count = 0 Then
            Return New List(Of CEdu_Formulario)()
        Else
            Return all.OrderByDescending(Function(x) x.Value.DataCriacao).Select(Function(x) x.Value)
        End If
    End Function
    Public Shared Function LoadAll() As IEnumerable(Of CEdu_Formulario)
        Dim models = ModelPersister.GetModels(Of CEdu_Formulario)()
        ' An empty store yields a one-item sequence holding the default form. Otherwise all forms
        ' are returned, newest first.
        If models Is Nothing Or models.Count = 0 Then
            Return {GetQuestionarioDefault()}.AsEnumerable()
        Else
            Return models.OrderByDescending(Function(x) x.Value.DataCriacao).Select(Function(x) x.Value)
        End If
    End Function

    Public Shared Function CopiarDe(IDaCopiar As String, novoNome As String) As CEdu_Formulario
        Dim aCopyy = Load(IDaCopiar)
        ' Falls back to the built-in default form when the load gives Nothing.
        If (aCopyy Is Nothing) Then
            aCopyy = QuestionarioDefault.GetQuestionarioDefault()
        End If
        Return CopiarDe(aCopyy, novoNome)
    End Function
    Public Shared Function CopiarDe(aCopiar As CEdu_Formulario, novoNome As String) As CEdu_Formulario
        ' The same new GUID becomes both the form ID and the ID of every questionnaire inside it.
        Dim novoID = Guid.NewGuid
        Dim toSave = aCopiar
        toSave.ID = novoID
        toSave.DataCriacao = DateTime.Now
        toSave.Ativo = False
        toSave.Titulo = novoNome
        'e agora vamos alterar o ID de cada um...
        If toSave.Questionarios IsNot Nothing AndAlso toSave.Questionarios.Any Then
            toSave.Questionarios.ForEach(Sub(x) x.ID = novoID.ToString())
            'neste caso também tem que se alterar o ID no formulário?
            Dim negativeList As List(Of String) = {PerguntaEditarAcompanhantes.ID, PerguntaEditarEquipaGestao.ID}.ToList()

            For Each q As QQuestionario In toSave.Questionarios
                For Each p In q.GetPerguntas()
                    If Not negativeList.Contains(p.ID) Then
                        p.PodeSerEditada = True
                        p.PodeSerApagado = True
                    End If
                Next

            Next
        End If
        ' The copy is saved inactive, so the form that was active stays active.
        Save(toSave)

        Return toSave
    End Function

    ''' <summary>
    ''' Every active form in the given sequence is deactivated and saved before the target is
    ''' activated and saved. This leaves at most one active form among those passed in. The same
    ''' sequence is returned.
    ''' </summary>
    Public Shared Function AtivarDesactivar(toActivate As CEdu_Formulario, all As IEnumerable(Of CEdu_Formulario)) As IEnumerable(Of CEdu_Formulario)
        For Each i In all.Where(Function(x) x.Ativo)
            i.Ativo = False
            Save(i)
        Next
        toActivate.Ativo = True
        Save(toActivate)
        Return all
    End Function

    Public Shared Function GetQuestionarioDefault() As CEdu_Formulario
        Return QuestionarioDefault.GetQuestionarioDefault()
    End Function
End Class
Public Class PerguntaEditarAcompanhantes

    ''' <summary>
    ''' Copying matches questions against this ID to keep this question locked.
    ''' </summary>
    Public Shared ID As String = "cd32427a-8479-4e61-b7b5-c863a9b0cea0"

    Public Shared Function GetSeccao() As GalmelioDal.QuestionariosCommonObjects.QSeccao

        ' A single list-type answer, optional, that cannot be edited or deleted. Only PerfisEquipa
        ' profiles may fill it in.
        Dim perguntas2 As List(Of QPergunta) = {
            New QPergunta() With {.ID = ID, .Seccao = "Definir professores envolvidos no acompanhamento", .RespostaObrigatoria = False, .Texto = "",
                                   .Ordem = 30, .TipoDeResposta = QTipoDeResposta.Listagem, .Ativo = True, .PodeSerApagado = False, .PodeSerEditada = False, .PerfisAutorizadosEdicao = QuestionarioDefault.PerfisEquipa}
        }.ToList()

        Dim seccao As New QSeccao() With {.Nome = "Definir professores envolvidos no acompanhamento", .Ordem = 10, .Perguntas = (perguntas2)}
        Return seccao

    End Function

End Class
Public Class PerguntaEditarEquipaGestao

    ''' <summary>
    ''' Copying matches questions against this ID to keep this question locked.
    ''' </summary>
    Public Shared ID As String = "ef12ab45-0e37-4b00-8174-7814b8cba227"

    Public Shared Function GetSeccao() As GalmelioDal.QuestionariosCommonObjects.QSeccao

        ' A single list-type answer that is required, cannot be edited or deleted, and can be
        ' filled in only by PerfisOrientador profiles. The section is ordered 20, after the
        ' section ordered 10.
        Dim perguntas2 As List(Of QPergunta) = {
            New QPergunta() With {.ID = ID, .Seccao = "Definir equipa de gestão do CEdu", .RespostaObrigatoria = True, .Texto = "",
                                   .Ordem = 30, .TipoDeResposta = QTipoDeResposta.Listagem, .Ativo = True, .PodeSerApagado = False, .PodeSerEditada = False, .PerfisAutorizadosEdicao = QuestionarioDefault.PerfisOrientador}
        }.ToList()

        Dim seccao As New QSeccao() With {.Nome = "Definir equipa de gestão do CEdu", .Ordem = 20, .Perguntas = (perguntas2)}
        Return seccao

    End Function

End Class
End Namespace
