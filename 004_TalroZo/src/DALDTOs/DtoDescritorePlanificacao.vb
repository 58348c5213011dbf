' Holds one descriptor as scheduled in a weekly and monthly planificacao entry, with its
' discipline, domain and conteudo ids and names. The day is kept as a Date, while the start and
' end hours are kept as unparsed strings. Every value is an auto-property set once by the
' constructor and freely writable afterwards.
Namespace DALDTOs
Public Class DtoDescritorePlanificacao

    Property IdPlanificacaoSemanal As Integer

    Property IdPlanificacaoMensal As Integer
    Property IdDescritor As Integer
    Property IDDisciplina As Integer
    Property IdConteudo As Integer
    Property IDDominio As Integer
    Property Dominio As String
    Property Disciplina As String
    Property SiglaDisciplina As String
    Property DescricaoDescritor As String
    Property HoraInicio As String
    Property HoraTermo As String
    Property Dia As Date


    ''' <summary>
    ''' The argument order does not follow the property order. The conteudo id comes third, before
    ''' the descriptor text and the monthly planning id, and the day comes last, so positional calls
    ''' must match this list exactly.
    ''' </summary>
    Public Sub New(ByVal idPlanificacaoSemanal As Integer, ByVal idDescritor As Integer, ByVal idCunteudo As Integer, ByVal descricaoDescritor As String, ByVal idPlanificacaoMensal As Integer,
                   ByVal horaInicio As String, ByVal horaTermo As String, ByVal idDisciplina As Integer, ByVal disciplina As String, ByVal siglaDisciplina As String,
                   ByVal idDominio As Integer, ByVal dominio As String, dia As Date)

        Me.IdPlanificacaoSemanal = idPlanificacaoSemanal
        Me.IdConteudo = idCunteudo
        Me.IdDescritor = idDescritor
        Me.DescricaoDescritor = descricaoDescritor
        Me.IdPlanificacaoMensal = idPlanificacaoMensal
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.IDDisciplina = idDisciplina
        Me.IDDominio = idDominio
        Me.Dominio = dominio
        Me.Disciplina = disciplina
        Me.Dia = dia
        Me.SiglaDisciplina = siglaDisciplina

    End Sub

End Class
End Namespace
