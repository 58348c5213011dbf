' Defines the shapes used to report goal-descriptor evaluations. DTOAvaliacaoMonitorizacaoMetas is
' one evaluated day for a student and a descriptor. Two grouping types each hold a list of those
' day records: one is keyed by student and carries the student's name, and the other is keyed by
' descriptor and carries its domain, objective and subject ids and texts.
' DTODominioObjetivosDescritorMetas carries the same descriptor hierarchy without any evaluations,
' as a flat list of options.
Namespace DALDTOs
Public Class DTOAvaliacaoMonitorizacaoMetas

#Region "Properties"

    Public Property PK_MonitorizacaoMetas As Integer
    Public Property FK_DescritorMeta As Integer
    Public Property FK_Aluno As Integer
    Public Property Fk_AvaliacaoMetas As Integer
    Public Property Obs As String
    Public Property Dia As Date

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The four Integer keys come first and the date comes before the observation. Swapping two
    ''' integer arguments compiles without any error and silently links the record to the wrong
    ''' descriptor, student or evaluation.
    ''' </summary>
    Public Sub New(pk_MonitorizacaoMetas As Integer, fk_DescritorMeta As Integer, fk_Aluno As Integer,
                   fk_AvaliacaoMetas As Integer, dia As Date, obs As String)
        Me.PK_MonitorizacaoMetas = pk_MonitorizacaoMetas
        Me.FK_Aluno = fk_Aluno
        Me.Fk_AvaliacaoMetas = fk_AvaliacaoMetas
        Me.Dia = dia
        Me.FK_DescritorMeta = fk_DescritorMeta
        Me.Obs = obs
    End Sub

#End Region

End Class


Public Class DTODAlunosMonitorizacaoDescritorMetas

#Region "Properties"
    Public Property FK_aluno As Integer
    Public Property NomeAluno As String
    ''' <summary>
    ''' Stored by reference exactly as the constructor received it. It may be Nothing, so readers
    ''' must check before iterating.
    ''' </summary>
    Public Property ListaDiasAvaliados As List(Of DTOAvaliacaoMonitorizacaoMetas)
#End Region

#Region "Constructor"
    Public Sub New(fk_aluno As Integer, nomeAluno As String, listaDiasAvaliados As List(Of DTOAvaliacaoMonitorizacaoMetas))
        Me.FK_aluno = fk_aluno
        Me.NomeAluno = nomeAluno
        Me.ListaDiasAvaliados = listaDiasAvaliados
    End Sub
#End Region

End Class

Public Class DTODescritoresMonitorizacaoMetas

#Region "Properties"
    Public Property FK_Descritor As Integer
    Public Property FK_Dominio As Integer
    Public Property FK_Objetivo As Integer
    Public Property FK_Disciplina As Integer
    Public Property DescricaoObjetivo As String
    Public Property DescricaoDominio As String
    Public Property DescricaoDescritor As String
    Public Property DescricaoDisciplina As String
    Public Property ListaDiasAvaliados As List(Of DTOAvaliacaoMonitorizacaoMetas)
    ''' <summary>
    ''' The constructor does not set IdAluno, so it stays 0 until code assigns it after
    ''' construction.
    ''' </summary>
    Public Property IdAluno As Integer
#End Region

#Region "Constructor"

    ''' <summary>
    ''' All nine arguments are assigned straight through. The string and list arguments may be
    ''' Nothing, and the list is shared with the caller, not copied.
    ''' </summary>
    Public Sub New(fk_Descritor As Integer, fk_Dominio As Integer, fk_Objetivo As Integer, fk_Disciplina As Integer,
                   descricaoObjetivo As String, descricaoDominio As String, descricaoDescritor As String, descricaoDisciplina As String,
                   listaDiasAvaliados As List(Of DTOAvaliacaoMonitorizacaoMetas))
        Me.FK_Descritor = fk_Descritor
        Me.FK_Dominio = fk_Dominio
        Me.FK_Objetivo = fk_Objetivo
        Me.FK_Disciplina = fk_Disciplina
        Me.DescricaoDescritor = descricaoDescritor
        Me.DescricaoDominio = descricaoDominio
        Me.DescricaoObjetivo = descricaoObjetivo
        Me.ListaDiasAvaliados = listaDiasAvaliados
        Me.DescricaoDisciplina = descricaoDisciplina
    End Sub
#End Region

End Class

Public Class DTODominioObjetivosDescritorMetas

#Region "Properties"
    Public Property FK_Disciplina As Integer
    Public Property FK_Descritor As Integer
    Public Property FK_Dominio As Integer
    Public Property FK_Objetivo As Integer
    Public Property DescricaoDisciplina As String
    Public Property DescricaoObjetivo As String
    Public Property DescricaoDominio As String
    Public Property DescricaoDescritor As String
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Unlike DTODescritoresMonitorizacaoMetas, the subject id comes first here, and the texts
    ''' follow in subject, objective, domain, descriptor order. Four Integer parameters and then
    ''' four String parameters sit in a row, so a swapped argument compiles unnoticed.
    ''' </summary>
    Public Sub New(fk_Disciplina As Integer, fk_Descritor As Integer, fk_Dominio As Integer, fk_Objetivo As Integer,
                   descricaoDisciplina As String, descricaoObjetivo As String, descricaoDominio As String, descricaoDescritor As String)
        Me.FK_Disciplina = fk_Disciplina
        Me.FK_Descritor = fk_Descritor
        Me.FK_Dominio = fk_Dominio
        Me.FK_Objetivo = fk_Objetivo
        Me.DescricaoDescritor = descricaoDescritor
        Me.DescricaoDominio = descricaoDominio
        Me.DescricaoObjetivo = descricaoObjetivo
        Me.DescricaoDisciplina = descricaoDisciplina
    End Sub
#End Region

End Class
End Namespace
