Imports System.Data.SqlClient
Imports SubSonic

''' <summary>
''' The building blocks of the update scripts: whether a table or a column exists, and creating a
''' curricular module, a subject or a whole course (its plan of subjects and their modules) when it
''' is not there yet.
''' </summary>
Partial Public Class Actualizacoes_Funcoes

    Private Shared Function Escalar(ByVal NomeProvider As String, ByVal Sql As String, ByVal ParamArray Parametros() As SqlParameter) As Object
        Using conn As New SqlConnection(DataService.GetInstance(NomeProvider).DefaultConnectionString), cmd As New SqlCommand(Sql, conn)
            cmd.Parameters.AddRange(Parametros)
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Shared Function VerificaExisteTabela(ByVal Tabela As String, ByVal NomeProvider As String) As Boolean
        Return Escalar(NomeProvider, "SELECT OBJECT_ID(@Tabela, 'U')", New SqlParameter("@Tabela", Tabela)) IsNot DBNull.Value
    End Function

    Public Shared Function VerificaExisteCampoTabela(ByVal Tabela As String, ByVal Campo As String, ByVal NomeProvider As String) As Boolean
        Return Escalar(NomeProvider, "SELECT COL_LENGTH(@Tabela, @Campo)", New SqlParameter("@Tabela", Tabela), New SqlParameter("@Campo", Campo)) IsNot DBNull.Value
    End Function

    ''' <summary>
    ''' Adds a curricular module with its internal code (C_ModuloCurricular.CodigoInterno) unless a
    ''' module with that code exists; Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno finds it.
    ''' </summary>
    Public Shared Sub CriaNovoModuloCurricular(ByVal Numero As Integer, ByVal Codigo As String, ByVal Designacao As String, ByVal CargaHoraria As Double, ByVal CodigoInterno As Integer)
        If Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(CodigoInterno) <> 0 Then Exit Sub
        Escalar("SubSonicProvider",
            "INSERT INTO C_ModuloCurricular (Numero, Codigo, Designacao, CargaHoraria, NaoEditavel, CodigoInterno, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "VALUES (@Numero, @Codigo, @Designacao, @Carga, 1, @Interno, NULL, GETDATE(), 'MIRETEC', GETDATE(), 'MIRETEC')",
            New SqlParameter("@Numero", Numero), New SqlParameter("@Codigo", Codigo & ""), New SqlParameter("@Designacao", Designacao & ""),
            New SqlParameter("@Carga", CargaHoraria), New SqlParameter("@Interno", CodigoInterno))
    End Sub

    ''' <summary>The subject of that name (its key), added with the abbreviation given when there is none.</summary>
    Public Shared Function CriaNovaDisciplina(ByVal Nome As String, ByVal Abreviatura As String) As Integer
        Dim id As Object = Escalar("SubSonicProvider", "SELECT MIN(PK_Disciplina) FROM C_Disciplina WHERE NomeExtenso = @Nome", New SqlParameter("@Nome", Nome & ""))
        If id IsNot DBNull.Value Then Return CInt(id)
        Return CInt(Escalar("SubSonicProvider",
            "INSERT INTO C_Disciplina (NomeExtenso, NomeReduzido, Sigla, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "VALUES (@Nome, @Abreviatura, @Abreviatura, 1, GETDATE(), 'MIRETEC', GETDATE(), 'MIRETEC'); SELECT CAST(SCOPE_IDENTITY() AS INT)",
            New SqlParameter("@Nome", Nome & ""), New SqlParameter("@Abreviatura", Abreviatura & "")))
    End Function

    ''' <summary>
    ''' The course of that name, initial year, length, system and level (its key), created when
    ''' there is none with its plan: each entry "subject#order#hours#option group#training
    ''' component" (an empty option group for none) goes into the course's matrix and yearly
    ''' distribution (InsereDisciplinaNoPlano), and the modules listed for
    ''' the subject in ModulosPorDisciplina (their keys) are attached to its matrix.
    ''' </summary>
    Public Shared Function CriaNovoCurso(ByVal NomeProvider As String, ByVal IDEscola As Integer, ByVal Nome As String, ByVal AnoInicial As Integer, ByVal Duracao As Integer,
                                         ByVal Sistema As Integer, ByVal Nivel As Integer, ByVal PlanoCurso As List(Of String), ByVal ModulosPorDisciplina As Dictionary(Of Integer, List(Of Integer))) As Integer
        Dim existente As Object = Escalar(NomeProvider,
            "SELECT MIN(PK_Curso) FROM C_Curso WHERE Nome = @Nome AND AnoInicial = @Ano AND Duracao = @Duracao AND FK_SistemaEnsino = @Sistema AND FK_NivelEnsino = @Nivel",
            New SqlParameter("@Nome", Nome & ""), New SqlParameter("@Ano", AnoInicial), New SqlParameter("@Duracao", Duracao),
            New SqlParameter("@Sistema", Sistema), New SqlParameter("@Nivel", Nivel))
        If existente IsNot DBNull.Value Then Return CInt(existente)

        Dim IDCurso As Integer = CInt(Escalar(NomeProvider,
            "INSERT INTO C_Curso (Nome, AnoInicial, Duracao, FK_SistemaEnsino, FK_NivelEnsino, FK_Escola, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
            "VALUES (@Nome, @Ano, @Duracao, @Sistema, @Nivel, @Escola, GETDATE(), 'MIRETEC', GETDATE(), 'MIRETEC'); SELECT CAST(SCOPE_IDENTITY() AS INT)",
            New SqlParameter("@Nome", Nome & ""), New SqlParameter("@Ano", AnoInicial), New SqlParameter("@Duracao", Duracao),
            New SqlParameter("@Sistema", Sistema), New SqlParameter("@Nivel", Nivel), New SqlParameter("@Escola", IDEscola)))

        For Each entrada As String In PlanoCurso
            Dim campos() As String = entrada.Split("#"c)
            Dim IDDisciplina As Integer = CInt(campos(0))
            Dim Ordem As Integer = CInt(campos(1))
            Dim Horas As Double = Val(campos(2))
            Dim Grupo As Integer = If(campos.Length > 3 AndAlso Trim(campos(3)) <> "", CInt(campos(3)), -1)
            Dim Componente As Integer = If(campos.Length > 4 AndAlso Trim(campos(4)) <> "", CInt(campos(4)), 0)
            ' ColocaDisciplinaNoCurso places subjects only in the three courses it lists, so a new course's rows are added here
            Dim IDMatriz As Integer = InsereDisciplinaNoPlano(NomeProvider, IDCurso, IDDisciplina, Ordem, Horas, Grupo, Componente, Duracao, IDEscola)
            Dim modulos As List(Of Integer) = Nothing
            If IDMatriz = 0 OrElse ModulosPorDisciplina Is Nothing OrElse Not ModulosPorDisciplina.TryGetValue(IDDisciplina, modulos) Then Continue For
            For Each IDModulo In modulos
                LigaModuloAoPlano(NomeProvider, IDMatriz, IDModulo)
            Next
        Next
        Return IDCurso
    End Function

End Class
