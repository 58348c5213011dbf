Namespace Entities

    ''' <summary>
    ''' A student as enrolled in one class of the year, with parents, guardian, enrolment and the
    ''' disciplines with their grades, absences and behaviour records.
    ''' </summary>
    Public Class Student

        ''' <summary>
        ''' Student data for one class of the year; DataWareHouseTurmaDec reads these students to
        ''' gather class and discipline statistics, going through Matricula, Disciplinas and each
        ''' discipline's grades.
        ''' </summary>
        Public Property ID As Integer
        Public Property Processo As String
        Public Property Nome As String
        Public Property Sexo As GenderEnum
        Public Property Nacionalidade As String
        Public Property FreguesiaNat As String
        Public Property ConcelhoNat As String
        Public Property FreguesiaResi As String
        Public Property ConcelhoResi As String
        Public Property Morada As String
        Public Property CP4 As Integer
        Public Property CP3 As Integer
        ''' <summary>
        ''' Held as text although the constructor takes an Integer; CStr writes its decimal digits
        ''' with no padding, so 123456789 is stored as "123456789".
        ''' </summary>
        Public Property Nif As String
        Public Property Number As String
        Public Property Nascimento As Date
        Public Property Naturalidade As String
        Public Property LocalidadeCP As String
        Public Property NElementosAgregado As Integer
        Public Property DocIdent As String
        Public Property IdTipoDocIdent As Integer
        Public Property FreguesiaResiCodMisi As String
        ''' <summary>
        ''' The constructor leaves this at Nenhum (0). ContaFaltas passes it to
        ''' AcademicYear.GetPeriod, which treats Nenhum like Periodos and maps P1 to P3 onto the
        ''' terms.
        ''' </summary>
        Public Property Organizacao As TipoOrganizacao

        ''' <summary>
        ''' The constructor fills all three parents with empty Parent objects, so reading their
        ''' fields needs no Nothing check. AddFather, AddMother and AddEncarregadoDeEducacao each
        ''' replace the whole object.
        ''' </summary>
        Public Property Pai As Parent
        Public Property Mae As Parent
        Public Property EncEdu As Parent
        Public Property EncEduParentesco As String
        ''' <summary>
        ''' Stays Nothing until AddRegistration runs. DataWareHouseTurmaDec skips students without
        ''' one, and Nivel returns 0 for them.
        ''' </summary>
        Public Property Matricula As Registration
        ''' <summary>
        ''' Filled only by AddDiscipline, which does not check for duplicates. Several entries may
        ''' share one name, and the grade and absence queries below go through all of them.
        ''' </summary>
        Public Property Disciplinas As New List(Of MatriculaDisciplina)

        ''' <summary>
        ''' Parents start empty, Matricula starts as Nothing and Disciplinas starts as an empty
        ''' list; Organizacao is not a parameter here.
        ''' </summary>
        Public Sub New(id As Integer, processo As String, nome As String, sexo As GenderEnum, nacionalidade As String,
                       freguesiaNat As String, concelhoNat As String, freguesiaResi As String, concelhoResi As String,
                       morada As String, cp4 As Integer, cp3 As Integer, nif As Integer, number As String, nascimento As Date,
                       naturalidade As String, localidadeCP As String, nElementosAgregado As Integer, docIdent As String,
                       idTipoDocIdent As Integer, freguesiaResiCodMisi As String)
            Me.ID = id
            Me.Processo = processo
            Me.Nome = nome
            Me.Sexo = sexo
            Me.Nacionalidade = nacionalidade
            Me.FreguesiaNat = freguesiaNat
            Me.ConcelhoNat = concelhoNat
            Me.FreguesiaResi = freguesiaResi
            Me.ConcelhoResi = concelhoResi
            Me.Morada = morada
            Me.CP4 = cp4
            Me.CP3 = cp3
            Me.Nif = CStr(nif)
            Me.Number = number
            Me.Nascimento = nascimento
            Me.Naturalidade = naturalidade
            Me.LocalidadeCP = localidadeCP
            Me.NElementosAgregado = nElementosAgregado
            Me.DocIdent = docIdent
            Me.IdTipoDocIdent = idTipoDocIdent
            Me.FreguesiaResiCodMisi = freguesiaResiCodMisi
            ' A parameterless Parent gets Habilitacao NDA (13) rather than the enum's 0, which is
            ' NS.
            Pai = New Parent()
            Mae = New Parent()
            EncEdu = New Parent()
        End Sub

        ''' <summary>The level of the enrolment (its NivelID), 0 without one.</summary>
        Public ReadOnly Property Nivel As Integer
            Get
                ' Returns NivelID, not LevelID. DataWareHouseTurmaDec matches the school year
                ' through Matricula.LevelID, so this value plays no part in that filter.
                Return If(Matricula Is Nothing, 0, Matricula.NivelID)
            End Get
        End Property

        ''' <summary>
        ''' Replaces Pai entirely, so every field, including ones left blank here, overwrites the
        ''' earlier father's data.
        ''' </summary>
        Public Sub AddFather(nome As String, sexo As GenderEnum, habilitacao As HabEnum, nacionalidade As String, codigoProfissao As String,
                             docIdent As String, morada As String, freguesia As String, concelho As String, distrito As String,
                             cp4 As Integer, cp3 As Integer, nif As Integer, idSituacaoEmprego As Integer, naturalidade As String,
                             localidadeCP As String, nascimento As Date, email As String)
            Pai = New Parent(nome, sexo, habilitacao, nacionalidade, codigoProfissao, docIdent, morada, freguesia, concelho, distrito,
                             cp4, cp3, nif, idSituacaoEmprego, naturalidade, localidadeCP, nascimento, email)
        End Sub

        Public Sub AddMother(nome As String, sexo As GenderEnum, habilitacao As HabEnum, nacionalidade As String, codigoProfissao As String,
                             docIdent As String, morada As String, freguesia As String, concelho As String, distrito As String,
                             cp4 As Integer, cp3 As Integer, nif As Integer, idSituacaoEmprego As Integer, naturalidade As String,
                             localidadeCP As String, nascimento As Date, email As String)
            Mae = New Parent(nome, sexo, habilitacao, nacionalidade, codigoProfissao, docIdent, morada, freguesia, concelho, distrito,
                             cp4, cp3, nif, idSituacaoEmprego, naturalidade, localidadeCP, nascimento, email)
        End Sub

        ''' <summary>The guardian, with the relationship to the student (parentesco) and the parish code.</summary>
        Public Sub AddEncarregadoDeEducacao(nome As String, sexo As GenderEnum, habilitacao As HabEnum, nacionalidade As String, codigoProfissao As String,
                                            docIdent As String, morada As String, freguesia As String, concelho As String, distrito As String,
                                            cp4 As Integer, cp3 As Integer, nif As Integer, idSituacaoEmprego As Integer, naturalidade As String,
                                            localidadeCP As String, parentesco As String, nascimento As Date, freguesiaResiCodMisi As String)
            ' The guardian's Email is always "". FreguesiaResiCodMisi is set through the object
            ' initializer because the Parent constructor has no parameter for it.
            EncEdu = New Parent(nome, sexo, habilitacao, nacionalidade, codigoProfissao, docIdent, morada, freguesia, concelho, distrito,
                                cp4, cp3, nif, idSituacaoEmprego, naturalidade, localidadeCP, nascimento, "") With {.FreguesiaResiCodMisi = freguesiaResiCodMisi}
            ' Stored on the student, not on the Parent, so it stays when EncEdu is replaced by
            ' other means.
            EncEduParentesco = parentesco
        End Sub

        ''' <summary>
        ''' Calling this again replaces the whole registration.
        ''' </summary>
        Public Sub AddRegistration(situation As RegistrationSituationEnum, situationDate As Date, registrationDate As Date, levelID As Integer,
                                   classID As Integer, className As String, school As String, nivelID As Integer, curriculumID As Integer,
                                   curriculum As String, aproved As Boolean, hasComputer As Boolean, hasInternet As Boolean, escalaoAse As String,
                                   tipo As TipoEnsino, nee As Boolean, cei As Boolean, misi As Boolean, pief As Boolean, pca As Boolean,
                                   reduzTurma As Boolean, usaTransporte As Boolean, escalaoAbonoFamilia As Integer, ensinoArticulado As Boolean,
                                   aec As Boolean, numeroNaTurma As Integer)
            ' classID becomes the string IDClasse, so class 42 is stored as "42". This is the form
            ' DataWareHouseTurmaDec compares against the string Classe.ID. Ordem is not set here
            ' and stays 0.
            Matricula = New Registration With {
                .Situation = situation, .SituationDate = situationDate, .RegistrationDate = registrationDate, .LevelID = levelID,
                .IDClasse = CStr(classID), .NomeClasse = className, .Escola = school, .NivelID = nivelID, .CurriculumID = curriculumID,
                .Curriculum = curriculum, .Aproved = aproved, .HasComputer = hasComputer, .HasInternet = hasInternet,
                .EscalaoAse = escalaoAse, .Tipo = tipo, .NEE = nee, .CEI = cei, .MISI = misi, .PIEF = pief, .PCA = pca,
                .ReduzTurma = reduzTurma, .UsaTransporte = usaTransporte, .EscalaoAbonoFamilia = escalaoAbonoFamilia,
                .EnsinoArticulado = ensinoArticulado, .AEC = aec, .NumeroNaTurma = numeroNaTurma}
        End Sub

        ''' <summary>
        ''' Adds the given instance itself to the list.
        ''' </summary>
        Public Sub AddDiscipline(discipline As MatriculaDisciplina)
            Disciplinas.Add(discipline)
        End Sub

        ''' <summary>The numeric grade of the discipline of that name in the period; 0 when there is none.</summary>
        Public Function GetDisciplineRate(period As PeriodsEnum, discipline As String) As Double
            ' Entries whose grade GetRate cannot turn into a number are skipped, and the next
            ' entry with the same name is tried. Names are compared exactly.
            For Each d In Disciplinas.Where(Function(x) x.Nome = discipline)
                Dim value = d.GetRate(period)
                If value.HasValue Then Return value.Value
            Next
            ' A missing grade gives the same 0 as a numeric grade of 0.
            Return 0
        End Function

        ''' <summary>
        ''' The grades of the period, one per discipline that has one. With onlyNumeric, grades that are
        ''' not numbers are left out; otherwise they count as 0.
        ''' </summary>
        Public Function RatesToDoubleArray(period As PeriodsEnum, onlyNumeric As Boolean) As Double()
            ' One slot per discipline with a non-empty grade, in Disciplinas order. For example,
            ' grades 14, one that RateToDouble gives no value for, and none at all give [14] with
            ' onlyNumeric and [14, 0] without it.
            Dim result As New List(Of Double)
            For Each d In Disciplinas
                Dim nota = d.GetEvaluation(period)
                ' GetEvaluation already skips notes whose grade and alinea are both empty, so such
                ' notes add nothing here either.
                If nota Is Nothing Then Continue For
                Dim value = Utils.RateToDouble(nota.Classification)
                If value.HasValue Then
                    result.Add(value.Value)
                ElseIf Not onlyNumeric Then
                    result.Add(0)
                End If
            Next
            Return result.ToArray()
        End Function

        ''' <summary>The average of the student's numeric grades in the period; 0 when there are none.</summary>
        Public Function MediaAluno(period As PeriodsEnum) As Double
            ' Uses onlyNumeric, so qualitative grades do not pull the average down. For example,
            ' 12, 15 and one qualitative grade average 13.5.
            Dim rates = RatesToDoubleArray(period, True)
            ' The length check is needed because Average throws InvalidOperationException on an
            ' empty sequence.
            Return If(rates.Length = 0, 0, rates.Average())
        End Function

        ''' <summary>Whether any discipline has a grade in the period that is not positive.</summary>
        Public Function ComNegativas(period As PeriodsEnum) As Boolean
            ' A discipline without a grade in the period does not count. A grade counts as
            ' negative by its Positive flag alone, whatever its Classification holds.
            Return Disciplinas.Any(Function(d)
                                       Dim nota = d.GetEvaluation(period)
                                       Return nota IsNot Nothing AndAlso Not nota.Positive
                                   End Function)
        End Function

        ''' <summary>
        ''' The absences of the given types in the given disciplines (all when none are given) that fall in
        ''' the period's dates under the student's organisation; wholeYear counts the whole year instead.
        ''' </summary>
        Public Function ContaFaltas(period As PeriodsEnum, types As AbsenceTypeEnum(), disciplines As String(), year As AcademicYear, wholeYear As Boolean) As Integer
            ' Left as Nothing when wholeYear is set; the filter below reads Nothing as no date
            ' limit.
            Dim dates As AcademicYear.PeriodDate = Nothing
            If Not wholeYear Then
                ' Without a year or a matching period, the result is 0 rather than a count over
                ' the whole year. For example, P3 under Semestres gets Nothing from GetPeriod.
                If year Is Nothing Then Return 0
                dates = year.GetPeriod(period, Organizacao)
                If dates Is Nothing Then Return 0
            End If
            Dim total = 0
            For Each d In Disciplinas
                ' A disciplines array that is Nothing or empty means every discipline. Names must
                ' match exactly.
                If disciplines IsNot Nothing AndAlso disciplines.Length > 0 AndAlso Not disciplines.Contains(d.Nome) Then Continue For
                ' A types array that is Nothing means every absence type. PeriodDate.Contains
                ' compares calendar days with both ends included, so an absence at 14:00 on the
                ' period's last day is counted.
                total += d.Faltas.Where(Function(f) (types Is Nothing OrElse types.Contains(f.Type)) AndAlso
                                                   (dates Is Nothing OrElse dates.Contains(f.Day))).Count()
            Next
            Return total
        End Function

    End Class

    ''' <summary>
    ''' A parent or the guardian.
    ''' </summary>
    Public Class Parent
        ''' <summary>
        ''' A father, mother or guardian as built by Student's Add methods, or an empty placeholder.
        ''' </summary>
        Public Property Nome As String
        Public Property Sexo As GenderEnum
        Public Property Habilitacao As HabEnum
        Public Property Nacionalidade As String
        Public Property CodigoProfissao As String
        Public Property Morada As String
        Public Property DocIdent As String
        Public Property Freguesia As String
        ''' <summary>
        ''' Only AddEncarregadoDeEducacao fills this; the constructors leave it Nothing.
        ''' </summary>
        Public Property FreguesiaResiCodMisi As String
        Public Property Concelho As String
        Public Property Distrito As String
        Public Property CP4 As Integer
        Public Property CP3 As Integer
        ''' <summary>
        ''' An Integer here, while Student.Nif is a String.
        ''' </summary>
        Public Property Nif As Integer
        Public Property IdSituacaoEmprego As Integer
        Public Property Naturalidade As String
        Public Property LocalidadeCP As String
        Public Property Nascimento As Date
        Public Property Email As String

        ''' <summary>
        ''' Used for the placeholders that Student's constructor creates.
        ''' </summary>
        Public Sub New()
            Habilitacao = HabEnum.NDA
        End Sub

        ''' <summary>
        ''' The arguments are copied one by one; FreguesiaResiCodMisi is not among them.
        ''' </summary>
        Public Sub New(nome As String, sexo As GenderEnum, habilitacao As HabEnum, nacionalidade As String, codigoProfissao As String,
                       docIdent As String, morada As String, freguesia As String, concelho As String, distrito As String,
                       cp4 As Integer, cp3 As Integer, nif As Integer, idSituacaoEmprego As Integer, naturalidade As String,
                       localidadeCP As String, nascimento As Date, email As String)
            Me.Nome = nome
            Me.Sexo = sexo
            Me.Habilitacao = habilitacao
            Me.Nacionalidade = nacionalidade
            Me.CodigoProfissao = codigoProfissao
            Me.Morada = morada
            Me.DocIdent = docIdent
            Me.Freguesia = freguesia
            Me.Concelho = concelho
            Me.Distrito = distrito
            Me.CP4 = cp4
            Me.CP3 = cp3
            Me.Nif = nif
            Me.IdSituacaoEmprego = idSituacaoEmprego
            Me.Naturalidade = naturalidade
            Me.LocalidadeCP = localidadeCP
            Me.Nascimento = nascimento
            Me.Email = email
        End Sub
    End Class

    ''' <summary>
    ''' A student's enrolment in a class.
    ''' </summary>
    Public Class Registration
        ''' <summary>
        ''' Filled by Student.AddRegistration.
        ''' </summary>
        Public Property Situation As RegistrationSituationEnum
        Public Property SituationDate As Date
        Public Property RegistrationDate As Date
        ''' <summary>
        ''' The school year ID. DataWareHouseTurmaDec.Alunos compares it with LevelEnum.ID to choose
        ''' a year's students.
        ''' </summary>
        Public Property LevelID As Integer
        ''' <summary>
        ''' The class ID as text. The DataWareHouseTurmaDec queries match it against Classe.ID and
        ''' their turmaID argument.
        ''' </summary>
        Public Property IDClasse As String
        Public Property NomeClasse As String
        ''' <summary>
        ''' The student's number in the class.
        ''' </summary>
        Public Property Ordem As Integer
        Public Property Escola As String
        ''' <summary>
        ''' Separate from LevelID; Student.Nivel exposes this value.
        ''' </summary>
        Public Property NivelID As Integer
        Public Property CurriculumID As Integer
        Public Property Curriculum As String
        Public Property Aproved As Boolean
        Public Property HasComputer As Boolean
        Public Property HasInternet As Boolean
        Public Property EscalaoAse As String
        ''' <summary>
        ''' Must equal the TipoEnsino passed to the DataWareHouseTurmaDec queries for the student to
        ''' be counted. Members that are aliases share one value, so Basico and Regular match each
        ''' other.
        ''' </summary>
        Public Property Tipo As TipoEnsino
        Public Property NEE As Boolean
        Public Property CEI As Boolean
        Public Property MISI As Boolean
        Public Property PIEF As Boolean
        Public Property PCA As Boolean
        Public Property ReduzTurma As Boolean
        Public Property UsaTransporte As Boolean
        Public Property EscalaoAbonoFamilia As Integer
        Public Property EnsinoArticulado As Boolean
        Public Property AEC As Boolean
        ''' <summary>
        ''' AddRegistration fills this from numeroNaTurma but leaves Ordem at 0, so the two can
        ''' differ.
        ''' </summary>
        Public Property NumeroNaTurma As Integer

        ''' <summary>The school year of the enrolment.</summary>
        Public ReadOnly Property Level As LevelEnum
            Get
                ' Worked out from LevelID on every read rather than stored, so changing LevelID
                ' changes it.
                Return LevelEnum.GetLevelByID(LevelID)
            End Get
        End Property
    End Class

End Namespace
