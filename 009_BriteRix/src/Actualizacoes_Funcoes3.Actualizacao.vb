Imports System.Data.SqlClient
Imports SubSonic

''' <summary>
''' Steps of the upgrade (DAL.ActualizacaoService.FazActualizacoes) written from their calls, names
''' and the comments beside them; their SQL takes its values as parameters.
''' </summary>
Partial Public Class Actualizacoes_Funcoes3

    ''' <summary>
    ''' In that matrix row the module IDModuloAntigo gives way to a new module (number, code,
    ''' designation, hours, internal code; created once by CriaNovoModuloCurricular): the matrix's
    ''' module link and the distributions of its offers point at the new one.
    ''' </summary>
    Public Shared Sub Corrige_Codigo_Nome_Modulo_CriaNovoModulo(ByVal NomeProvider As String, ByVal IDMatriz As Integer, ByVal IDModuloAntigo As Integer, ByVal Numero As Integer, ByVal Codigo As String, ByVal Designacao As String, ByVal CargaHoraria As Double, ByVal CodigoInterno As Integer)
        Actualizacoes_Funcoes.CriaNovoModuloCurricular(Numero, Codigo, Designacao, CargaHoraria, CodigoInterno)
        Dim IDModulo As Integer = Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(CodigoInterno)
        If IDModulo = 0 Then Exit Sub
        DadosActualizacao.Executa(NomeProvider,
            "UPDATE C_ModuloDisciplina SET FK_ModuloCurricular = @Novo WHERE FK_MatrizCurricular = @Matriz AND FK_ModuloCurricular = @Antigo; " &
            "UPDATE DM SET FK_ModuloCurricular = @Novo, Numero = @Numero FROM M_DistribuicaoModulo DM INNER JOIN M_OfertaCurricular O ON O.PK_OfertaCurricular = DM.FK_OfertaCurricular " &
            "INNER JOIN C_DistribuicaoCurricular D ON D.PK_DistribuicaoCurricular = O.FK_DistribuicaoCurricular WHERE D.FK_MatrizCurricular = @Matriz AND DM.FK_ModuloCurricular = @Antigo",
            "@Novo", IDModulo, "@Matriz", IDMatriz, "@Antigo", IDModuloAntigo, "@Numero", Numero)
    End Sub

    ''' <summary>Gives the module of that internal code (as CriaNovoModuloCurricular and RectificaCodigoOrdemModulo name it) its code.</summary>
    Public Shared Sub CorrigeCodigoDoModulo(ByVal NomeProvider As String, ByVal CodigoInterno As Integer, ByVal Codigo As String)
        DadosActualizacao.Executa(NomeProvider, "UPDATE C_ModuloCurricular SET Codigo = @Codigo WHERE CodigoInterno = @Interno", "@Codigo", Codigo, "@Interno", CodigoInterno)
    End Sub

    ''' <summary>The course's ministry code (C_Curso.Cod_ME), as CorrigeCodigoCursoMISI sets it.</summary>
    Public Shared Sub ActualizaCodME_TabelaCursos(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal CodME As Integer)
        CorrigeCodigoCursoMISI(NomeProvider, IDCurso, CodME)
    End Sub

    ''' <summary>
    ''' Fills the new dated timetable (H_HorarioDatas) from the weekly one: for each class
    ''' timetable (H_HorarioTurma, from Inicio to Termo), each of its cells (H_Horario: lesson
    ''' time, weekday as .NET's DayOfWeek, as HorariosService.CriaCelulasHorario reads it) and each
    ''' active subject of the cell (H_HorarioDisciplina: the class's offer shift of that matrix row,
    ''' its room), one row per date of that weekday.
    ''' </summary>
    Public Shared Sub CopiaHorariosParaNovaTabela(ByVal NomeProvider As String)
        Dim sql As String = "SELECT HT.FK_Turma, HT.Inicio, HT.Termo, H.FK_Tempo, H.DiaSemana, ISNULL(HD.FK_Sala, 0) AS FK_Sala, " &
            "ISNULL((SELECT MIN(OT.PK_OfertaTurno) FROM M_OfertaTurno OT INNER JOIN M_OfertaCurricular O ON O.PK_OfertaCurricular = OT.FK_OfertaCurricular WHERE O.FK_Turma = HT.FK_Turma AND O.FK_MatrizCurricular = HD.FK_MatrizCurricular), 0) AS FK_OfertaTurno " &
            "FROM H_HorarioTurma HT INNER JOIN H_Horario H ON H.FK_HorarioTurma = HT.PK_HorarioTurma INNER JOIN H_HorarioDisciplina HD ON HD.FK_Horario = H.PK_Horario " &
            "WHERE ISNULL(HD.Activa, 1) = 1 AND HT.Inicio IS NOT NULL AND HT.Termo IS NOT NULL AND H.DiaSemana IS NOT NULL"
        Dim celulas As DataTable = Actualizacoes_Funcoes.GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql).Tables(0)
        If celulas.Rows.Count = 0 Then Exit Sub
        Using conn As New SqlConnection(DataService.GetInstance(NomeProvider).DefaultConnectionString)
            conn.Open()
            For Each c As DataRow In celulas.Rows
                Dim dia As Date = CDate(c("Inicio")).Date
                While dia <= CDate(c("Termo")).Date
                    If CInt(dia.DayOfWeek) = CInt(c("DiaSemana")) Then
                        Using cmd As New SqlCommand("INSERT INTO H_HorarioDatas (Data, TempoLectivo, FK_OfertaTurno, FK_Sala, FK_Turma, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) " &
                                                    "VALUES (@Data, @Tempo, @Turno, @Sala, @Turma, GETDATE(), 'INOVAR', GETDATE(), 'INOVAR')", conn)
                            cmd.Parameters.AddWithValue("@Data", dia)
                            cmd.Parameters.AddWithValue("@Tempo", If(IsDBNull(c("FK_Tempo")), 0, CInt(c("FK_Tempo"))))
                            cmd.Parameters.AddWithValue("@Turno", CInt(c("FK_OfertaTurno")))
                            cmd.Parameters.AddWithValue("@Sala", CInt(c("FK_Sala")))
                            cmd.Parameters.AddWithValue("@Turma", If(IsDBNull(c("FK_Turma")), 0, CInt(c("FK_Turma"))))
                            cmd.ExecuteNonQuery()
                        End Using
                    End If
                    dia = dia.AddDays(1)
                End While
            Next
        End Using
    End Sub

    ' The course scripts: their courses come from Cursos.csv (Actualizacoes_Funcoes.CriaCursoDoFicheiro).
    Public Shared Sub CriaNovoCursoTecnicoMuseologiaGestaoPatrimonio(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoMuseologiaGestaoPatrimonio")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoJoalhariaCravador(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoJoalhariaCravador")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoInstEletricas_BelteRa(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoInstEletricas_BelteRa")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoEletronicaAutomaComputadores_BelteRa(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoEletronicaAutomaComputadores_BelteRa")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoDesignGrafico_Zaltarix(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoDesignGrafico_Zaltarix")
    End Sub
    Public Shared Sub CriaNovoCursoTecnicoDesenhoCalcadoMarroquinaria(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoDesenhoCalcadoMarroquinaria")
    End Sub
    Public Shared Sub CriaNovoCursoInterpreteDancaContemporanea_DrataZa(ByVal NomeProvider As String)
        Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoInterpreteDancaContemporanea_DrataZa")
    End Sub

    ''' <summary>The course script of Construção Civil - Desenho de Construção Civil; a failure is logged in the web version, shown otherwise (as CorrigeTextoModulo).</summary>
    Public Shared Sub CriaNovoCursoTecnicoConstrucaoCivilDesenhoConstrucaoCivil(ByVal NomeProvider As String, ByVal VersaoWeb As Boolean)
        Try
            Actualizacoes_Funcoes.CriaCursoDoFicheiro(NomeProvider, "CriaNovoCursoTecnicoConstrucaoCivilDesenhoConstrucaoCivil")
        Catch ex As Exception
            If VersaoWeb Then
                DAL.ActualizacaoService.EscreveLogErro("Cria Novo Curso Técnico de Construção Civil - Desenho de Construção Civil", ex.Message)
            Else
                MsgBox(ex.Message)
            End If
        End Try
    End Sub

End Class
