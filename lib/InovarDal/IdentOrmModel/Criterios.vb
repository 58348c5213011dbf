Namespace IdentOrmModel

    ''' <summary>An evaluation criterion (version 2): a domain and subdomain of a discipline of a curriculum.</summary>
    Public Class CriteriosAvalV2
        Inherits OrmBase

        Public Property IDCurriculo As Integer
        Public Property AnoLetivo As Integer
        Public Property IDAno As Integer
        Public Property IDDisciplina As Integer
        Public Property IDGrupoOpcaoDisciplinar As Integer
        Public Property IDTipoDisciplina As Integer
        Public Property IDModulo As Integer
        Public Property IDOrganizacao As Integer
        Public Property AplicacaoOrigem As Integer
        Public Property IDDominio As Integer
        Public Property IDSubDominio As Integer
        Public Property DataInico As Date?
        Public Property DataFim As Date?
    End Class

    ''' <summary>An evaluation instrument (test, work, ...) of a teacher.</summary>
    Public Class CriteriosAvalV2Instrumentos
        Inherits OrmBase

        Public Property IdProfessor As Integer
        Public Property Instrumento As String
        Public Property Ativo As Boolean
    End Class

    ''' <summary>A student's mark on one criterion with one instrument on a day.</summary>
    Public Class CriteriosAvalV2Avaliacao
        Inherits OrmBase

        Public Property IdTurma As Integer
        Public Property Aplicacao As Integer
        Public Property IdAluno As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Property IdModulo As Integer
        Public Property IdInstrumento As Integer
        Public Property IdCriteriosAvalV2 As Integer
        Public Property Data As Date
        Public Property IdTipoAvaliacao As Integer
        Public Property Nota As String
        Public Property NotaBase100 As Double
        Public Property Publicar As Boolean
        Public Property Observacoes As String
    End Class

    ''' <summary>A subdomain of the evaluation criteria.</summary>
    Public Class SubDominios
        Inherits OrmBase

        Public Property Designacao As String
        Public Property Ordem As Integer
    End Class

    ''' <summary>
    ''' How a secondary-school grade is spread over the years of its discipline: the years (ids)
    ''' that carry weight, kept in IdsAno.
    ''' </summary>
    Public Class HabSecundarioDistribuicacao
        Inherits OrmBase

        Public Property IdHabilitacoesSecundarioNotas As Integer
        ''' <summary>The year ids, separated by commas.</summary>
        Public Property IdsAno As String

        Public Function GetListaIdAno() As List(Of Integer)
            Return If(IdsAno, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s.Trim())).ToList()
        End Function
    End Class

End Namespace
