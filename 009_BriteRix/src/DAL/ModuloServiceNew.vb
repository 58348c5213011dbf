Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' The vocational modules' grade sheets waiting for authorisation: one row per class and module distribution in
    ''' the NotaModuloPorAutorizar table of the vocational database, created when missing (no DAL record
    ''' holds them), with whether it was authorised.
    ''' </summary>
    Public Class ModuloServiceNew

        Private Shared ReadOnly Property Cnn As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        Private Const CriaTabela As String =
            "IF OBJECT_ID(N'dbo.NotaModuloPorAutorizar', N'U') IS NULL " &
            "CREATE TABLE dbo.NotaModuloPorAutorizar (Pk_NotaModuloPorAutorizar INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Fk_Turma INT NOT NULL, " &
            "Fk_DistribuicaoModulo INT NOT NULL, Autorizada BIT NOT NULL DEFAULT 0, CreatedBy NVARCHAR(50) NULL, CreatedOn DATETIME NULL)"

        ''' <summary>
        ''' The class's modules with grades to authorise (SoPorAutorizar: only those not yet authorised; else every
        ''' one recorded), by subject: key "idDisciplina##subject name", entries "idDistribuicaoModulo##idModulo##module"
        ''' (the module's code with OrdemNaturalModulos, else its order), in subject and module order.
        ''' </summary>
        Public Function GetListaDisciplinasModulosParaAutorizar(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal SoPorAutorizar As Boolean, ByVal OrdemNaturalModulos As Boolean) As Dictionary(Of String, List(Of String))
            ' IDEscola is taken and unused: the class alone picks the rows.
            MilaLia.Core.SQL.X(Cnn, CriaTabela)
            Dim sql = "SELECT C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_DistribuicaoModulo.PK_DistribuicaoModulo, C_ModuloCurricular.PK_ModuloCurricular, " &
                      "C_ModuloCurricular.Codigo, M_DistribuicaoModulo.Ordem FROM dbo.NotaModuloPorAutorizar n " &
                      "INNER JOIN M_DistribuicaoModulo ON n.Fk_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                      "INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular " &
                      "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                      "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                      "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                      "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                      "WHERE n.Fk_Turma = @Turma" & If(SoPorAutorizar, " AND n.Autorizada = 0", "") &
                      " ORDER BY M_OfertaCurricular.Ordem, C_Disciplina.NomeExtenso, M_DistribuicaoModulo.Ordem"
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn, sql, MilaLia.Core.SQL.Parameter("@Turma", IDTurma))
            Dim res As New Dictionary(Of String, List(Of String))
            For Each r As DataRow In dt.Rows
                Dim chave = r.Try("PK_Disciplina", 0) & "##" & r.Try(Of String)("NomeExtenso", "")
                If Not res.ContainsKey(chave) Then res(chave) = New List(Of String)
                Dim modulo = If(OrdemNaturalModulos, r.Try(Of String)("Codigo", ""), r.Try("Ordem", 0).ToString())
                res(chave).Add(r.Try("PK_DistribuicaoModulo", 0) & "##" & r.Try("PK_ModuloCurricular", 0) & "##" & modulo)
            Next
            Return res
        End Function

    End Class
End Namespace
