' Builds the level and year choices for filtering teachers in a school year, and turns a chosen
' choice back into a list of teacher ids. GetAnosComNivelEmUso lists the years that have classes
' in that school year. When the Profi, Recorrente or EFA subsystems are present, it adds entries
' with fixed ids. GetListaDocentesNoNivel takes an entry's IdNivel and IdAno and picks a query by
' level: 999, 46 and 47 go to their own sources and every other level goes to BD.EB. The fixed ids
' 101 to 106 and 999 link the two methods, so they must be changed together.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataTables
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared.BdItem
Imports BD = MilaLia.Core.Shared.BdItem
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT

Namespace EnsinoBasico
Public Class FiltrarDocenteService
    ''' <summary>
    ''' One selectable option: a level and a year, each with display text and an id. For the Profi,
    ''' Recorrente and EFA entries the ids are fixed values that GetListaDocentesNoNivel recognises.
    ''' </summary>
    Public Class NivelAno
        Public Property Nivel As String
        Public Property IdNivel As Integer
        Public Property Ano As String
        Public Property IdAno As Integer
    End Class
    Public Shared Function GetAnosComNivelEmUso(ByVal anoLetivo As Integer) As List(Of NivelAno)
        Dim lista = New List(Of NivelAno)
        ' Only years used by at least one class of the given school year are listed. The level id
        ' and display names for each year come from NomeAnoEscolar.
        Dim idsAno = DataTables.Distinct(Q(BD.EB, $"select distinct {Turma.Columns.Fk_Ano} from {Tables.Turma} where {Turma.Columns.AnoLectivo} = @anoLetivo ", Parameter("anoLetivo", anoLetivo)), Turma.Columns.Fk_Ano)
        For Each uneIdAno In idsAno

            Dim uneAno = New NomeAnoEscolar(uneIdAno)
            lista.Add(New NivelAno() With {
                      .IdNivel = uneAno.Fk_NivelEnsino,
                      .Nivel = uneAno.NomeExtensoParaTurma,
                      .IdAno = uneIdAno,
                      .Ano = uneAno.NomeAbreviadoParaTurma
                      })
        Next
        If SubSistema.TemProfissional(False) Then
            Dim idsAnoProfi = DataTables.Distinct(Q(BD.Profi, "select distinct FK_Ano from M_Turma where AnoLectivo = @anoLetivo ", Parameter("anoLetivo", anoLetivo)), "FK_Ano")
            ' Year ids 14, 15 and 16 found in Profi classes are published as 101, 102 and 103.
            ' GetListaDocentesNoNivel maps them back before filtering.
            If idsAnoProfi.Contains(14) Then lista.Add(New NivelAno() With {.IdNivel = 46, .Nivel = "Ensino Profissional", .IdAno = 101, .Ano = "1(10)"})
            If idsAnoProfi.Contains(15) Then lista.Add(New NivelAno() With {.IdNivel = 46, .Nivel = "Ensino Profissional", .IdAno = 102, .Ano = "2(11)"})
            If idsAnoProfi.Contains(16) Then lista.Add(New NivelAno() With {.IdNivel = 46, .Nivel = "Ensino Profissional", .IdAno = 103, .Ano = "3(12)"})
        End If

        If SubSistema.TemRecorrente() Then
            Dim idsAnoRecorrente = DataTables.Distinct(Q(BD.Recorrente, "select distinct FK_Ano from M_Turma where AnoLectivo = @anoLetivo ", Parameter("anoLetivo", anoLetivo)), "FK_Ano")
            ' Recorrente uses the same source year ids, published as 104 to 106, so its entries
            ' stay apart from the Profi ones.
            If idsAnoRecorrente.Contains(14) Then lista.Add(New NivelAno() With {.IdNivel = 47, .Nivel = "Ensino Recorrente", .IdAno = 104, .Ano = "10º"})
            If idsAnoRecorrente.Contains(15) Then lista.Add(New NivelAno() With {.IdNivel = 47, .Nivel = "Ensino Recorrente", .IdAno = 105, .Ano = "11º"})
            If idsAnoRecorrente.Contains(16) Then lista.Add(New NivelAno() With {.IdNivel = 47, .Nivel = "Ensino Recorrente", .IdAno = 106, .Ano = "12º"})
        End If

        ' EFA is added whenever the subsystem exists, without checking for classes in the year,
        ' and uses 999 as both its level and year id.
        If SubSistema.TemEfa Then
            lista.Add(New NivelAno() With {.IdNivel = 999, .Nivel = "EFA", .IdAno = 999, .Ano = "EFA"})
        End If

        Return lista
    End Function

    ''' <summary>
    ''' Returns the distinct teacher ids for a level and an optional year, where an idAno of 0 or
    ''' less means every year of the level. Most branches use only the Year of dataInicioAnoLetivo,
    ''' but EFA uses the full date.
    ''' </summary>
    Public Shared Function GetListaDocentesNoNivel(ByVal idNivel As Integer, _
                                            ByVal idAno As Integer, _
                                            ByVal dataInicioAnoLetivo As Date) As List(Of Integer)
        Dim query As String
        ' The EFA branch ignores idAno. It takes teachers from module and UFCD assignments of any
        ' class whose Fim is after the school-year start, and the UNION removes ids found in both.
        If idNivel = 999 Then
            query = "select distinct Fk_Professor from M_Turma join M_ModuloTurma on Pk_Turma = Fk_Turma " & _
                    "join M_ProfessorModulo on Pk_ModuloTurma = Fk_ModuloTurma where M_Turma.Fim > @dataInicioAnoLetivo " & _
                    "union " & _
                    "select distinct Fk_Professor from M_Turma join M_ModuloUfcdTurma on Pk_Turma = Fk_Turma " & _
                    "join M_ProfessorUfcd on Pk_ModuloUfcdTurma = Fk_ModuloUfcdTurma where M_Turma.Fim > @dataInicioAnoLetivo "
            Return Distinct(Q(BD.Efa, query, Parameter("dataInicioAnoLetivo", dataInicioAnoLetivo.Date)), "Fk_Professor")
        ElseIf idNivel = 46 Then
            query = "Select Fk_Professor " & _
                    "from M_Turma " & _
                    "join M_OfertaCurricular on PK_Turma = FK_Turma " & _
                    "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " & _
                    "join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno " & _
                    "where AnoLectivo = @dataInicioAnoLetivoYear "

            ' Reverses the 101 to 103 mapping, so idAno 102 filters FK_Ano = 15. Any other
            ' positive idAno leaves 0 in the filter.
            If idAno > 0 Then
                Dim idAnoProfi = 0
                If idAno = 101 Then idAnoProfi = 14
                If idAno = 102 Then idAnoProfi = 15
                If idAno = 103 Then idAnoProfi = 16
                query += " and FK_Ano = " & idAnoProfi
            End If

            Return Distinct(Q(Profi, query, Parameter("dataInicioAnoLetivoYear", dataInicioAnoLetivo.Year)), "Fk_Professor")
        ElseIf idNivel = 47 Then
            query = "Select Fk_Professor " & _
                    "from M_Turma " & _
                    "join M_OfertaCurricular on PK_Turma = FK_Turma " & _
                    "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " & _
                    "join M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno " & _
                    "where AnoLectivo = @dataInicioAnoLetivoYear "

            If idAno > 0 Then
                Dim idAnoRecorrente = 0
                If idAno = 104 Then idAnoRecorrente = 14
                If idAno = 105 Then idAnoRecorrente = 15
                If idAno = 106 Then idAnoRecorrente = 16
                query += " and FK_Ano = " & idAnoRecorrente
            End If

            Return Distinct(Q(Recorrente, query, Parameter("dataInicioAnoLetivoYear", dataInicioAnoLetivo.Year)), "Fk_Professor")
        Else
            ' Every other level is filtered by the course's fk_nivelensino. idAno is used
            ' unchanged because these ids came straight from the Turma query.
            query = "Select Fk_Professor " & _
                    "from M_Turma " & _
                    "join M_OfertaCurricular on PK_Turma = FK_Turma " & _
                    "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular " & _
                    "join M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno " & _
                    "join c_matrizcurricular on fk_matrizcurricular = pk_matrizcurricular " & _
                    "join c_curso on fk_curso = pk_curso " & _
                    "where AnoLectivo = @dataInicioAnoLetivoYear " & _
                    "and fk_nivelensino = @idNivel "

            If idAno > 0 Then
                query += " and FK_Ano = " & idAno
            End If

            ' Distinct collapses repeated teacher ids, since a teacher can appear on several
            ' offers or shifts.
            Return Distinct(Q(BD.EB, query, Parameter("dataInicioAnoLetivoYear", dataInicioAnoLetivo.Year), Parameter("idNivel", idNivel)), "Fk_Professor")
        End If

    End Function
End Class
End Namespace
