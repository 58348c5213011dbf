' The ministry's (MISI) lists that the upgrade puts in its tables. The lists themselves are not in
' the code: each is read from its data file (DAL/Dados, see DadosActualizacao), holding the rows the
' code shows (Actualizacoes_MISI's inserts), and a row goes in only when its code is missing.

''' <summary>The private schools of D_EscolasPrivadoMISI (Codigo, Designacao, DRE), from EscolasPrivadoMISI.csv.</summary>
Public Class Actualizacoes_Scripts_EscolasPrivadas
    Public Shared Sub ColocaEscolasPrivadasNaTabela(ByVal NomeProvider As String)
        DadosActualizacao.Insere(NomeProvider, "D_EscolasPrivadoMISI", DadosActualizacao.Le("EscolasPrivadoMISI.csv").Rows.Cast(Of DataRow)(), "Codigo")
    End Sub
End Class

''' <summary>The CEF, EFA and professional courses of D_CursosCEF_EFA_Prof_MEMISI (CodigoMISI, Descricao), from CursosCEF_EFA_Prof_MEMISI.csv.</summary>
Public Class Actualizacoes_Scripts_CursosCEFEFAPROF
    Public Shared Sub CriaCursos_CEF_EFA_PROF(ByVal NomeProvider As String)
        DadosActualizacao.Insere(NomeProvider, "D_CursosCEF_EFA_Prof_MEMISI", DadosActualizacao.Le("CursosCEF_EFA_Prof_MEMISI.csv").Rows.Cast(Of DataRow)(), "CodigoMISI")
    End Sub
End Class

''' <summary>Adds to D_CursosCEF_EFA_Prof_MEMISI the courses of the list that it lacks.</summary>
Public Class Actualizacoes_Scripts_VerificaNovosCursosCEFEFAPROF
    Public Shared Sub VerificaExistemNovosCursosCEF_EFA_PROF(ByVal NomeProvider As String)
        Actualizacoes_Scripts_CursosCEFEFAPROF.CriaCursos_CEF_EFA_PROF(NomeProvider)
    End Sub
End Class

''' <summary>The subjects of D_DisciplinasMISI (the columns of its CREATE TABLE), from DisciplinasMISI.csv.</summary>
Public Class Actualizacoes_Scripts_Disciplinas
    Public Shared Sub ColocaDisciplinasNaTabela(ByVal NomeProvider As String)
        DadosActualizacao.Insere(NomeProvider, "D_DisciplinasMISI", DadosActualizacao.Le("DisciplinasMISI.csv").Rows.Cast(Of DataRow)(), "CodDisc")
    End Sub
End Class
