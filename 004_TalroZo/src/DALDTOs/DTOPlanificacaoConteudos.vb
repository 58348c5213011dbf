' Carries one planned-content row: foreign keys for course, year, discipline, option group,
' discipline type and module, plus the school year, origin application, order number, content and
' sub-content text, summary count and a use-in-summaries flag. Values arrive through the full
' constructor or its integer overload, which converts the origin with IntToAppItem and then
' delegates. Equals and GetHashCode support comparison and hashed collections. ToExcelHeaders and
' ToExcelRow give matching four-column arrays for spreadsheet export.
Imports System
Imports MilaLia.Core.Shared
Namespace DALDTOs
    Public Class DTOPlanificacaoConteudos

#Region "Propriedades"

        Public Property PK_PlanificacaoConteudos() As Integer = 0

        Public Property FK_Curso() As Integer = 0

        Public Property FK_Ano() As Integer = 0

        Public Property FK_Disciplina() As Integer = 0

        Public Property FK_GrupoOpcaoDisciplinar() As Integer = 0

        Public Property FK_TipoDisciplina() As Integer = 0

        Public Property FK_Modulo() As Integer = 0

        Public Property AnoLectivo() As Integer = 0


        Public Property AplicacaoOrigem As AppItem = AppItem.GalmelioEbase

        Public Property NumeroOrdem() As Integer = 0

        ''' <summary>
        ''' The empty-string defaults keep Conteudo and SubConteudo non-null after parameterless
        ''' construction, which GetHashCode relies on since it calls GetHashCode on both strings.
        ''' </summary>
        Public Property Conteudo() As String = ""

        Public Property SubConteudo() As String = ""

        Public Property TotalSumarios As Integer = 0

        Public Property UsarNosSumarios As Boolean = False

        Public ReadOnly Property GetConteudoSubConteudo As String
            Get
                ' Returns Conteudo alone when SubConteudo is Nothing, empty or only spaces;
                ' otherwise joins them with a colon, so "Funções" and "Domínio" give "Funções:
                ' Domínio".
                If String.IsNullOrWhiteSpace(SubConteudo) Then Return Conteudo
                Return String.Format("{0}: {1}", Conteudo, SubConteudo)
            End Get
        End Property

#End Region
#Region "CTOR"

        ''' <summary>
        ''' Leaves every property at its declared default, ready for the caller to fill one property
        ''' at a time.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(PK_PlanificacaoConteudos As Integer, FK_Curso As Integer, FK_Ano As Integer, FK_Disciplina As Integer, FK_GrupoOpcaoDisciplinar As Integer, FK_TipoDisciplina As Integer, FK_Modulo As Integer, AnoLectivo As Integer, AplicacaoOrigem As AppItem, NumeroOrdem As Integer, Conteudo As String, SubConteudo As String, TotalSumarios As Integer, UsarNosSumarios As Boolean)
            MyBase.New()
            Me.PK_PlanificacaoConteudos = PK_PlanificacaoConteudos
            Me.FK_Curso = FK_Curso
            Me.FK_Ano = FK_Ano
            Me.FK_Disciplina = FK_Disciplina
            Me.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
            Me.FK_TipoDisciplina = FK_TipoDisciplina
            Me.FK_Modulo = FK_Modulo
            Me.AnoLectivo = AnoLectivo
            Me.AplicacaoOrigem = AplicacaoOrigem
            Me.NumeroOrdem = NumeroOrdem
            Me.Conteudo = Conteudo
            Me.SubConteudo = SubConteudo
            Me.TotalSumarios = TotalSumarios
            Me.UsarNosSumarios = UsarNosSumarios
        End Sub

        ''' <summary>
        ''' CTOR com tipos primitivos, convertidos para tipos de dominio da app.
        ''' </summary>
        Public Sub New(PK_PlanificacaoConteudos As Integer, FK_Curso As Integer, FK_Ano As Integer, FK_Disciplina As Integer, FK_GrupoOpcaoDisciplinar As Integer, FK_TipoDisciplina As Integer, FK_Modulo As Integer, AnoLectivo As Integer, AplicacaoOrigem As Integer, NumeroOrdem As Integer, Conteudo As String, SubConteudo As String, TotalSumarios As Integer, UsarNosSumarios As Boolean)
            ' Only the origin argument differs from the other overload: the integer goes through
            ' IntToAppItem first, so all field assignment stays in one constructor.
            Me.New(PK_PlanificacaoConteudos, FK_Curso, FK_Ano, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina, FK_Modulo, AnoLectivo, GLOBAL_.ConteudosProgramaticos.PlanificacaoConteudosService.IntToAppItem(AplicacaoOrigem), NumeroOrdem, Conteudo, SubConteudo, TotalSumarios, UsarNosSumarios)
        End Sub

#End Region

#Region "Métodos de Suporte"

        Public Overrides Function Equals(obj As Object) As Boolean
            ' An exact type match is required, so an instance of a derived class never equals a
            ' base instance, even with identical values.
            If obj Is Nothing OrElse Me.GetType IsNot obj.GetType Then Return False
            Dim other As DTOPlanificacaoConteudos = DirectCast(obj, DTOPlanificacaoConteudos)
            ' String fields use the VB = operator, which treats Nothing and an empty string as
            ' equal.
            Return Me.PK_PlanificacaoConteudos = other.PK_PlanificacaoConteudos _
                AndAlso Me.FK_Curso = other.FK_Curso _
                AndAlso Me.FK_Disciplina = other.FK_Disciplina _
                AndAlso Me.FK_GrupoOpcaoDisciplinar = other.FK_GrupoOpcaoDisciplinar _
                AndAlso Me.FK_TipoDisciplina = other.FK_TipoDisciplina _
                AndAlso Me.FK_Modulo = other.FK_Modulo _
                AndAlso Me.AnoLectivo = other.AnoLectivo _
                AndAlso Me.AplicacaoOrigem = other.AplicacaoOrigem _
                AndAlso Me.NumeroOrdem = other.NumeroOrdem _
                AndAlso Me.Conteudo = other.Conteudo _
                AndAlso Me.SubConteudo = other.SubConteudo _
                AndAlso Me.TotalSumarios = other.TotalSumarios _
                AndAlso Me.UsarNosSumarios = other.UsarNosSumarios
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' XORs the fields, taking the enum as its integer value and the Boolean through its
            ' hash. Every field here is also compared by Equals, so equal rows produce equal
            ' hashes; for example, PK 5 Xor order 3 alone gives 6.
            Return Me.PK_PlanificacaoConteudos _
                Xor Me.FK_Curso _
                Xor Me.FK_GrupoOpcaoDisciplinar _
                Xor Me.FK_TipoDisciplina _
                Xor Me.FK_Modulo _
                Xor Me.AnoLectivo _
                Xor Me.AplicacaoOrigem _
                Xor Me.NumeroOrdem _
                Xor Me.Conteudo.GetHashCode _
                Xor Me.SubConteudo.GetHashCode _
                Xor Me.TotalSumarios _
                Xor Me.UsarNosSumarios.GetHashCode
        End Function

        ''' <summary>
        ''' Column order here must match ToExcelRow index by index, so adding a column means
        ''' changing both methods.
        ''' </summary>
        Public Shared Function ToExcelHeaders() As String()
            Return New String() {"Número de ordem", "Conteúdo programático", "Sub-conteúdo programático", "Tempos letivos"}
        End Function

        Public Function ToExcelRow() As String()
            ' For order 2, content "A", sub-content "B" and 3 summaries, this yields {"2", "A",
            ' "B", "3"}.
            Return New String() {Me.NumeroOrdem.ToString, Me.Conteudo, Me.SubConteudo, Me.TotalSumarios.ToString}
        End Function

        Public Overrides Function ToString() As String
            ' PK 7, order 2, "A", "B" and 3 summaries give "PK 7; 2: A » B (3 sumarios)".
            Return String.Format("PK {0}; {1}: {2} » {3} ({4} sumarios)", Me.PK_PlanificacaoConteudos, Me.NumeroOrdem, Me.Conteudo, Me.SubConteudo, Me.TotalSumarios)
        End Function

#End Region

    End Class

End Namespace
