Imports MilaLia.Core.Shared

''' <summary>
''' The model assessment instruments of a school year (the instruments teachers start from) and the
''' teaching levels instruments and mentions are kept by.
''' </summary>
Public Class ModelosDeInstrumentosDeAvaliacao

    Public ReadOnly Property AnoLetivo As Integer

    Public Sub New(anoLetivo As Integer)
        Me.AnoLetivo = anoLetivo
    End Sub

    ' Kept as a serialized model under the class name and the school year, as
    ' MencoesInstrumentosDeAvaliacaoSybenia keeps its mentions by level.
    Private Function Key() As String
        Return GetType(ModelosDeInstrumentosDeAvaliacao).Name & "#" & AnoLetivo
    End Function

    ''' <summary>The school year's model instruments; empty when none was saved.</summary>
    Public Function GetInstrumentos() As List(Of Instrumento)
        Return If(NewModelPersistence.DeSerializeModel(Of List(Of Instrumento))(Key()), New List(Of Instrumento))
    End Function

    ''' <summary>Replaces the school year's model instruments.</summary>
    Public Sub SaveInstrumentos(instrumentos As List(Of Instrumento))
        NewModelPersistence.SerializeModel(instrumentos, Key())
    End Sub

    ''' <summary>
    ''' A model instrument: its code (ProfessorTeste.CodigoInstrumento), name and the codes of the
    ''' teaching levels (NivelDeEnsino.Codigo) it applies to.
    ''' </summary>
    Public Class Instrumento
        ''' <summary>The number of the term or moment a grade column stands for, where one does.</summary>
        Public Property Id As Integer
        Public Property CodigoInstrumento As Integer
        Public Property Nome As String
        Public Property Aplicavel As New List(Of Integer)
    End Class

    ''' <summary>
    ''' A teaching level of the instruments and mentions, with the MISI teaching levels
    ''' (C_NivelEnsino keys, the courses' Fk_NivelEnsino) that belong to it.
    ''' </summary>
    ''' <remarks>Codes are the main MISI level of each (EnsinoBasico.NivelEnsino); the CEF types go with the cycle they certify (1A/1B the 2nd, 2/3 the 3rd, 4 to 6 secondary).</remarks>
    Public Class NivelDeEnsino
        Public Property Codigo As Integer
        Public Property Nome As String
        Public Property NiveisMisicorrespondentes As List(Of Integer)

        Public Sub New()
            NiveisMisicorrespondentes = New List(Of Integer)
        End Sub

        Private Sub New(codigo As Integer, nome As String, ParamArray niveisMisi As Integer())
            Me.Codigo = codigo
            Me.Nome = nome
            Me.NiveisMisicorrespondentes = New List(Of Integer)(niveisMisi)
        End Sub

        Public Shared ReadOnly PreEscolar As New NivelDeEnsino(1, "Pré-escolar", 1)
        Public Shared ReadOnly PrimeiroCiclo As New NivelDeEnsino(2, "1.º Ciclo", 2)
        Public Shared ReadOnly SegundoCiclo As New NivelDeEnsino(3, "2.º Ciclo", 3, 14, 15)
        Public Shared ReadOnly TerceiroCiclo As New NivelDeEnsino(4, "3.º Ciclo", 4, 16, 17)
        Public Shared ReadOnly Secundario As New NivelDeEnsino(5, "Secundário", 5, 27, 23, 24)
        Public Shared ReadOnly Profissional As New NivelDeEnsino(46, "Ensino Profissional", 46)

        Public Shared ReadOnly Property Todos As List(Of NivelDeEnsino)
            Get
                Return New List(Of NivelDeEnsino) From {PreEscolar, PrimeiroCiclo, SegundoCiclo, TerceiroCiclo, Secundario, Profissional}
            End Get
        End Property

        ''' <summary>The levels graded 0 to 20: the secondary ones.</summary>
        Public Shared ReadOnly Property NiveisQueUsamNotasZeroVinte As List(Of NivelDeEnsino)
            Get
                Return New List(Of NivelDeEnsino) From {Secundario, Profissional}
            End Get
        End Property

        ''' <summary>
        ''' The level of a class: a professional class (AppItem.Profissional or MaisSybenia) is Profissional when
        ''' it exists; any other class by its MISI level. Empty when no level holds it.
        ''' </summary>
        Public Shared Function GetNivelEnsinoTurma(idTurma As Integer, app As AppItem) As List(Of NivelDeEnsino)
            If idTurma = 0 Then Return New List(Of NivelDeEnsino)
            If app = AppItem.Profissional OrElse app = AppItem.MaisSybenia Then
                If SubSistema.TemProfissional(False) AndAlso Not New BriteRix.DAL.Turma(idTurma).IsNew Then Return New List(Of NivelDeEnsino) From {Profissional}
                Return New List(Of NivelDeEnsino)
            End If
            Dim idNivel = New EnsinoBasico.TurmaService().DaIDNivelEnsinoPelaTurma(idTurma)
            Return Todos.Where(Function(n) n.NiveisMisicorrespondentes.Contains(idNivel)).ToList()
        End Function

        Public Shared Operator =(a As NivelDeEnsino, b As NivelDeEnsino) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.Codigo = b.Codigo
        End Operator

        Public Shared Operator <>(a As NivelDeEnsino, b As NivelDeEnsino) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim n = TryCast(obj, NivelDeEnsino)
            Return n IsNot Nothing AndAlso n.Codigo = Codigo
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Codigo.GetHashCode()
        End Function
    End Class

End Class

''' <summary>
''' The mentions (qualitative grades with their mark range) of each teaching level, as
''' MencoesInstrumentosDeAvaliacaoSybenia keeps them.
''' </summary>
Public Class MencoesInstrumentosDeAvaliacao
    Private Shared Function Key(ByVal CodigoNivelDeEnsino As Integer) As String
        Return GetType(MencoesInstrumentosDeAvaliacao).Name & "#" & CodigoNivelDeEnsino
    End Function

    Public Shared Sub Save(ByVal l As List(Of AvaliacaoQualitativa), ByVal n As ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino)
        NewModelPersistence.SerializeModel(l, Key(n.Codigo))
    End Sub

    ''' <summary>The level's mentions; Nothing when none was saved.</summary>
    Public Shared Function [Get](ByVal n As ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino) As List(Of AvaliacaoQualitativa)
        Return NewModelPersistence.DeSerializeModel(Of List(Of AvaliacaoQualitativa))(Key(n.Codigo))
    End Function

    Public Class AvaliacaoQualitativa
        Public Property Descricao As String
        Public Property Valor As String
        Public Property Ordem As Integer
        Public Property Positiva As Boolean
        Public Property Inicio As String
        Public Property Fim As String
        Public Property Deleted As Boolean
    End Class
End Class
