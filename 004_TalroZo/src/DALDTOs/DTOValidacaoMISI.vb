' Carries validation findings in three forms: error groups for each student, individual
' identification and enrolment errors, and errors for a class or course.
' DTOValidacaoMISIErrosAluno ties a student, class and enrolment to two lists, one of
' DTOValidacaoMISIIdentificacao entries and one of DTOValidacaoMISIMatricula entries.
' DTOValidacaoMISIOutros stands on its own for errors not tied to a single student. Each error
' entry records its type, a description, an initial and a final value, the table field it concerns
' and a flag marking the check as optional. Every class is filled entirely by its constructor and
' holds no logic.
Namespace DALDTOs

    Public Class DTOValidacaoMISIErrosAluno

#Region "Propriedades"

        Public Property PK_Aluno() As Integer

        Public Property Numero_Processo() As Integer

        Public Property Nome_Aluno() As String

        Public Property Tipo_Programa() As TipoProgramaValidacaoMISI

        Public Property PK_Turma() As Integer

        Public Property Nome_Turma() As String

        Public Property PK_Matricula() As Integer

        ''' <summary>
        ''' Both lists are stored as the references passed in. Items the caller adds after
        ''' construction therefore appear here, and a Nothing argument stays Nothing rather than
        ''' becoming an empty list.
        ''' </summary>
        Public Property Erros_Identificacao() As List(Of DTOValidacaoMISIIdentificacao)

        Public Property Erros_Matricula() As List(Of DTOValidacaoMISIMatricula)
#End Region


#Region "Construtor"
        Public Sub New(ByVal PKAluno As Integer, ByVal NumeroProcesso As Integer, ByVal NomeAluno As String, ByVal TipoPrograma As TipoProgramaValidacaoMISI, ByVal PKTurma As Integer, ByVal NomeTurma As String, ByVal PKMatricula As Integer, ByVal ErrosIdentificacao As List(Of DTOValidacaoMISIIdentificacao), ByVal ErrosMatricula As List(Of DTOValidacaoMISIMatricula))
            _PK_Aluno = PKAluno
            _Numero_Processo = NumeroProcesso
            _Nome_Aluno = NomeAluno
            _Tipo_Programa = TipoPrograma
            _PK_Turma = PKTurma
            _Nome_Turma = NomeTurma
            _PK_Matricula = PKMatricula
            _Erros_Identificacao = ErrosIdentificacao
            _Erros_Matricula = ErrosMatricula
        End Sub
#End Region

    End Class

    Public Class DTOValidacaoMISIIdentificacao

#Region "Propriedades"

        ''' <summary>
        ''' Backing field for Valor_Inical. The property passes values through unchanged, and the
        ''' constructor sets the field directly.
        ''' </summary>
        Private _Valor_Inicial As String

        Public Property idTipoIdent As Integer
        Public Property Opcional As Boolean

        Public Property Descricao_Erro() As String

        Public Property Tipo_Erro() As TipoErroValidacaoIdentificacao

        Public Property Valor_Inical() As String
            Get
                Return _Valor_Inicial
            End Get
            Set(ByVal value As String)
                _Valor_Inicial = value
            End Set
        End Property

        Public Property Valor_Final() As String

        Public Property NomeCampo_Tabela() As String

        Public Property Valor_Indeterminado() As Integer


#End Region


#Region "Construtor"

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="DescricaoErro">Descrição Erro</param>
        ''' <param name="TipoErro">Tipo Erro</param>
        ''' <param name="ValorInicial">Valor Inicial</param>
        ''' <param name="ValorFinal">Valor Final</param>
        ''' <param name="NomeCampoTabela">Nome Campo Tabela</param>
        ''' <param name="ValorIndeterminado">Valor Indeterminado</param>
        Public Sub New(
                ByVal DescricaoErro As String,
                ByVal TipoErro As TipoErroValidacaoIdentificacao,
                ByVal ValorInicial As String,
                ByVal ValorFinal As String,
                ByVal NomeCampoTabela As String,
                ByVal ValorIndeterminado As Integer,
                Optional validacaoopcional As Boolean = False,
                Optional idTipoIdentificacao As Integer = 0)
            ' Both optional arguments have defaults. A caller that omits them gets a non-optional
            ' check (False) and an identification type of 0.
            Me.idTipoIdent = idTipoIdentificacao
            Me.Opcional = validacaoopcional
            _Descricao_Erro = DescricaoErro
            _Tipo_Erro = TipoErro
            _Valor_Inicial = ValorInicial
            _Valor_Final = ValorFinal
            _NomeCampo_Tabela = NomeCampoTabela
            _Valor_Indeterminado = ValorIndeterminado
        End Sub
#End Region

    End Class

    Public Class DTOValidacaoMISIMatricula

#Region "Propriedades"

        ''' <summary>
        ''' Same pattern as in DTOValidacaoMISIIdentificacao: this field backs Valor_Inical and the
        ''' constructor sets it directly.
        ''' </summary>
        Private _Valor_Inicial As String

        Public Property Descricao_Erro() As String

        Public Property Tipo_Erro() As TipoErroValidacaoMatricula

        Public Property Valor_Inical() As String
            Get
                Return _Valor_Inicial
            End Get
            Set(ByVal value As String)
                _Valor_Inicial = value
            End Set
        End Property

        Public Property Valor_Final() As String

        Public Property NomeCampo_Tabela() As String

        ''' <summary>
        ''' False unless the constructor's validacaoopcional argument says otherwise.
        ''' </summary>
        Public Property opcional As Boolean

#End Region

#Region "Construtor"

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="DescricaoErro">Descrição Erro</param>
        ''' <param name="TipoErro">Tipo Erro</param>
        ''' <param name="ValorInicial">Valor Inicial</param>
        ''' <param name="ValorFinal">Valor Final</param>
        ''' <param name="NomeCampoTabela">Nome Campo Tabela</param>
        Public Sub New(
                ByVal DescricaoErro As String,
                ByVal TipoErro As TipoErroValidacaoMatricula,
                ByVal ValorInicial As String,
                ByVal ValorFinal As String,
                ByVal NomeCampoTabela As String,
                Optional validacaoopcional As Boolean = False)
            ' Unlike the identification error, this entry has no type identifier and no
            ' indeterminate value. The optional flag is its only addition to the common fields.
            Me.opcional = validacaoopcional
            _Descricao_Erro = DescricaoErro
            _Tipo_Erro = TipoErro
            _Valor_Inicial = ValorInicial
            _Valor_Final = ValorFinal
            _NomeCampo_Tabela = NomeCampoTabela
        End Sub
#End Region

    End Class


    Public Class DTOValidacaoMISIOutros

#Region "Propriedades"

        Public Property Tipo_Programa() As TipoProgramaValidacaoMISI

        ''' <summary>
        ''' PK_Turma and PK_Curso are String here, while DTOValidacaoMISIErrosAluno holds PK_Turma
        ''' as Integer. Values must be converted when moving between the two.
        ''' </summary>
        Public Property PK_Turma() As String

        Public Property Nome_Turma() As String

        Public Property PK_Curso() As String

        Public Property Nome_Curso() As String

        Public Property Descricao_Erro() As String

        Public Property Tipo_Erro() As TipoErroValidacaoOutros

        ''' <summary>
        ''' Starts as the constructor's CorrigiuErro argument and can change later through its
        ''' public setter.
        ''' </summary>
        Public Property Corrigiu_Erro() As Boolean

        Public Property Lista_DiscProfissional() As List(Of DTOEquivalenciaDisciplinasMISI)

#End Region

#Region "Construtor"

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="TipoPrograma">Tipo Programa</param>
        ''' <param name="PKTurma">PK da Turma</param>
        ''' <param name="NomeTurma">Nome da Turma</param>
        ''' <param name="PKCurso">PK do Curso</param>
        ''' <param name="NomeCurso">Nome do Curso</param>
        ''' <param name="DescricaoErro">Descrição Erro</param>
        ''' <param name="TipoErro">Tipo Erro</param>
        ''' <param name="CorrigiuErro">Corrigiu Erro</param>
        Public Sub New(
                ByVal TipoPrograma As TipoProgramaValidacaoMISI,
                ByVal PKTurma As String,
                ByVal NomeTurma As String,
                ByVal PKCurso As String,
                ByVal NomeCurso As String,
                ByVal DescricaoErro As String,
                ByVal TipoErro As TipoErroValidacaoOutros,
                ByVal CorrigiuErro As Boolean,
                ByVal ListaDiscProfissional As List(Of DTOEquivalenciaDisciplinasMISI))
            ' Every argument is stored as given. ListaDiscProfissional keeps the same list
            ' reference and stays Nothing if the caller passes Nothing.
            _Tipo_Programa = TipoPrograma
            _PK_Turma = PKTurma
            _Nome_Turma = NomeTurma
            _PK_Curso = PKCurso
            _Nome_Curso = NomeCurso
            _Descricao_Erro = DescricaoErro
            _Tipo_Erro = TipoErro
            _Corrigiu_Erro = CorrigiuErro
            _Lista_DiscProfissional = ListaDiscProfissional
        End Sub
#End Region

    End Class

End Namespace
