' Holds the rows behind student grade reports and school statistics tables. RatesList carries one
' Rates row per student and discipline, and the outer class derives sorted distinct years, classes
' and curricula from it and orders it for display. Rates, LinhaQuadroEstatisticaExcelence and
' LinhaQuadroEstatisticaAproveitamento all implement IFilterableStudent, so one piece of code can
' filter any of them by year, class, student, school or curriculum. The other nested classes are
' per-discipline, per-teacher and exam aggregate rows, with most figures kept as already formatted
' strings. In the grade rows the text "--" marks a grade with no value, which is what the IsEmpty
' checks look for.
Imports System.Web.UI.WebControls.WebControl
Imports InovarDal
Imports i9.Services
Imports DW


Public Class StudentsBox
    ''' <summary>
    ''' Starts as an empty list, so the lookup methods below return empty lists rather than failing
    ''' when nothing has been loaded yet.
    ''' </summary>
    Public Property RatesList As New List(Of Rates)
    ''' <summary>
    ''' Unlike RatesList, this list and the two below are not created here and stay Nothing until a
    ''' caller assigns them.
    ''' </summary>
    Public Property ExelenceList As List(Of LinhaQuadroEstatisticaExcelence)
    Public Property MediaList As List(Of LinhaQuadroEstatisticaExcelence)
    Public Property AproList As List(Of LinhaQuadroEstatisticaExcelence)

    ''' <summary>
    ''' Each distinct Year text once, sorted with the default string comparer. This is text order,
    ''' not numeric order.
    ''' </summary>
    Public Function GetYearsList() As List(Of String)
        Return RatesList.Select(Function(x) x.Year).Distinct.OrderBy(Function(x) x).ToList
    End Function

    ''' <summary>
    ''' Distinct class names sorted as text, so "10A" comes before "9B" because the character '1'
    ''' sorts before '9'. Duplicates are removed by exact string equality.
    ''' </summary>
    Public Function GetClasseList() As List(Of String)
        Return RatesList.Select(Function(x) x.Classe).Distinct.OrderBy(Function(x) x).ToList
    End Function

    ''' <summary>
    ''' Enumerable.OrderBy is a stable sort and each call re-sorts the whole sequence. The last key
    ''' applied, Year, is therefore the primary key, with earlier orderings kept among ties. The
    ''' result is ordered by Year, then Classe, then Discipline. For example, two rows of year "2",
    ''' class "B" with disciplines "Math" and "Art" come out as Art then Math.
    ''' </summary>
    Public Function OrderRates() As List(Of Rates)
        Return RatesList.OrderBy(Function(x) x.Discipline).OrderBy(Function(x) x.Classe).OrderBy(Function(x) x.Year).ToList()
    End Function

    ''' <summary>
    ''' Distinct curriculum names in sorted text order, built the same way as the year and class
    ''' lists.
    ''' </summary>
    Public Function GetCurriculumList() As List(Of String)
        Return RatesList.Select(Function(x) x.Curriculum).Distinct.OrderBy(Function(x) x).ToList
    End Function

    ''' <summary>
    ''' One student's grades in one discipline, holding the four period grades as text, a positive
    ''' flag for each, and the exam grade. The per-period flags are stored apart from the grade text
    ''' and are not computed from it.
    ''' </summary>
    Public Class Rates
        Implements IFilterableStudent

        Public Property Year As String Implements IFilterableStudent.Year
        Public Property Classe As String Implements IFilterableStudent.Classe
        Public Property IDClass As Integer
        Public Property StudentName As String Implements IFilterableStudent.StudentName
        Public Property SchoolName As String Implements IFilterableStudent.SchoolName
        Public Property IDCurriculum As Integer
        Public Property Curriculum As String Implements IFilterableStudent.Curriculum
        Public Property Number As String
        Public Property Discipline As String
        Public Property OrdemDisciplina As Integer
        Public Property RateFirstPeriod As String
        Public Property RateFirstPeriodPositive As Boolean
        Public Property RateSecondPeriod As String
        Public Property RateSecondPeriodPositive As Boolean
        Public Property RateThirdtPeriod As String
        Public Property RateThirdPeriodPositive As Boolean
        Public Property RateFourthtPeriod As String
        Public Property RateFourthPeriodPositive As Boolean
        Public Property Organizacao As TipoOrganizacao
        Public Property RateExame As String
        ''' <summary>
        ''' Counts per period supplied by the caller. The constructor stores the dictionary it is
        ''' given rather than a copy, so later changes the caller makes to it show through here.
        ''' </summary>
        Public Property NegativesNumber As Dictionary(Of PeriodsEnum, Integer)
        Public Property Nivel As String

        ''' <summary>
        ''' Sets all four periods in one call. Each grade text goes through UnNullifyString before
        ''' it is stored, and Organizacao is reset to the zero value of TipoOrganizacao on every
        ''' call. The constructor does not set grades, so this is how a new row gets them.
        ''' </summary>
        Public Sub SetRates(rate1 As String, rate1Positive As Boolean, rate2 As String, rate2Positive As Boolean, rate3 As String, rate3Positive As Boolean, rate4 As String, rate4Positive As Boolean)
            RateFirstPeriodPositive = rate1Positive
            RateSecondPeriodPositive = rate2Positive
            RateThirdPeriodPositive = rate3Positive
            RateFourthPeriodPositive = rate4Positive
            RateFirstPeriod = rate1.UnNullifyString
            RateSecondPeriod = rate2.UnNullifyString
            RateThirdtPeriod = rate3.UnNullifyString
            RateFourthtPeriod = rate4.UnNullifyString
            Organizacao = 0
        End Sub

        ''' <summary>
        ''' Sets only the identifying fields, the exam grade and the negatives map. The period
        ''' grades and flags stay at their defaults until SetRates is called. The parameter order
        ''' (year, idClass, classe, number, studentName, ...) differs from the property order, so
        ''' positional calls must follow this signature.
        ''' </summary>
        Public Sub New(year As String, idClass As Integer, classe As String, number As String, studentName As String, discipline As String, ordemDiscipline As Integer, rateExame As String, schoolName As String, idCurso As Integer, curriculum As String, negativesNumber As Dictionary(Of PeriodsEnum, Integer))
            Me.Year = year
            Me.Classe = classe
            Me.StudentName = studentName
            Me.Discipline = discipline
            Me.OrdemDisciplina = ordemDiscipline
            Me.RateExame = rateExame
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.NegativesNumber = negativesNumber
            Me.IDClass = idClass
            Me.IDCurriculum = idCurso
            Me.Number = number
        End Sub


        ''' <summary>
        ''' True only when all five grades, the exam included, are exactly "--". A single real value
        ''' such as an exam of "12" makes the row non-empty. Under VB string equality, Nothing
        ''' equals "" rather than "--", so a field left as Nothing also counts as non-empty.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            Return {RateFirstPeriod, RateSecondPeriod, RateThirdtPeriod, RateFourthtPeriod, RateExame}.ToList.
                All(Function(x) x = "--")
        End Function

        ''' <summary>
        ''' Returns the grade text for a period up to the first comma. It also writes the shortened
        ''' text back into the property, so the stored value changes after the first read. For
        ''' example, "13,5" becomes "13", and every later read, including IsEmpty, sees "13".
        ''' Repeated calls give the same result.
        ''' </summary>
        Public Function GetRate(p As PeriodsEnum) As String
            Select Case p
                Case PeriodsEnum.Pauta1
                    If RateFirstPeriod.Contains(",") Then
                        Me.RateFirstPeriod = Me.RateFirstPeriod.Split(",")(0)
                    End If
                    Return Me.RateFirstPeriod

                Case PeriodsEnum.Pauta2
                    If RateSecondPeriod.Contains(",") Then
                        Me.RateSecondPeriod = Me.RateSecondPeriod.Split(",")(0)
                    End If
                    Return Me.RateSecondPeriod

                Case PeriodsEnum.Pauta3
                    If RateThirdtPeriod.Contains(",") Then
                        Me.RateThirdtPeriod = Me.RateThirdtPeriod.Split(",")(0)
                    End If
                    Return Me.RateThirdtPeriod

                Case PeriodsEnum.Pauta4
                    If RateFourthtPeriod.Contains(",") Then
                        Me.RateFourthtPeriod = Me.RateFourthtPeriod.Split(",")(0)
                    End If
                    Return Me.RateFourthtPeriod

                ' Any period outside Pauta1 to Pauta4 falls back to the first period's grade.
                Case Else
                    If RateFirstPeriod.Contains(",") Then
                        Me.RateFirstPeriod = Me.RateFirstPeriod.Split(",")(0)
                    End If
                    Return Me.RateFirstPeriod
            End Select
        End Function

        ''' <summary>
        ''' Reads only the stored positive flags, not the grade text. A period with no flag set yet
        ''' (False by default) is therefore reported as negative.
        ''' </summary>
        Public Function WasNegative(p As PeriodsEnum) As Boolean
            Select Case p
                Case PeriodsEnum.Pauta1
                    Return Not RateFirstPeriodPositive

                Case PeriodsEnum.Pauta2
                    Return Not RateSecondPeriodPositive

                Case PeriodsEnum.Pauta3
                    Return Not RateThirdPeriodPositive

                Case PeriodsEnum.Pauta4
                    Return Not RateFourthPeriodPositive

            End Select

            ' Periods outside Pauta1 to Pauta4 are never reported as negative.
            Return False
        End Function
    End Class

    ''' <summary>
    ''' A per-student row for the excellence and average lists, holding an average, a grade text and
    ''' an excellence flag for each of four periods, plus a final average.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaExcelence
        Implements IFilterableStudent
        Public Property Year As String Implements IFilterableStudent.Year
        Public Property Classe As String Implements IFilterableStudent.Classe
        Public Property StudentName As String Implements IFilterableStudent.StudentName
        Public Property SchoolName As String Implements IFilterableStudent.SchoolName
        Public Property Curriculum As String Implements IFilterableStudent.Curriculum
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property Number As String

        Public Property Avg1 As String
        Public Property Avg2 As String
        Public Property Avg3 As String

        Public Property RatesPeriod1 As String
        Public Property Excelent1 As Boolean
        Public Property RatesPeriod2 As String
        Public Property Excelent2 As Boolean
        Public Property RatesPeriod3 As String
        Public Property AvgFinal As String
        Public Property Excelent3 As Boolean

        Public Property Avg4 As String
        Public Property Rates4 As String
        Public Property Excelent4 As Boolean

        ''' <summary>
        ''' Checks only the four grade texts, not the averages or flags. The row counts as empty
        ''' when all four are exactly "--".
        ''' </summary>
        Public Function IsEmpty() As Boolean
            Return {RatesPeriod1, RatesPeriod2, RatesPeriod3, Rates4}.
                All(Function(x) x = "--")
        End Function


        ''' <summary>
        ''' Parameters are grouped by kind (averages with flags, then the final average, then three
        ''' grade texts), and the fourth period's values come last after the curriculum. Positional
        ''' callers must match this order, not the order of the properties.
        ''' </summary>
        Public Sub New(year As String, idClass As Integer, classe As String, number As String, studentName As String, avg1 As String, excelent1 As Boolean, avg2 As String, excelent2 As Boolean, avg3 As String, excelent3 As Boolean, avgFinal As String, rates1 As String, rates2 As String, rates3 As String, schoolName As String, idCurriculum As Integer, curriculum As String, avg4 As String, excelent4 As Boolean, rates4 As String)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.Number = number
            Me.StudentName = studentName
            Me.Avg1 = avg1
            Me.Avg2 = avg2
            Me.Avg3 = avg3

            Me.RatesPeriod1 = rates1
            Me.RatesPeriod2 = rates2
            Me.RatesPeriod3 = rates3
            Me.AvgFinal = avgFinal

            Me.SchoolName = schoolName
            Me.Curriculum = curriculum

            Me.Excelent1 = excelent1
            Me.Excelent2 = excelent2
            Me.Excelent3 = excelent3

            Me.Avg4 = avg4
            Me.Rates4 = rates4
            Me.Excelent4 = excelent4
        End Sub
    End Class

    ''' <summary>
    ''' Carries only the identifying student fields for the achievement list. It adds no grade data
    ''' and exists so those rows can be filtered through IFilterableStudent.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaAproveitamento
        Implements IFilterableStudent
        Public Property Year As String Implements IFilterableStudent.Year
        Public Property Classe As String Implements IFilterableStudent.Classe
        Public Property StudentName As String Implements IFilterableStudent.StudentName
        Public Property SchoolName As String Implements IFilterableStudent.SchoolName
        Public Property Curriculum As String Implements IFilterableStudent.Curriculum
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property Number As String

        Public Sub New(year As String, idClass As Integer, classe As String, number As String, studentName As String, schoolName As String, idCurriculum As Integer, curriculum As String)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.Number = number
            Me.StudentName = studentName
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
        End Sub
    End Class

    ''' <summary>
    ''' An aggregate row for one discipline in one class. Percentages and counts arrive as
    ''' preformatted text, while NumAlunos is numeric.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaDiscipline
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property PercNegatives As String
        Public Property NumNegatives As String
        Public Property PerPositives As String
        Public Property NumPositives As String
        ''' <summary>
        ''' Maps string keys to integers. The constructor assigns the caller's dictionary directly,
        ''' so both share one instance.
        ''' </summary>
        Public Property LRates As Dictionary(Of String, Integer)

        Public Property NumAlunos As Integer

        Public Sub New(year As String, idClass As Integer, classe As String, schoolName As String, idCurriculum As Integer, curriculum As String, percNegatives As String, numNegatives As String, perPositives As String, numPositives As String, discipline As String, lRates As Dictionary(Of String, Integer), numAlunos As Integer)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.PercNegatives = percNegatives
            Me.NumNegatives = numNegatives
            Me.PerPositives = perPositives
            Me.NumPositives = numPositives
            Me.Discipline = discipline
            Me.LRates = lRates
            Me.NumAlunos = numAlunos
        End Sub
    End Class


    ''' <summary>
    ''' An aggregate row for one discipline at secondary level, with totals kept as integers and the
    ''' percentages and mean as text.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaDisciplinaSecundario
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property PerPositives As String
        Public Property NumPositives As String
        Public Property LRates As Dictionary(Of String, Integer)
        Public Property Media As String
        Public Property NumAlunos As Integer

        Public Property TotalAM As Integer
        Public Property TotalEF As Integer
        Public Property TotalTR As Integer

        Public Property Alinea As Integer
        Public Property TotalMT As Integer

        ''' <summary>
        ''' The constructor does not set these two fields. They stay Nothing until assigned
        ''' separately.
        ''' </summary>
        Public Property PerNegatives As String
        Public Property NumNegatives As String

        ''' <summary>
        ''' The alinea parameter is declared as String even though the property is Integer, and it
        ''' is converted below.
        ''' </summary>
        Public Sub New(year As String, idClass As Integer, classe As String, schoolName As String, idCurriculum As Integer, curriculum As String, perPositives As String, numPositives As String, discipline As String, lRates As Dictionary(Of String, Integer), media As String, numAlunos As Integer, totalAM As Integer, totalEF As Integer, totalTR As Integer, alinea As String, totalMT As Integer)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.PerPositives = perPositives
            Me.NumPositives = numPositives
            Me.Media = media
            Me.Discipline = discipline
            Me.LRates = lRates
            Me.NumAlunos = numAlunos

            Me.TotalAM = totalAM
            Me.TotalEF = totalEF
            Me.TotalTR = totalTR
            ' CInt parses the text under the current culture and rounds halves to even, so "3"
            ' gives 3 and "2.5" gives 2. Text that cannot be read as a number, the empty string
            ' included, makes CInt throw InvalidCastException, and construction fails.
            Me.Alinea = CInt(alinea)
            Me.TotalMT = totalMT
        End Sub
    End Class

    ''' <summary>
    ''' A per-teacher row for one discipline and class. Every statistic, the name included, is
    ''' passed in as ready-made text, and nothing is computed here.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaDocentes
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property PercNegatives As String
        Public Property MediaNegatives As String
        Public Property MaxPercNegatives As String
        Public Property MinPercNegatives As String
        Public Property Desvio As String
        Public Property NegativesLastYear As String
        Public Property Evolution As String
        Public Property NameDocente As String


        ''' <summary>
        ''' Unlike most rows here, this constructor takes the class name before the school and puts
        ''' iDCurriculum and idClass after discipline. Positional callers must follow this order.
        ''' </summary>
        Public Sub New(year As String, classe As String, schoolName As String, curriculum As String, discipline As String, iDCurriculum As Integer, idClass As Integer, percNegatives As String, mediaNegatives As String, maxPercNegatives As String, minPercNegatives As String, desvio As String, negativesLastYear As String, evolution As String, nameDocente As String)
            Me.Year = year
            Me.Classe = classe
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.IDCurriculum = iDCurriculum
            Me.IDClass = idClass
            Me.PercNegatives = percNegatives
            Me.MediaNegatives = mediaNegatives
            Me.MaxPercNegatives = maxPercNegatives
            Me.MinPercNegatives = minPercNegatives
            Me.Desvio = desvio
            Me.NegativesLastYear = negativesLastYear
            Me.Evolution = evolution
            Me.NameDocente = nameDocente
        End Sub
    End Class

    ''' <summary>
    ''' Collects the per-discipline rows for both levels and records which grade values have
    ''' appeared, in the order they were first registered.
    ''' </summary>
    Public Class LinhasEstatisticaGlobal
        Public Property ListaDisciplinas As New List(Of LinhaQuadroEstatisticaDiscipline)
        Public Property ListaDisciplinasSecundario As New List(Of LinhaQuadroEstatisticaDisciplinaSecundario)
        Private _NotasUsadas As New List(Of String)
        ''' <summary>
        ''' Only the reference is read-only. Callers get the live list itself, so they can still add
        ''' or remove entries and bypass the duplicate check in RegistarUsoDeNota.
        ''' </summary>
        Public ReadOnly Property NotasUsadas As List(Of String)
            Get
                Return _NotasUsadas
            End Get
        End Property

        ''' <summary>
        ''' Adds a grade only if it is not already present, which keeps the list free of duplicates
        ''' and in first-seen order. For example, registering "5", "3" and "5" leaves ["5", "3"].
        ''' Contains compares strings exactly and scans the whole list on each call.
        ''' </summary>
        Public Sub RegistarUsoDeNota(nota As String)
            If _NotasUsadas.Contains(nota) Then Return
            _NotasUsadas.Add(nota)
        End Sub
    End Class

    ''' <summary>
    ''' An abstract base that gathers the identifying fields shared by the statistic rows. Its
    ''' constructor fills all seven at once, and an instance exists only through a derived class.
    ''' </summary>
    Public MustInherit Class LinhaEstatistica
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Sub New(year As String, classe As String, schoolName As String, curriculum As String, discipline As String, idCurriculum As Integer, idClass As Integer)
            Me.Year = year
            Me.Classe = classe
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.IDCurriculum = idCurriculum
            Me.IDClass = idClass
        End Sub
    End Class


    ''' <summary>
    ''' An exam aggregate row for a discipline and class, pairing the mean internal grade with the
    ''' mean exam grade. IDYear is text kept separately from Year.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaExamesGlobalSecundario
        Public Property IDYear As String
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property MediaCif As String
        Public Property MediaExame As String
        Public Property NumAlunos As Integer
        Public Property TotalExames As String
        Public Property MediaAno As String


        ''' <summary>
        ''' Takes year before idYear, which is the reverse of the property order. Mixing up the two
        ''' positional strings would not be caught by the compiler.
        ''' </summary>
        Public Sub New(year As String, idYear As String, idClass As Integer, classe As String, schoolName As String, idCurriculum As Integer, curriculum As String, discipline As String, numAlunos As Integer, mediaExame As String, mediaCif As String, totalExames As String, mediaAno As String)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.MediaExame = mediaExame
            Me.NumAlunos = numAlunos
            Me.MediaCif = mediaCif
            Me.TotalExames = totalExames
            Me.MediaAno = mediaAno
            Me.IDYear = idYear
        End Sub
    End Class

    ''' <summary>
    ''' The same shape as the previous exam row, but it holds the third-period mean instead of the
    ''' internal grade mean and adds a national mean, all as text.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaExamesGlobalSecundarioExterno
        Public Property IDYear As String
        Public Property Year As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property Media3Periodo As String
        Public Property MediaExame As String
        Public Property NumAlunos As Integer
        Public Property TotalExames As String
        Public Property MediaAno As String
        Public Property MediaNacional As String


        ''' <summary>
        ''' Like the previous constructor, this takes year before idYear and appends mediaNacional
        ''' as the last parameter.
        ''' </summary>
        Public Sub New(year As String, idYear As String, idClass As Integer, classe As String, schoolName As String, idCurriculum As Integer, curriculum As String, discipline As String, numAlunos As Integer, mediaExame As String, media3Periodo As String, totalExames As String, mediaAno As String, mediaNacional As String)
            Me.Year = year
            Me.Classe = classe
            Me.IDClass = idClass
            Me.IDCurriculum = idCurriculum
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.MediaExame = mediaExame
            Me.NumAlunos = numAlunos
            Me.Media3Periodo = media3Periodo
            Me.TotalExames = totalExames
            Me.MediaAno = mediaAno
            Me.IDYear = idYear
            Me.MediaNacional = mediaNacional
        End Sub
    End Class

    ''' <summary>
    ''' A per-student exam row holding the student's internal grade and exam grade, alongside the
    ''' class and year exam means.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaExamesAlunoSecundario
        Public Property IDYear As String
        Public Property Year As String
        Public Property Student As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property Cif As String
        Public Property Exame As String
        Public Property MediaExameTurma As String
        Public Property MediaExameAno As String


        ''' <summary>
        ''' Takes iDYear first and student after classe. The curriculum id parameter is spelled
        ''' idurriculum and is stored in IDCurriculum.
        ''' </summary>
        Public Sub New(iDYear As String, year As String, classe As String, student As String, schoolName As String, curriculum As String, discipline As String, idurriculum As Integer, idClass As Integer, cif As String, exame As String, mediaExameTurma As String, mediaExameAno As String)
            Me.IDYear = iDYear
            Me.Year = year
            Me.Classe = classe
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.IDCurriculum = idurriculum
            Me.IDClass = idClass
            Me.Cif = cif
            Me.Exame = exame
            Me.MediaExameTurma = mediaExameTurma
            Me.MediaExameAno = mediaExameAno
            Me.Student = student
        End Sub
    End Class

    ''' <summary>
    ''' A per-student exam row comparing the third-period grade with the exam, the class and year
    ''' means, and an external exam mean.
    ''' </summary>
    Public Class LinhaQuadroEstatisticaExamesAnalogoAlunoSecundario
        Public Property IDYear As String
        Public Property Year As String
        Public Property Student As String
        Public Property Classe As String
        Public Property SchoolName As String
        Public Property Curriculum As String
        Public Property Discipline As String
        Public Property IDCurriculum As Integer
        Public Property IDClass As Integer
        Public Property TerceiroPeriodo As String
        Public Property Exame As String
        Public Property MediaExameTurma As String
        Public Property MediaExameAno As String
        Public Property MediaExameExterno As String


        ''' <summary>
        ''' The notaTerceiroPeriodo parameter is stored in TerceiroPeriodo. Its parameter order
        ''' otherwise matches LinhaQuadroEstatisticaExamesAlunoSecundario, with mediaExameExterno
        ''' added at the end.
        ''' </summary>
        Public Sub New(iDYear As String, year As String, classe As String, student As String, schoolName As String, curriculum As String, discipline As String, idurriculum As Integer, idClass As Integer, notaTerceiroPeriodo As String, exame As String, mediaExameTurma As String, mediaExameAno As String, mediaExameExterno As String)
            Me.IDYear = iDYear
            Me.Year = year
            Me.Classe = classe
            Me.SchoolName = schoolName
            Me.Curriculum = curriculum
            Me.Discipline = discipline
            Me.IDCurriculum = idurriculum
            Me.IDClass = idClass
            Me.TerceiroPeriodo = notaTerceiroPeriodo
            Me.Exame = exame
            Me.MediaExameTurma = mediaExameTurma
            Me.MediaExameAno = mediaExameAno
            Me.Student = student
            Me.MediaExameExterno = mediaExameExterno
        End Sub
    End Class

#Region "Interface"
    ''' <summary>
    ''' The common shape of the per-student rows (Rates, LinhaQuadroEstatisticaExcelence and
    ''' LinhaQuadroEstatisticaAproveitamento). Filtering can work on these five text fields without
    ''' knowing the concrete row type. It exposes no ids and no student number.
    ''' </summary>
    Public Interface IFilterableStudent
        Property Year As String
        Property Classe As String
        Property StudentName As String
        Property SchoolName As String
        Property Curriculum As String

    End Interface

#End Region

End Class
