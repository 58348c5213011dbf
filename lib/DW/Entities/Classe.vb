Namespace Entities

    ''' <summary>
    ''' A class (turma) of the year with the disciplines it is taught.
    ''' </summary>
    Public Class Classe

        Public Property ID As String
        Public Property Nome As String
        Public Property AnoID As Integer
        Public Property Escola As String
        Public Property CursoID As Integer
        Public Property Curriculo As String
        Public Property TipoEnsino As TipoEnsino
        Public Property MISI As Boolean
        Public Property Organizacao As TipoOrganizacao
        Public Property Disciplinas As New List(Of DisciplinaTurma)

        Public Sub New(id As String, nome As String, anoID As Integer, escola As String, cursoID As Integer, curriculo As String,
                       tipoEnsino As TipoEnsino, misi As Boolean, organizacao As TipoOrganizacao)
            Me.ID = id
            Me.Nome = nome
            Me.AnoID = anoID
            Me.Escola = escola
            Me.CursoID = cursoID
            Me.Curriculo = curriculo
            Me.TipoEnsino = tipoEnsino
            Me.MISI = misi
            Me.Organizacao = organizacao
        End Sub

        ''' <summary>The class's school year (throws for a year ID that LevelEnum does not know).</summary>
        Public ReadOnly Property Level As LevelEnum
            Get
                Return LevelEnum.GetLevelByID(AnoID)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A discipline taught in a class.
    ''' </summary>
    Public Class DisciplinaTurma
        Public Property Nome As String
        Public Property Sigla As String
        Public Property Ordem As Integer
        Public Property OpcaoDisciplinar As String
        Public Property HasExam As Boolean
        Public Property CodigoMisi As Integer
        Public Property Teachers As New List(Of Professor)
    End Class

End Namespace
