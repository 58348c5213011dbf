' Keeps the forecast lesson counts ("previstas") of a class for periods 1 to 3, in a regular set
' and an intercalar set. Calcula derives a count from the timetable by counting distinct days. The
' other methods read and write the counts and lock flags stored on Turma, using the nested
' Prevista as the carrier between them. When a period is locked on save, its value is copied into
' the per-enrolment teacher records, and missing records are created.
' GetPrevistaDoProfessorIguaisAsGerais reports whether those records still agree with the class
' value. Each method loads its own Turma from the id, so no state is kept between calls.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs

Public Class CalculadorDePrevistasGlobais

#Region "Previstas Globais"

    ''' <summary>
    ''' Counts forecast lessons between inicio and fim as the number of distinct timetable days.
    ''' Slots tied to a non-teaching activity or to a support group are dropped first. For example,
    ''' three slots on Monday, one on Tuesday and only an AEC slot on Wednesday give 2.
    ''' </summary>
    Public Shared Function Calcula(idTurma As Integer, inicio As DateTime, fim As DateTime) As Integer

        Dim ser As New EnsinoBasico.HorariosService
        Dim horas = ser.Get_HorarioTurma(idTurma, inicio, fim, ModalidadeDeEnsino.Regular)

        'Não contabiliza AEC
        horas.RemoveAll(Function(x) x.FK_ActividadeNaoLectiva <> 0 Or x.GrupoApoio <> "")

        'Contabiliza apenas 1 previsão por dia
        Dim d = ( _
            From h As DTOHorario In horas _
            Select h.Dia).Distinct()
        ' The filter uses Or, so both sides are evaluated. In VB, a Nothing GrupoApoio compares
        ' equal to "", so such slots are kept.
        Return d.Count

    End Function

#End Region

#Region "Previstas ao Professor"

    ''' <summary>
    ''' Builds a Prevista from the stored class counts and lock flags. It also adds, for each
    ''' period, whether the per-enrolment teacher records match those counts.
    ''' </summary>
    Public Shared Function GetPrevistas(idTurma As Integer) As Prevista

        Dim t As New Turma(idTurma)
        Dim prev As New Prevista()
        prev.idTurma = idTurma

        prev.numPrevistas1P = t.Previstas1P
        prev.numPrevistas2P = t.Previstas2P
        prev.numPrevistas3P = t.Previstas3P
        prev.bloqPrevistas1P = t.Previstas1PBloqueadas
        prev.bloqPrevistas2P = t.Previstas2PBloqueadas
        prev.bloqPrevistas3P = t.Previstas3PBloqueadas

        prev.numIntercalares1P = t.Intercalares1P
        prev.numIntercalares2P = t.Intercalares2P
        prev.numIntercalares3P = t.Intercalares3P
        prev.bloqIntercalares1P = t.Intercalares1PBloqueadas
        prev.bloqIntercalares2P = t.Intercalares2PBloqueadas
        prev.bloqIntercalares3P = t.Intercalares3PBloqueadas

        ' 0 selects the regular table and -1 the intercalar one, since any nonzero value does.
        ' Both dictionaries always hold keys 1, 2 and 3, so the lookups below cannot miss.
        Dim dicIguais As Dictionary(Of Int32, Boolean) = GetPrevistaDoProfessorIguaisAsGerais(idTurma, 0)
        Dim dicIguaisInt As Dictionary(Of Int32, Boolean) = GetPrevistaDoProfessorIguaisAsGerais(idTurma, -1)

        prev.Iguais1P = dicIguais(1)
        prev.Iguais2P = dicIguais(2)
        prev.Iguais3P = dicIguais(3)
        prev.Iguais1PInt = dicIguaisInt(1)
        prev.Iguais2PInt = dicIguaisInt(2)
        prev.Iguais3PInt = dicIguaisInt(3)

        Return prev

    End Function

    ''' <summary>
    ''' Entra-se na tabela PrevistasDadasPrePriCiclo & PrevistasDadasPrePriCicloIntercalare com base nas matrículas 
    ''' associadas à turma. Se existe para este períodos todas as previstas ao professor são iguais às gerais, então
    ''' verifica se as previstas ao professor (se algumas) ou se todas iguais. Se são todas iguais, o segundo argumento
    ''' do Dictionary é true caso contrário é false.
    '''</summary>
    Public Shared Function GetPrevistaDoProfessorIguaisAsGerais(idTurma As Integer, intercalar As Integer) As Dictionary(Of Int32, Boolean)

        Dim dic As New Dictionary(Of Int32, Boolean)
        Dim turma As New Turma(idTurma)

        ' The ids of every enrolment in the class limit which teacher records are read. The query
        ' is deferred and runs again over the loaded collection each time it is used.
        Dim turmasEFA = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, idTurma).Load
        Dim matriculaIds = (From x As Matricula In turmasEFA Select x.Pk_Matricula).Distinct

        If intercalar <> 0 Then

            Dim prevsProf As PrevistasDadasPrePriCicloIntercalareCollection = New PrevistasDadasPrePriCicloIntercalareCollection().Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula, SubSonic.Comparison.In, matriculaIds).Load

            For i = 1 To 3
                ' p is a per-iteration copy of i, and the query below filters on it.
                Dim p = i
                Dim aprev As Integer = 0
                If p = 1 Then aprev = turma.Intercalares1P
                If p = 2 Then aprev = turma.Intercalares2P
                If p = 3 Then aprev = turma.Intercalares3P

                Dim dist = (From x As PrevistasDadasPrePriCicloIntercalare In prevsProf _
                            Where x.Periodo = p Select x.AulasPrevistas _
                           ).Distinct

                ' With no rows for the period the result is True. With more than one distinct
                ' value it is False. With one distinct value it is True only when that value
                ' equals the class value. For example, rows 30 and 30 against a class value of 30
                ' give True, while rows 30 and 28 give False.
                If dist.Any Then
                    If dist.Count > 1 Then
                        dic(p) = False
                    Else
                        dic(p) = dist.First = aprev
                    End If
                Else
                    dic(p) = True
                End If

            Next

        Else

            ' The regular branch mirrors the intercalar one, but reads PrevistasDadasPrePriCiclo
            ' and compares against Previstas1P to 3P.
            Dim prevsProf As PrevistasDadasPrePriCicloCollection = New PrevistasDadasPrePriCicloCollection().Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula, SubSonic.Comparison.In, matriculaIds).Load

            For i = 1 To 3
                Dim p = i
                Dim aprev As Integer = 0
                If p = 1 Then aprev = turma.Previstas1P
                If p = 2 Then aprev = turma.Previstas2P
                If p = 3 Then aprev = turma.Previstas3P

                Dim dist = (From x As PrevistasDadasPrePriCiclo In prevsProf _
                            Where x.Periodo = p Select x.AulasPrevistas _
            ).Distinct

                If dist.Any Then
                    If dist.Count > 1 Then
                        dic(p) = False
                    Else
                        dic(p) = dist.First = aprev
                    End If
                Else
                    dic(p) = True
                End If

            Next

        End If

        Return dic

    End Function

    ''' <summary>
    ''' Writes the regular and intercalar counts and locks from p onto the class row. For every
    ''' locked period, the value is also pushed into the per-enrolment records.
    ''' </summary>
    Public Shared Sub SaveData(p As Prevista, user As String)

        Dim t As New Turma(p.idTurma)
        t.Previstas1P = p.numPrevistas1P
        t.Previstas2P = p.numPrevistas2P
        t.Previstas3P = p.numPrevistas3P
        t.Previstas1PBloqueadas = p.bloqPrevistas1P
        t.Previstas2PBloqueadas = p.bloqPrevistas2P
        t.Previstas3PBloqueadas = p.bloqPrevistas3P

        ' Unlocked periods leave the per-enrolment records untouched, whatever value p carries.
        If p.bloqPrevistas1P Then
            UpdateRegistoProfessor(p, 1, p.numPrevistas1P, user)
        End If
        If p.bloqPrevistas2P Then
            UpdateRegistoProfessor(p, 2, p.numPrevistas2P, user)
        End If
        If p.bloqPrevistas3P Then
            UpdateRegistoProfessor(p, 3, p.numPrevistas3P, user)
        End If

        t.Intercalares1P = p.numIntercalares1P
        t.Intercalares2P = p.numIntercalares2P
        t.Intercalares3P = p.numIntercalares3P
        t.Intercalares1PBloqueadas = p.bloqIntercalares1P
        t.Intercalares2PBloqueadas = p.bloqIntercalares2P
        t.Intercalares3PBloqueadas = p.bloqIntercalares3P

        If p.bloqIntercalares1P Then
            UpdateRegistoProfessorIntercalar(p, 1, p.numIntercalares1P, user)
        End If
        If p.bloqIntercalares2P Then UpdateRegistoProfessorIntercalar(p, 2, p.numIntercalares2P, user)
        If p.bloqIntercalares3P Then UpdateRegistoProfessorIntercalar(p, 3, p.numIntercalares3P, user)

        ' Each update call above batch-saves its enrolment rows itself, so those rows are stored
        ' before the class row is saved here.
        t.Save()

    End Sub

    ''' <summary>
    ''' Sets AulasPrevistas to valPrevista on every regular teacher record of this period for the
    ''' class's enrolments. It then creates a record for each enrolment that has none and saves all
    ''' of them in one batch.
    ''' </summary>
    Public Shared Sub UpdateRegistoProfessor(p As Prevista, periodo As Integer, valPrevista As Integer, user As String)

        Dim turmasEFA = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, p.idTurma).Load
        Dim matriculaIds = (From x As Matricula In turmasEFA Select x.Pk_Matricula).Distinct

        Dim prevsProf As PrevistasDadasPrePriCicloCollection = DB.Select().From(PrevistasDadasPrePriCiclo.Schema).
            Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).In(matriculaIds).
            And(PrevistasDadasPrePriCiclo.Columns.Periodo).IsEqualTo(periodo).ExecuteAsCollection(Of PrevistasDadasPrePriCicloCollection)()

        Dim m As New List(Of Integer)

        For Each p1 As PrevistasDadasPrePriCiclo In prevsProf
            ' When a second row for an already seen enrolment turns up, its enrolment and period
            ' are negated. For example, a second row for enrolment 12 in period 2 becomes -12 and
            ' -2, so it no longer matches that enrolment or period, but it still receives the new
            ' value.
            If m.Contains(p1.Fk_Matricula) Then
                p1.Fk_Matricula = p1.Fk_Matricula * -1
                p1.Periodo = p1.Periodo * -1
            End If
            m.Add(p1.Fk_Matricula)
            p1.AulasPrevistas = valPrevista
        Next

        ' This collects the enrolment keys now present, negated ones included. Only keys of real
        ' enrolments matter for the check below.
        Dim del = ( _
                From y In prevsProf _
                Group By key = y.Fk_Matricula Into Group Select key
                ).Distinct


        ' An enrolment with no row for this period gets a new row carrying valPrevista and the
        ' period. This way every enrolment of the class ends up with a record.
        For Each m1 In matriculaIds
            If Not (del.Contains(m1)) Then
                Dim nova As New PrevistasDadasPrePriCiclo
                nova.AulasPrevistas = valPrevista
                nova.Fk_Matricula = m1
                nova.Periodo = periodo
                prevsProf.Add(nova)
            End If
        Next

        ' BatchSave receives the user name cut to its first 50 characters.
        prevsProf.BatchSave(Left(user, 50))

    End Sub

    ''' <summary>
    ''' This is the intercalar counterpart of UpdateRegistoProfessor over
    ''' PrevistasDadasPrePriCicloIntercalare. Here every row keeps its enrolment and period as
    ''' loaded, with no duplicate handling.
    ''' </summary>
    Public Shared Sub UpdateRegistoProfessorIntercalar(p As Prevista, periodo As Integer, valPrevista As Integer, user As String)

        Dim turmasEFA = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, p.idTurma).Load
        Dim matriculaIds = (From x As Matricula In turmasEFA Select x.Pk_Matricula).Distinct

        Dim prevsProf As PrevistasDadasPrePriCicloIntercalareCollection = DB.Select().From(PrevistasDadasPrePriCicloIntercalare.Schema).
            Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).In(matriculaIds).
            And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).IsEqualTo(periodo).ExecuteAsCollection(Of PrevistasDadasPrePriCicloIntercalareCollection)()

        For Each p1 As PrevistasDadasPrePriCicloIntercalare In prevsProf
            p1.AulasPrevistas = valPrevista
        Next

        Dim del = ( _
                From y In prevsProf _
                Group By key = y.Fk_Matricula Into Group Select key
                ).Distinct


        For Each m1 In matriculaIds
            If Not (del.Contains(m1)) Then
                Dim nova As New PrevistasDadasPrePriCicloIntercalare
                nova.AulasPrevistas = valPrevista
                nova.Fk_Matricula = m1
                nova.Periodo = periodo
                prevsProf.Add(nova)
            End If
        Next

        prevsProf.BatchSave(Left(user, 50))

    End Sub

    ''' <summary>
    ''' Carries a class's counts and lock flags for periods 1 to 3, regular and intercalar.
    ''' GetPrevistas fills it and SaveData writes it back.
    ''' </summary>
    Public Class Prevista
        Public Property idTurma As Integer

        Public Property numPrevistas1P As Integer
        Public Property numPrevistas2P As Integer
        Public Property numPrevistas3P As Integer
        Public Property bloqPrevistas1P As Boolean
        Public Property bloqPrevistas2P As Boolean
        Public Property bloqPrevistas3P As Boolean

        Public Property numIntercalares1P As Integer
        Public Property numIntercalares2P As Integer
        Public Property numIntercalares3P As Integer
        Public Property bloqIntercalares1P As Boolean
        Public Property bloqIntercalares2P As Boolean
        Public Property bloqIntercalares3P As Boolean

        ''' <summary>
        ''' These flags are filled only by GetPrevistas. They are True when the teacher records for
        ''' that period are absent or all equal the class count. SaveData ignores them.
        ''' </summary>
        Public Property Iguais1P As Boolean
        Public Property Iguais2P As Boolean
        Public Property Iguais3P As Boolean

        Public Property Iguais1PInt As Boolean
        Public Property Iguais2PInt As Boolean
        Public Property Iguais3PInt As Boolean

    End Class

#End Region

#Region "Outros Métodos Estáticos"

    ''' <summary>
    ''' Returns the stored regular or intercalar count for periodo, with intercalar nonzero
    ''' selecting intercalar. A periodo outside 1 to 3 returns the default 0.
    ''' </summary>
    Public Shared Function GetPrevista(idTurma As Integer, periodo As Integer, intercalar As Integer) As Integer
        Dim t As New Turma(idTurma)
        Dim ret As Integer
        If intercalar <> 0 Then
            If periodo = 1 Then
                ret = t.Intercalares1P
            ElseIf periodo = 2 Then
                ret = t.Intercalares2P
            ElseIf periodo = 3 Then
                ret = t.Intercalares3P
            Else
                'fail
            End If
        Else
            If periodo = 1 Then
                ret = t.Previstas1P
            ElseIf periodo = 2 Then
                ret = t.Previstas2P
            ElseIf periodo = 3 Then
                ret = t.Previstas3P
            Else
                'fail
            End If

        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reports whether the chosen count for periodo is nonzero. A periodo outside 1 to 3 returns
    ''' False.
    ''' </summary>
    Public Shared Function CheckTemPrevistas(idTurma As Integer, periodo As Integer, intercalar As Integer) As Boolean
        Dim t As New Turma(idTurma)
        Dim ret As Boolean
        If intercalar <> 0 Then
            If periodo = 1 Then
                ret = t.Intercalares1P <> 0
            ElseIf periodo = 2 Then
                ret = t.Intercalares2P <> 0
            ElseIf periodo = 3 Then
                ret = t.Intercalares3P <> 0
            Else
                'fail
            End If
        Else
            If periodo = 1 Then
                ret = t.Previstas1P <> 0
            ElseIf periodo = 2 Then
                ret = t.Previstas2P <> 0
            ElseIf periodo = 3 Then
                ret = t.Previstas3P <> 0
            Else
                'fail
            End If

        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns the stored lock flag for periodo, regular or intercalar. A periodo outside 1 to 3
    ''' returns False.
    ''' </summary>
    Public Shared Function CheckPrevistasBloqueadas(idTurma As Integer, periodo As Integer, intercalar As Integer) As Boolean
        Dim t As New Turma(idTurma)
        Dim ret As Boolean
        If intercalar <> 0 Then
            If periodo = 1 Then
                ret = t.Intercalares1PBloqueadas
            ElseIf periodo = 2 Then
                ret = t.Intercalares2PBloqueadas
            ElseIf periodo = 3 Then
                ret = t.Intercalares3PBloqueadas
            Else
                'fail
            End If
        Else
            If periodo = 1 Then
                ret = t.Previstas1PBloqueadas
            ElseIf periodo = 2 Then
                ret = t.Previstas2PBloqueadas
            ElseIf periodo = 3 Then
                ret = t.Previstas3PBloqueadas
            Else
                'fail
            End If

        End If
        Return ret
    End Function

#End Region

End Class
