Namespace DALDTOs
''' <remarks>A DTO não deve KNOW a existência do HAS, se não devia estar propriedades não aplicáveis.
''' <para>Outro problema é que o Detalhe tem informação sobre o Zest, e é usado no Relatório individual, o que pode estar errado.</para>
''' </remarks>
Public Class dtoDificuldades

    Public Property idDificuldade As Integer
    Public Property descricaoDificuldade As String
    ''' <summary>
    ''' Neither constructor sets this, so it stays Nothing until assigned.
    ''' </summary>
    Public Property nomeDisciplina As String
    Public Property nomeTipoDificuldade As String
    Public Property idTipoDificuldade As Integer
    ''' <summary>
    ''' Neither constructor sets this, so it stays 0 until assigned.
    ''' </summary>
    Public Property idAluno As Integer

    ''' <summary>  
    ''' Referência à Matriz do Curso em que o Aluno está inscrito no Ano Letivo actual.
    ''' </summary>
    Public Property idMatriz As Integer

    ''' <summary>  
    ''' Referência ao registo "Aluno Em Apoio", apenas caso o aluno tenha Inscrição em Turma de Apoio.
    ''' </summary>
    Public Property idFichaApoio As Integer


    ''' <summary>
    ''' Inscrição para o Apoio
    ''' Assume Not <c>Nothing</c>, ou seja, apenas a Turmas que estejam inscritos em Turmas de Apoio.
    ''' </summary>
    ''' <returns>Pode ser <c>Nothing</c></returns>
    ''' <remarks>Não está no Construtor.</remarks>
    Public Property comunicadoEm As Date?

    ''' <summary>
    ''' Apoio Concluído
    ''' </summary>
    ''' <remarks>Não está no Construtor.</remarks>
    Public Property encerradoEm As Date?

    ''' <summary>
    ''' Acumular as notas na hora de encerrar.
    ''' </summary>
    ''' <remarks>Não está no Construtor.</remarks>
    Public Property Obs As String

    ''' <summary>
    ''' Recurso para verificar se o aluno fez inscrição para a Disciplina até a DataInscricao ficar preenchida - Obrigatoriamente sempre inscrito
    ''' </summary>
    ''' <remarks>Necessário para filtro de inscritos e não inscritos e validações</remarks>
    Public ReadOnly Property alunoInscrito As Boolean
        Get
            ' Enrolment is derived only from comunicadoEm and no separate flag is stored. Setting
            ' comunicadoEm to Nothing un-enrols the student.
            Return comunicadoEm.HasValue
        End Get
    End Property

    ''' <summary>
    ''' Recurso para verificar se o aluno fez inscrição para a Disciplina but não está ainda concluído
    ''' </summary>
    ''' <remarks>Necessário para validações de quem pode ficar inscrito em outras turmas.</remarks>
    Public ReadOnly Property apoioADecorrer As Boolean
        Get
            ' Example: comunicadoEm set and encerradoEm Nothing gives True. Both set gives False.
            ' Only encerradoEm set gives False, because alunoInscrito is False.
            Return alunoInscrito AndAlso Not encerradoEm.HasValue
        End Get
    End Property

    ''' <summary>
    ''' Error=True makes every call a compile error. The two Boolean arguments are dropped because
    ''' both states are derived from the dates. This overload takes encerradoEm before comunicadoEm.
    ''' </summary>
    <Obsolete("Usar o constructor sem alunoInscrito e alunoEmApoio. Atenção que a ordem das datas foi alterado.", True)>
    Public Sub New(idDificuldade As Integer, descricaoDificuldade As String, idTipoDificuldade As Integer, nomeTipoDificuldade As String, idMatriz As Integer, alunoInscrito As Boolean, idFichaApoio As Integer, alunoEmApoio As Boolean, encerradoEm As Date?, comunicadoEm As Date?, obs As String)
        ' The two dates are passed in reverse order to match the newer signature, where
        ' comunicadoEm comes first.
        Me.New(idDificuldade, descricaoDificuldade, idTipoDificuldade, nomeTipoDificuldade, idMatriz, idFichaApoio, comunicadoEm, encerradoEm, obs)

    End Sub

    ''' <summary>
    ''' comunicadoEm comes before encerradoEm. Both are Date?, so swapping them compiles and inverts
    ''' alunoInscrito and apoioADecorrer.
    ''' </summary>
    Public Sub New(idDificuldade As Integer, descricaoDificuldade As String, idTipoDificuldade As Integer, nomeTipoDificuldade As String, idMatriz As Integer, idFichaApoio As Integer, comunicadoEm As Date?, encerradoEm As Date?, obs As String)
        Me.idDificuldade = idDificuldade
        Me.descricaoDificuldade = descricaoDificuldade
        Me.idTipoDificuldade = idTipoDificuldade
        Me.nomeTipoDificuldade = nomeTipoDificuldade
        Me.idFichaApoio = idFichaApoio
        Me.idMatriz = idMatriz
        Me.comunicadoEm = If(comunicadoEm.HasValue AndAlso comunicadoEm.Value <> Nothing, comunicadoEm, Nothing)
        Me.encerradoEm = If(encerradoEm.HasValue AndAlso encerradoEm.Value <> Nothing, encerradoEm, Nothing)
        Me.Obs = obs
    End Sub

End Class

''' <summary>
''' Dificuldades relacionadas às Matrizes dos Cursos
''' </summary>
''' <remarks>Esta DTO não deve ter um idFichaApoio, pois o Zest pode estar a reportar dificuldade de um aluno que não realiza apoio na Instituição em que está.</remarks>
Public Class DtoDificuldadesCursos
    Private _idDificuldade As Integer
    ''' <summary>
    ''' Dificuldades relacionadas com uma matriz, ou seja, com um Curso.
    ''' </summary>
    ''' <remarks>Usada no Relatório por aluno para escolher dificuldades relacionadas com a Disciplina na Matriz do Aluno.</remarks>
    Public Property idCategoria As Integer
    Public Property idDificuldade As Integer
        Get
            Return _idDificuldade
        End Get
        Set(value As Integer)
            _idDificuldade = value
        End Set
    End Property

    Private _descricaoDificuldade As String

    Public Property descricaoDificuldade() As String
        Get
            Return _descricaoDificuldade
        End Get
        Set(value As String)
            _descricaoDificuldade = value
        End Set
    End Property


    ''' <summary>
    ''' Assigning _idCategoria writes the implicit backing field of the idCategoria auto-property,
    ''' which is the same as setting idCategoria.
    ''' </summary>
    Public Sub New(idDificuldade As Integer, descricaoDificuldade As String, idCategoria As Integer)
        _idDificuldade = idDificuldade
        _descricaoDificuldade = descricaoDificuldade
        _idCategoria = idCategoria
    End Sub

End Class


''' <summary>
''' Detalhe de uma Dificuldade num Relatório por Aluno
''' </summary>
''' <remarks>Esta DTO não devia ter idFichaApoio, IDCategoriaDificuldade, descricaoCategoriaDificuldade, pois está a conhecer os dados na BD.
''' <para>BEWARE: Não quer dizer que o IDs estejam nulos, no Zest, se houver um histórico pode ter uma "UnidadeOrganicaFrequentada" NULL, ou seja, quando faz o detalhe por instituição pode verificar que não se conhece a ela mesma! Tb vi o contrário, o Detalhe não é apenas para Instituições Apoiadas! Portanto todos estes dados de Ficha de Apoio são Nullable!</para>
''' </remarks>
Public Class dtoDificuldadesRelatorio

    ''' <summary>
    ''' PK da DificuldadeRelatorio
    ''' </summary>
    ''' <returns>Chave da tabela DificuldadesRelatorios</returns>
    Public Property idDificuldadeRelatorio As Integer
    ''' <summary>
    ''' ID da Dificualdade
    ''' </summary>
    ''' <returns>Chave da tabela Dificuldades</returns>
    Public Property idDificuldade As Integer
    ''' <summary>
    ''' Nome da Dificualdade
    ''' </summary>
    Public Property nomeDificuldade As String
    Public Property texto As String

    ''' <summary>
    ''' Descrição da Categoria de Dificuldade
    ''' </summary>
    ''' <returns>Campo Descrição da tabela DificuldadesCategorias</returns>
    Public Property descricaoCategoriaDificuldade As String

    ''' <summary>
    ''' ID da Ficha do Aluno que tem Inscrições em Turmas de Apoio.
    ''' </summary>
    ''' <returns>Chave da tabela FichasApoio</returns>
    ''' <remarks>No Zest pode conhecê-la na Organização Frequentada, ou seja, num Relatório de Aluno.</remarks>
    Public Property idFichaApoio As Integer

    ''' <summary>
    ''' ID da Categoria Dificuldade
    ''' </summary>
    ''' <returns>Chave da tabela Dificuldades</returns>
    Public Property idCategoriaDificuldade As Integer

    ''' <summary>
    ''' Parameter order differs from property order, and categoriaDificuldade fills
    ''' descricaoCategoriaDificuldade. Four Integer ids sit at different positions, so any swap
    ''' among them compiles silently.
    ''' </summary>
    Public Sub New(idDificuldade As Integer, nomeDificuldade As String, idFichaApoio As Integer, texto As String, idDificuldadeRelatorio As Integer, idCategoriaDificuldade As Integer, categoriaDificuldade As String)
        Me.idDificuldade = idDificuldade
        Me.nomeDificuldade = nomeDificuldade
        Me.texto = texto
        Me.idDificuldadeRelatorio = idDificuldadeRelatorio
        Me.descricaoCategoriaDificuldade = categoriaDificuldade
        Me.idFichaApoio = idFichaApoio
        Me.idCategoriaDificuldade = idCategoriaDificuldade
    End Sub
End Class
End Namespace
