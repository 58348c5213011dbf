' A questionnaire holds its questions (QPergunta) grouped into sections (QSeccao) kept in the
' Seccoes list, which is the state every method shares. Sections are looked up by name and
' questions by ID, scanning all sections in list order. Adding a question routes it to the section
' named by its Seccao property, creating that section with the next free order when none matches.
' ReorderSeccoesPerguntas replaces Seccoes with a new sorted list, so references to the old list
' stop reflecting the questionnaire.
Imports i9.Mapping
Namespace Global.InovarDal.QuestionariosCommonObjects
Public Class QQuestionario
    Public Property ID As String
    Public Property Seccoes As New List(Of QSeccao)
    Public Property AnoLetivo As Integer
    Public Property Ordem As Integer
    Public Property Titulo As String
    Public Property Ativo As Boolean = False
    Public Property ImplicaSubmissaoAnteriores As Boolean
    Public Property NivelEnsino As Integer
    Public Property DataCriacao As Date
    ''' <summary>
    ''' Drops any question with the same ID wherever it sits, keeping any section this empties. It
    ''' then adds pergunta to the section named like seccaoPergunta, creating it if needed, and
    ''' copies that section's Ordem over. It always returns True.
    ''' </summary>
    Public Function RemoveAndAddPergunta(ByVal pergunta As QPergunta, seccaoPergunta As QSeccao, ByVal updateOrdem As Boolean) As Boolean
        Dim q = GetPergunta(pergunta.ID)
        If (q IsNot Nothing) Then
            RemovePergunta(q)
        End If
        ' Compares the name as given, without the trim that GetSeccao applies.
        Dim s = Seccoes.FirstOrDefault(Function(x) (x.Nome = seccaoPergunta.Nome))
        If s Is Nothing Then
            s = AddSeccao(seccaoPergunta.Nome, seccaoPergunta.Ordem)
        End If
        s.Ordem = seccaoPergunta.Ordem
        s.AddPergunta(pergunta, updateOrdem)

        Return True
    End Function

    ''' <summary>
    ''' If the ID already sits in the section named by pergunta.Seccao, this returns False and the
    ''' stored question stays. Otherwise it moves or adds the question. Example: ID "7" in section
    ''' "A" with pergunta.Seccao "B" is removed from "A", "A" is dropped if left empty, and the
    ''' question is added to "B".
    ''' </summary>
    Public Function SetPergunta(ByVal pergunta As QPergunta, ByVal updateOrdem As Boolean) As Boolean
        Dim q = GetPergunta(pergunta.ID)
        If q IsNot Nothing Then
            Dim hasSection = Seccoes.Any(Function(x) x.Nome = pergunta.Seccao.Trim() AndAlso x.Perguntas.Any(Function(z) z.ID = q.ID))
            If hasSection = True Then
                ' This only rebinds the local variable; the question held in the section is not
                ' replaced.
                q = pergunta
                Return False
            Else
                RemovePergunta(q, True)
            End If
        End If
        AddPergunta(pergunta, updateOrdem)
        Return True
    End Function

    Public Sub AddPergunta(ByVal pergunta As QPergunta, ByVal updateOrdem As Boolean)
        ' GetSeccao trims the lookup name and AddSeccao trims the stored one, so names differing
        ' only in surrounding spaces share a section.
        Dim s = GetSeccao(pergunta.Seccao.Trim())
        If s Is Nothing Then
            s = AddSeccao(pergunta.Seccao)
        End If
        s.AddPergunta(pergunta, updateOrdem)
    End Sub

    Public Sub RemovePergunta(ByVal p As QPergunta, Optional ByVal removeEmptySeccao As Boolean = False)
        ' The section is found by question ID, but List.Remove then removes the element equal to p
        ' itself.
        Dim s = Seccoes.FirstOrDefault(Function(x) x.Perguntas.Any(Function(y) y.ID = p.ID))
        If s IsNot Nothing Then
            s.Perguntas.Remove(p)
            If Not s.Perguntas.Any AndAlso removeEmptySeccao Then
                Seccoes.Remove(s)
            End If
        End If
    End Sub

    Public Function AddSeccao(ByVal nome As String, ByVal ordem As Integer) As QSeccao
        Dim s = New QSeccao With {.Nome = nome.Trim()}
        ' Each new section gets a fresh GUID string as its ID.
        s.ID = Guid.NewGuid.ToString()
        s.Ordem = ordem

        Seccoes.Add(s)
        Return s
    End Function

    ''' <summary>
    ''' The new order is one above the highest existing one. Example: sections with Ordem 2 and 5
    ''' give 6, and an empty list gives 1.
    ''' </summary>
    Public Function AddSeccao(ByVal nome As String) As QSeccao
        Dim ordem = 1
        If (Seccoes.Any) Then
            ordem = Seccoes.Max(Function(x) x.Ordem) + 1
        End If
        Return AddSeccao(nome, ordem)
    End Function

    Public Function GetSeccao(ByVal nome As String) As QSeccao
        Return Seccoes.FirstOrDefault(Function(x) x.Nome = nome.Trim())
    End Function

    ''' <summary>
    ''' Returns the first match in section then question order, or Nothing.
    ''' </summary>
    Public Function GetPergunta(ByVal id As String) As QPergunta
        For Each seccao In Seccoes
            For Each pergunta In seccao.Perguntas
                If pergunta.ID = id Then
                    Return pergunta
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets an ordered list of all this questionaire's questions
    ''' </summary>
    Public Function GetPerguntas() As List(Of QPergunta)
        ' Order follows the current list order, which is sorted by Ordem only after
        ' ReorderSeccoesPerguntas.
        Dim ls As List(Of QPergunta) = (From seccao In Seccoes
                         From pergunta In seccao.Perguntas
                         Select pergunta).ToList()

        Return ls
    End Function

    ''' <summary>
    ''' The action runs inside the enumeration, so it must not add or remove sections or questions,
    ''' or List enumeration throws.
    ''' </summary>
    Public Sub ForeachPergunta(ByVal filter As Func(Of QPergunta, Boolean), ByVal ac As Action(Of QPergunta))
        For Each s In Seccoes
            For Each p In s.Perguntas
                Dim res As Boolean = filter(p)
                If res Then
                    ac(p)
                End If
            Next
        Next
    End Sub

    Public Sub ReorderSeccoesPerguntas()
        For Each s In Seccoes
            s.Reorder()
        Next
        ' OrderBy is stable, so sections with equal Ordem keep their relative order.
        Seccoes = Seccoes.OrderBy(Function(x) x.Ordem).ToList()
    End Sub

    ''' <summary>
    ''' Sections that exist but hold no questions still give False.
    ''' </summary>
    Public Function TemPerguntas() As Boolean
        Dim perguntas As List(Of QPergunta) = (From seccao In Seccoes
                       From pergunta In seccao.Perguntas
                       Select pergunta).ToList()

        Return perguntas.Any()
    End Function


End Class
End Namespace
