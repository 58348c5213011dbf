' Builds per-student attendance and absence figures for one adult-education class and turns them
' into report tables. Generate loads the class, its disciplines, school modules, UFCDs,
' enrolments, summaries and absences once. For each student it uses CalculaNumeros to get presence
' hours, absence hours, absence tempos and absence percentage per module and per discipline, and
' stores them as an Aluno, Disciplina and Modulo tree in lAlunos. ReportTable15 and ReportTable16
' only read lAlunos and flatten it into string DataTables, so Generate must run first.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.EFAOrmModel
Imports MilaLia.Core.Extensions
Imports MilaLia.Core


Namespace EducacaoFormacaoAdultos
''' <summary>
''' Generate fills the header properties, lDisciplinas and lAlunos; the two ReportTable methods read
''' lAlunos and change nothing.
''' </summary>
Public Class EFA015e16


#Region "Listas/Collections"

    ''' <summary>
    ''' Result of one CalculaNumeros call: presence and absence in hours, absence converted to
    ''' tempos, and absence as a percentage of the hour load passed in.
    ''' </summary>
    Public Class Horas
        Public Property Presenca As Double
        Public Property Tempos As Double
        Public Property Ausencia As Double
        Public Property Percentagem As Double
    End Class

    ''' <summary>
    ''' One student in the report: process number, name, and the discipline results in the order
    ''' Generate walked lDisciplinas, with the technological training entry added after them when it
    ''' is built.
    ''' </summary>
    Public Class Aluno
        Public Sub New(numero As String, nome As String, disciplinas As List(Of Disciplina))
            Me.numero = numero
            Me.nome = nome
            Me.disciplinas = disciplinas
        End Sub

        Public Property numero As String
        Public Property nome As String
        Public Property disciplinas As List(Of Disciplina)
    End Class

    ''' <summary>
    ''' Totals for one discipline or for the technological training group, plus its modules;
    ''' numeroDeHorasDaDisciplina holds the hour load summed over the student's enrolled modules,
    ''' the same value used as the percentage base.
    ''' </summary>
    Public Class Disciplina
        Public Sub New(nome As String, modulos As List(Of Modulo), horasPresenca As Double, horasAusencia As Double, temposAusencia As Integer, percentagemAusencia As Double, numHoras As Double)
            Me.nome = nome
            Me.modulos = modulos
            Me.horasPresenca = horasPresenca
            Me.horasAusencia = horasAusencia
            Me.temposAusencia = temposAusencia
            Me.percentagemAusencia = percentagemAusencia
            Me.numeroDeHorasDaDisciplina = numHoras

        End Sub

#Region "Propriedades"

        Public Property nome As String
        Public Property modulos As List(Of Modulo)
        Public Property horasPresenca As Double
        Public Property horasAusencia As Double
        Public Property temposAusencia As Integer
        Public Property percentagemAusencia As Double
        Public Property numeroDeHorasDaDisciplina As Double

#End Region


    End Class

    ''' <summary>
    ''' Totals for one school module or UFCD; ReportTable16 matches codigo against the module list
    ''' it is given.
    ''' </summary>
    Public Class Modulo
        Public Sub New(codigo As String, nome As String, horasPresenca As Double, horasAusencia As Double, temposAusencia As Integer, percentagemAusencia As Double)
            Me.codigo = codigo
            Me.nome = nome
            Me.horasPresenca = horasPresenca
            Me.horasAusencia = horasAusencia
            Me.temposAusencia = temposAusencia
            Me.percentagemAusencia = percentagemAusencia
        End Sub

#Region "Propriedades"

        Public Property codigo As String
        Public Property nome As String
        Public Property horasPresenca As Double
        Public Property horasAusencia As Double
        Public Property temposAusencia As Integer
        Public Property percentagemAusencia As Double


#End Region

    End Class

#End Region

#Region "Propriedades"
    Public Property curso As String

    Public Property nomeTurma As String
    Public Property sInicio As String
    Public Property sTermo As String

    Public Property anos As String
    ''' <summary>
    ''' Disciplines of the class; during the student loop Generate may append a placeholder with
    ''' Pk_Disciplina -1 and Abreviatura (FT), which the discipline loop then skips.
    ''' </summary>
    Public Property lDisciplinas As List(Of GalmelioDal.DALEducacaoFormacaoAdultos.Disciplina)
    ''' <summary>
    ''' Generate only appends here and never clears the list, so a second call on the same instance
    ''' adds every student again.
    ''' </summary>
    Public Property lAlunos As List(Of Aluno) = New List(Of Aluno)
#End Region

    ''' <summary>
    ''' inicio and termo bound, by date only, which summaries are loaded; minutosPorTempo is the
    ''' length of one tempo used to turn absence hours into tempos.
    ''' </summary>
    Public Sub Generate(idTurma As Integer, inicio As DateTime, termo As DateTime, minutosPorTempo As Integer, excluirFaltasRecup As Boolean)
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()
        Dim t As Turma

#Region "Dados para Cabeçalho do Relatório"

        t = GalmelioDal.DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)

        Me.curso = t.Designacao
        Me.nomeTurma = t.Designacao
        Me.sInicio = t.Inicio.To_ddmmyyyy_ZeroPadded
        Me.sTermo = t.Fim.To_ddmmyyyy_ZeroPadded

        ' Start year and end year of the class joined by a slash.
        Me.anos = t.Inicio.Year & "/" & t.Fim.Year

        ' All school modules are loaded once; later lookups by discipline and by Pk_Modulo search
        ' this list in memory.
        Dim lModulos = New GalmelioDal.DALEducacaoFormacaoAdultos.ModuloCollection().Load().GetList

        Dim lAreas = GalmelioDal.DataAcessFactorys.EFAFactory.GetAreasDaTurma(idTurma)
        Dim listaIdsDisciplinas = lAreas.Select(Function(x) x.Item3).ToList()

        ' The IN query runs only with at least one id; with none, lDisciplinas is an empty list
        ' and students get no school disciplines.
        If listaIdsDisciplinas.Any Then
            Me.lDisciplinas = (New GalmelioDal.DALEducacaoFormacaoAdultos.DisciplinaCollection().Where(GalmelioDal.DALEducacaoFormacaoAdultos.Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, listaIdsDisciplinas).Load()).GetList()
        Else
            Me.lDisciplinas = New List(Of GalmelioDal.DALEducacaoFormacaoAdultos.Disciplina)
        End If

        ' Class modules: each pairs a school module id with a UFCD id, and its Id is what
        ' summaries reference through IdModulo.
        Dim lMods = GalmelioDal.DataAcessFactorys.EFAFactory.GetModulosTurmaByIdTurma(idTurma)

        Dim lIdsUFCD As List(Of Integer) = (From lm In lMods Select lm.IdModuloUFCD).Distinct.ToList
        Dim lIdsModEscolares As List(Of Integer) = (From lm In lMods Select lm.IdModuloEscolar).Distinct.ToList

        Dim lUFCDs = (New GalmelioDal.DALMISI.Cursos_UfcdCollection().Where(GalmelioDal.DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd, SubSonic.Comparison.In, lIdsUFCD)).Load().GetList()

#End Region

        Dim lMatriculas As List(Of Matricula)

        lMatriculas = GalmelioDal.DataAcessFactorys.EFAFactory.GetMatriculasTurma(idTurma)

        ' Identity records for all distinct enrolled students come from one query and are matched
        ' to each enrolment by IdAluno inside the loop.
        Dim lAlunosBlc = (New GalmelioDal.DALIDENT.IdentAlunoCollection().Where(GalmelioDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, (From lm In lMatriculas Select lm.IdAluno).Distinct)).Load().GetList

        Dim lUModulosIds As List(Of Integer) = (From us In lMods Select us.Id).ToList

        lUModulosIds.Add(-1)

        Dim lIdsDisciplinas As List(Of Integer) = (From d In lDisciplinas Select d.Pk_Disciplina).Distinct.ToList
        lIdsDisciplinas.Add(-1)


        ' Summaries and absences are fetched once for the class and window; every figure below
        ' filters these lists in memory.
        Dim lSumarios = GalmelioDal.DataAcessFactorys.EFASumariosFactory.GetSumarioByIdTurmaInicioFim(idTurma, inicio.Date, termo.Date)
        Dim lIdSumarios = (From s In lSumarios Select s.Id).ToList
        Dim lAusencias As List(Of SumarioAusencia) = GalmelioDal.DataAcessFactorys.EFASumariosFactory.GetAusencias(lIdSumarios)
        ' Dropping recovered absences also raises presence, since CalculaNumeros takes presence as
        ' summary time minus absence time.
        If excluirFaltasRecup Then
            lAusencias.RemoveAll(Function(x) x.Recuperada = True)
        End If


        'ForEach Aluno...
        For Each alunoMatricula As Matricula In lMatriculas


            Dim Fim As DateTime? = Nothing
            Dim dataSituacao As DateTime? = alunoMatricula.DataSituacao


            ' For a student whose situation is not 1, or who has a finalisation date, the end is
            ' the earlier of the situation date and the finalisation date, using whichever exists;
            ' a year of 1900 or earlier counts as no date.
            If alunoMatricula.Fk_Situacao <> 1 OrElse (alunoMatricula.DataFinalizacaoCurso.HasValue AndAlso alunoMatricula.DataFinalizacaoCurso.Value.Year > 1900) Then
                If dataSituacao.HasValue AndAlso dataSituacao.Value.Year > 1900 Then Fim = dataSituacao
                If alunoMatricula.DataFinalizacaoCurso.HasValue AndAlso alunoMatricula.DataFinalizacaoCurso.Value.Year > 1900 Then
                    If dataSituacao.HasValue AndAlso dataSituacao.Value.Year > 1900 Then
                        If alunoMatricula.DataFinalizacaoCurso < dataSituacao Then
                            Fim = alunoMatricula.DataFinalizacaoCurso
                        End If
                    Else
                        Fim = alunoMatricula.DataFinalizacaoCurso
                    End If
                End If
            End If

            ' With no usable date, for instance situation 1 and no finalisation date, the student
            ' is counted up to the end of the class.
            If Not Fim.HasValue Then Fim = t.Fim

            Dim matriculaInicio As DateTime = alunoMatricula.DataMatricula
            ' The count starts at the later of the enrolment date and the requested start, so a
            ' student enrolled after inicio is not charged for earlier summaries.
            Dim inicioModulo As DateTime = If(matriculaInicio.Date > inicio.Date, matriculaInicio.Date, inicio.Date)

            Dim alunoBlc = lAlunosBlc.Find(Function(x) x.Pk_IdentAluno = alunoMatricula.IdAluno)

            ' A student without an identity record is skipped and gets no row in any report table.
            If alunoBlc Is Nothing Then Continue For

            ' The student's enrolled module pairs decide which class modules are counted below.
            Dim lModulosMatricula As List(Of MatriculaModulo) = GalmelioDal.DataAcessFactorys.EFAFactory.GetModulosMatricula(alunoMatricula.Id)

            Dim lDisciplinasAluno As New List(Of Disciplina)

            ' This total is reset for each discipline. Every discipline gets only its own school
            ' hours for this student, both as its percentage base and as its stored hour count.
            Dim numHorasEscolaresAluno As Integer = 0

            For Each disc As GalmelioDal.DALEducacaoFormacaoAdultos.Disciplina In lDisciplinas

                ' Skips the (FT) placeholder with id -1, which an earlier student may have added
                ' to lDisciplinas.
                If disc.Pk_Disciplina <= 0 Then Continue For

                numHorasEscolaresAluno = 0

                ' School modules of this discipline; their Pk_Modulo values pick the class modules
                ' in the next loop.
                Dim lModulosDisciplina As List(Of GalmelioDal.DALEducacaoFormacaoAdultos.Modulo) = lModulos.FindAll(Function(x) x.Fk_Disciplina = disc.Pk_Disciplina)

                Dim lmodulosDisciplinaTurma As New List(Of Modulo)

                For Each modT In lMods.FindAll(Function(m) m.IdModuloEscolar.IsIn((From ms In lModulosDisciplina Select ms.Pk_Modulo).ToArray))


                    Dim modData As TurmaModulo = modT

                    ' The enrolment must match both the school module id and the UFCD id of the
                    ' class module.
                    If Not lModulosMatricula.Any(Function(x) x.IdModuloEscolar = modData.IdModuloEscolar AndAlso x.IdModuloUFCD = modData.IdModuloUFCD) Then Continue For 'Só calcular módulos que tem matrícula...

                    ' Summaries of this class module inside the student's own window.
                    Dim lSumariosModulo As List(Of Sumario) = lSumarios.FindAll(Function(x) x.IdModulo = modData.Id And x.Data.IsBetween(inicioModulo, Fim.Value))

                    ' Always found, because the loop above picked only class modules whose school
                    ' module id comes from lModulos.
                    Dim moduloEscolar As GalmelioDal.DALEducacaoFormacaoAdultos.Modulo = lModulos.Find(Function(x) x.Pk_Modulo = modData.IdModuloEscolar)

                    ' Each enrolled module adds its hour load, which later becomes the
                    ' discipline's percentage base.
                    numHorasEscolaresAluno += moduloEscolar.CargaHoraria

                    ' A positive module id makes CalculaNumeros filter by module, and the module's
                    ' own hour load is the percentage base.
                    Dim horasModulo As Horas = CalculaNumeros(lSumariosModulo, lAusencias, disc.Pk_Disciplina, modData.Id, alunoMatricula.IdAluno, minutosPorTempo, moduloEscolar.CargaHoraria)

                    ' Figures are rounded to three places away from zero; the Integer tempos
                    ' parameter then holds a whole number.
                    lmodulosDisciplinaTurma.Add(New Modulo(moduloEscolar.CodigoDesignativo, moduloEscolar.Designacao, Math.Round(horasModulo.Presenca, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Ausencia, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Tempos, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Percentagem, 3, MidpointRounding.AwayFromZero)))
                Next

                ' 1_. Sumários Ausências Por Disciplina...
                Dim lSumariosDisciplina As List(Of Sumario) = lSumarios.FindAll(Function(x) x.IdDisciplina = disc.Pk_Disciplina And x.Data.IsBetween(inicioModulo, Fim.Value))

                ' Module id 0 makes CalculaNumeros select by IdDisciplina, so every summary of the
                ' discipline in the window counts, while the base is only the hours of the
                ' student's enrolled modules.
                Dim numHorasDisciplina As Horas = CalculaNumeros(lSumariosDisciplina, lAusencias, disc.Pk_Disciplina, 0, alunoMatricula.IdAluno, minutosPorTempo, numHorasEscolaresAluno)

                ' The summed school hours are stored as the discipline's hour count, the same
                ' value used as its percentage base.
                lDisciplinasAluno.Add(New Disciplina(disc.Designacao, lmodulosDisciplinaTurma, Math.Round(numHorasDisciplina.Presenca, 3, MidpointRounding.AwayFromZero), Math.Round(numHorasDisciplina.Ausencia, 3, MidpointRounding.AwayFromZero), Math.Round(numHorasDisciplina.Tempos, 3, MidpointRounding.AwayFromZero), Math.Round(numHorasDisciplina.Percentagem, 3, MidpointRounding.AwayFromZero), Convert.ToDouble(Math.Round(numHorasEscolaresAluno, 3, MidpointRounding.AwayFromZero))))

            Next

            ' Sumários de Ausências UFCDs...
            If lIdsUFCD.Any Then
                ' lIdsUFCD has an entry whenever the class has any module, so this block runs for
                ' any class with modules; the filter below keeps only modules with a UFCD id above
                ' zero.
                Dim lmodulosFormacaoTecnologica As New List(Of Modulo)

                Dim numHorasUFCD As Integer = 0

                ' Only class modules tied to a UFCD are counted as technological training.
                For Each modT In lMods.FindAll(Function(x) x.IdModuloUFCD > 0)


                    Dim modData As TurmaModulo = modT

                    ' The same exact-pair enrolment check as for school modules.
                    If Not lModulosMatricula.Any(Function(x) x.IdModuloEscolar = modData.IdModuloEscolar AndAlso x.IdModuloUFCD = modData.IdModuloUFCD) Then Continue For 'Só calcular módulos que tem matrícula...

                    Dim lSumariosModulo As List(Of Sumario) = lSumarios.FindAll(Function(x) x.IdModulo = modData.Id And x.Data.IsBetween(inicioModulo, Fim.Value))

                    Dim moduloUfcd As GalmelioDal.DALMISI.Cursos_Ufcd = lUFCDs.Find(Function(x) x.Pk_Curso_Ufcd = modData.IdModuloUFCD)

                    ' A UFCD id with no loaded record is skipped and adds nothing to the hour
                    ' total.
                    If moduloUfcd Is Nothing Then
                        Continue For
                    End If

                    numHorasUFCD += moduloUfcd.CargaHorariaUnidade

                    ' The module id is positive, so the -1 discipline id is ignored and summaries
                    ' are selected by module.
                    Dim horasModulo As Horas = CalculaNumeros(lSumariosModulo, lAusencias, -1, modData.Id, alunoMatricula.IdAluno, minutosPorTempo, moduloUfcd.CargaHorariaUnidade)

                    lmodulosFormacaoTecnologica.Add(New Modulo(moduloUfcd.CodigoUFCD, moduloUfcd.Ufcd, Math.Round(horasModulo.Presenca, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Ausencia, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Tempos, 3, MidpointRounding.AwayFromZero), Math.Round(horasModulo.Percentagem, 3, MidpointRounding.AwayFromZero)))
                Next


                ' The placeholder is added at most once per instance; later students find it by
                ' its abbreviation.
                Dim formTecnologica = Me.lDisciplinas.Find(Function(x) x.Abreviatura = "(FT)")
                If formTecnologica Is Nothing Then
                    Me.lDisciplinas.Add(New GalmelioDal.DALEducacaoFormacaoAdultos.Disciplina With {.Abreviatura = "(FT)", .Pk_Disciplina = -1})
                End If


                ' 2_. Sumários Ausências Formação Tecnológica...

                Dim lSumarioFormTecnologica As List(Of Sumario) = lSumarios.FindAll(Function(x) x.IdDisciplina = -1 And x.Data.IsBetween(inicioModulo, Fim.Value))
                ' Discipline -1 with module 0 selects summaries recorded under discipline -1,
                ' measured against the summed UFCD hours.
                Dim horasFormTecnologica As Horas = CalculaNumeros(lSumarioFormTecnologica, lAusencias, -1, 0, alunoMatricula.IdAluno, minutosPorTempo, numHorasUFCD)

                ' Technological training always follows the school disciplines in a student's
                ' list.
                lDisciplinasAluno.Add(New Disciplina("Formação Tecnológica", lmodulosFormacaoTecnologica, Math.Round(horasFormTecnologica.Presenca, 3, MidpointRounding.AwayFromZero), Math.Round(horasFormTecnologica.Ausencia, 3, MidpointRounding.AwayFromZero), Math.Round(horasFormTecnologica.Tempos, 3, MidpointRounding.AwayFromZero), Math.Round(horasFormTecnologica.Percentagem, 3, MidpointRounding.AwayFromZero), Convert.ToDouble(Math.Round(numHorasUFCD, 3, MidpointRounding.AwayFromZero))))
            End If

            ' The Integer process number becomes the text stored in Aluno.numero.
            Dim nProcesso As Integer = alunoBlc.NumeroProcesso

            Me.lAlunos.Add(New Aluno(nProcesso, alunoBlc.Nome, lDisciplinasAluno))

        Next

    End Sub


    ''' <summary>
    ''' Sums summary durations for the selected summaries, sums this student's absence times on
    ''' them, and derives presence, tempos and percentage from these two sums.
    ''' </summary>
    Private Function CalculaNumeros(lSumarios As List(Of Sumario), lAusencias As List(Of SumarioAusencia), idDisciplina As Integer, idModulo As Integer, idAluno As Integer, numMinutosPorTempo As Integer, cargaHoraria As Double) As Horas

        Dim res As Horas = New Horas()

        Dim lSumariosFiltrado As List(Of Sumario) = New List(Of Sumario)

        ' Only one filter applies. A positive module id selects by module. Otherwise a non-zero
        ' discipline id with module 0 selects by discipline, so -1 selects technological training.
        ' Any other pair leaves the list empty, and all hours and tempos come out zero.
        If idModulo > 0 Then
            lSumariosFiltrado = lSumarios.FindAll(Function(x) x.IdModulo = idModulo)
        End If

        If idDisciplina <> 0 And idModulo = 0 Then
            lSumariosFiltrado = lSumarios.FindAll(Function(x) x.IdDisciplina = idDisciplina)
        End If

        ' calcular presença por sumário
        Dim horasPresenca As Double = 0
        For Each s In lSumariosFiltrado
            ' A summary that passes midnight has negative hours; ending at 01:00 after starting at
            ' 23:30 gives -1:30, so Hours is -22 and Minutes -30, and TimeSpan(2, -30, 0) gives
            ' 1.5 hours.
            Dim tp As TimeSpan = s.Fim - s.Inicio
            If tp.Hours < 0 Then 'TP Seguinte  
                Dim hCor As TimeSpan = New TimeSpan(24 + tp.Hours, tp.Minutes, 0)
                tp = hCor
            End If
            horasPresenca += tp.TotalHours
        Next


        ' calcular faltas por sumário
        Dim lAusenciasAU As List(Of SumarioAusencia) = lAusencias.FindAll(Function(x) x.IdSumario.IsIn((From f In lSumariosFiltrado Select f.Id).ToArray) And x.IdAluno = idAluno)
        res.Ausencia = 0
        For Each au As SumarioAusencia In lAusenciasAU
            ' Values that do not parse as a time are ignored, so they add no absence.
            If IsDate(au.HorasAusencia) = False Then Continue For

            Dim hor As DateTime = CDate(au.HorasAusencia)
            ' Only hours and minutes are used; a value read as 01:30 adds 1.5 hours.
            Dim tSp As TimeSpan = New TimeSpan(hor.Hour, hor.Minute, 0)
            res.Ausencia += tSp.TotalHours
        Next

        ' Presence is selected summary time minus absence time.
        res.Presenca = horasPresenca - res.Ausencia

        'Calcular Números

        res.Tempos = res.Ausencia / (numMinutosPorTempo / 60)
        ' With 45-minute tempos, 1.5 absent hours give 1.5 / 0.75 = 2 tempos on the line above;
        ' against a 30-hour load they give 1.5 * 100 / 30 = 5 percent here.
        res.Percentagem = (res.Ausencia * 100) / cargaHoraria

        Return res

    End Function

    ''' <summary>
    ''' Returns null or empty input as given; otherwise keeps rows whose Data, read with the
    ''' fallback given to Try, lies between the start date and dataMax, or on or after the start
    ''' when dataMax is missing.
    ''' </summary>
    Private Function GetSumariosNoIntervalo(sumariosDataRow() As DataRow, dataMax As DateTime?, dataInicio As Date) As DataRow()
        If sumariosDataRow Is Nothing OrElse sumariosDataRow.Count = 0 Then
            Return sumariosDataRow
        ElseIf dataMax.HasValue Then
            Return sumariosDataRow.Where(Function(x) x.Try("Data", New Date(1900, 1, 1)).IsBetween(dataInicio.Date, dataMax.Value)).ToArray
        End If

        Return sumariosDataRow.Where(Function(x) x.Try("Data", New Date(1900, 1, 1)) >= dataInicio).ToArray


    End Function

    ''' <summary>
    ''' One row per student with up to five discipline groups of presence hours, absence hours,
    ''' absence tempos and percentage, followed by the presence, absence and tempo totals.
    ''' </summary>
    Public Function ReportTable15() As DataTable

        Dim t As New DataTable
        t.Columns.Add("NumeroProcesso", GetType(String))
        t.Columns.Add("NomeAluno", GetType(String))
        t.Columns.Add("HFrequentadas_1", GetType(String))
        t.Columns.Add("HFaltas_1", GetType(String))
        t.Columns.Add("TFaltas_1", GetType(String))
        t.Columns.Add("PFaltas_1", GetType(String))
        t.Columns.Add("HFrequentadas_2", GetType(String))
        t.Columns.Add("HFaltas_2", GetType(String))
        t.Columns.Add("TFaltas_2", GetType(String))
        t.Columns.Add("PFaltas_2", GetType(String))
        t.Columns.Add("HFrequentadas_3", GetType(String))
        t.Columns.Add("HFaltas_3", GetType(String))
        t.Columns.Add("TFaltas_3", GetType(String))
        t.Columns.Add("PFaltas_3", GetType(String))
        t.Columns.Add("HFrequentadas_4", GetType(String))
        t.Columns.Add("HFaltas_4", GetType(String))
        t.Columns.Add("TFaltas_4", GetType(String))
        t.Columns.Add("PFaltas_4", GetType(String))
        t.Columns.Add("HFrequentadas_5", GetType(String))
        t.Columns.Add("HFaltas_5", GetType(String))
        t.Columns.Add("TFaltas_5", GetType(String))
        t.Columns.Add("PFaltas_5", GetType(String))
        t.Columns.Add("Total_HFrequentadas", GetType(String))
        t.Columns.Add("Total_HFaltas", GetType(String))
        t.Columns.Add("Total_TFaltas", GetType(String))
        t.AcceptChanges()


        For Each alunoRel In Me.lAlunos
            Dim row = New List(Of String)
            row.Add(alunoRel.numero)
            row.Add(alunoRel.nome)

            Dim totalFrequentadas As Double = 0
            Dim totalFaltas As Double = 0
            Dim totalTemposDFaltas As Double = 0

            ' Disciplines beyond the fifth are left out of both the groups and the totals.
            For Each disc In alunoRel.disciplinas.Take(5)
                Dim frequentadas As Double = disc.horasPresenca
                Dim faltas As Double = disc.horasAusencia
                Dim temposFaltas As Integer = disc.temposAusencia

                totalFrequentadas += frequentadas
                totalFaltas += faltas
                totalTemposDFaltas += temposFaltas

                ' Numbers become strings by implicit conversion; the percentage goes into the
                ' group but has no total column.
                row.AddRange(New String() {frequentadas, faltas, temposFaltas, disc.percentagemAusencia})
            Next


            ' Pads empty groups so each row reaches five; with three disciplines i runs from 3 to
            ' 4 and adds two groups, and with five or more nothing is added.
            For i As Integer = alunoRel.disciplinas.Count To 4
                row.AddRange(New String() {"", "", "", ""})
            Next



            ' Totals are rounded to three places; tempo totals add the Integer tempos of each
            ' discipline.
            row.AddRange(New String() {Math.Round(totalFrequentadas, 3), Math.Round(totalFaltas, 3), Math.Round(totalTemposDFaltas, 3)})

            t.Rows.Add(row.ToArray)


        Next
        Return t

    End Function

    ''' <summary>
    ''' One row per student listing, for the discipline called nome, each of its modules whose code
    ''' is in lMods, in discipline order, as groups of presence hours, absence hours, absence tempos
    ''' and percentage.
    ''' </summary>
    Public Function ReportTable16(nome As String, lMods As List(Of Modulo)) As DataTable
        Dim t As New DataTable

        t.Columns.Add("Processo", GetType(String))
        t.Columns.Add("Nome", GetType(String))
        t.Columns.Add("TLecionados_Disc1", GetType(String))
        t.Columns.Add("TFaltas_Disc1", GetType(String))
        t.Columns.Add("TRecuperados_Disc1", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc1", GetType(String))
        t.Columns.Add("TLecionados_Disc2", GetType(String))
        t.Columns.Add("TFaltas_Disc2", GetType(String))
        t.Columns.Add("TRecuperados_Disc2", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc2", GetType(String))
        t.Columns.Add("TLecionados_Disc3", GetType(String))
        t.Columns.Add("TFaltas_Disc3", GetType(String))
        t.Columns.Add("TRecuperados_Disc3", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc3", GetType(String))
        t.Columns.Add("TLecionados_Disc4", GetType(String))
        t.Columns.Add("TFaltas_Disc4", GetType(String))
        t.Columns.Add("TRecuperados_Disc4", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc4", GetType(String))
        t.Columns.Add("TLecionados_Disc5", GetType(String))
        t.Columns.Add("TFaltas_Disc5", GetType(String))
        t.Columns.Add("TRecuperados_Disc5", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc5", GetType(String))
        t.Columns.Add("TLecionados_Disc6", GetType(String))
        t.Columns.Add("TFaltas_Disc6", GetType(String))
        t.Columns.Add("TRecuperados_Disc6", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc6", GetType(String))
        t.Columns.Add("TLecionados_Disc7", GetType(String))
        t.Columns.Add("TFaltas_Disc7", GetType(String))
        t.Columns.Add("TRecuperados_Disc7", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc7", GetType(String))
        t.Columns.Add("TLecionados_Disc8", GetType(String))
        t.Columns.Add("TFaltas_Disc8", GetType(String))
        t.Columns.Add("TRecuperados_Disc8", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc8", GetType(String))
        t.Columns.Add("TLecionados_Disc9", GetType(String))
        t.Columns.Add("TFaltas_Disc9", GetType(String))
        t.Columns.Add("TRecuperados_Disc9", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc9", GetType(String))
        t.Columns.Add("TLecionados_Disc10", GetType(String))
        t.Columns.Add("TFaltas_Disc10", GetType(String))
        t.Columns.Add("TRecuperados_Disc10", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc10", GetType(String))
        t.Columns.Add("TLecionados_Disc11", GetType(String))
        t.Columns.Add("TFaltas_Disc11", GetType(String))
        t.Columns.Add("TRecuperados_Disc11", GetType(String))
        t.Columns.Add("PercentagemFaltas_Disc11", GetType(String))
        t.AcceptChanges()

        ' Only the codes matter; a module listed twice in lMods still fills one group.
        Dim modulos = (From x In lMods Select x.codigo).Distinct()

        For Each alunoRel In Me.lAlunos

            Dim row = New List(Of String)
            row.Add(alunoRel.numero)
            row.Add(alunoRel.nome)

            ' Matching is by the discipline's display name, the same text passed to the Disciplina
            ' constructor.
            For Each disc In alunoRel.disciplinas.FindAll(Function(x) x.nome = nome)

                Dim modIndex As Integer = 0
                For Each md In disc.modulos
                    ' Modules outside the requested codes use no group and do not advance
                    ' modIndex.
                    If Not (modulos.Contains(md.codigo)) Then Continue For
                    modIndex += 1
                    row.AddRange(New String() {Math.Round(md.horasPresenca, 2, MidpointRounding.AwayFromZero), Math.Round(md.horasAusencia, 2, MidpointRounding.AwayFromZero), Math.Round(md.temposAusencia, 2, MidpointRounding.AwayFromZero), Math.Round(md.percentagemAusencia, 2, MidpointRounding.AwayFromZero)})
                Next


                ' Pads to eleven groups; after three modules i runs from 3 to 10 and adds eight
                ' empty groups.
                For i As Integer = modIndex To 10
                    row.AddRange(New String() {"", "", "", ""})
                Next

            Next

            ' A student with no discipline named nome gets a row holding only the process number
            ' and name.
            t.Rows.Add(row.ToArray)

        Next


        Return t
    End Function


End Class
End Namespace
