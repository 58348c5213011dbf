Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Vocacional

    ''' <summary>
    ''' A student's qualifications in the vocational courses (D_HabilitacaoVocacional of the Identificacao database), with
    ''' their subjects and the modules' grades (D_HabilitacaoVocacionalModulo, by Fk_HabilitacaoVocacionalDisciplina).
    ''' </summary>
    Public Class HabilitacaoService

        ''' <summary>
        ''' One module grade as stored in HabilitacaoVocacionalModulo; the grade is text, and
        ''' DataNotaModulo is Nothing when the source row has no date.
        ''' </summary>
        Public Class ModuloHabilitacao
            Public Property NomeModulo As String
            Public Property NotaModulo As String
            Public Property DataNotaModulo As Date?
        End Class

        ''' <summary>
        ''' Id is the key of the D_HabilitacaoVocacionalDisciplina row, and GetHabilitacao uses it
        ''' to fetch the subject's modules; NomeDisciplina is the stored name or, when that is
        ''' blank, the subject's full name.
        ''' </summary>
        Public Class DisciplinaHabilitacao
            Public Property Id As Integer
            Public Property FK_Disciplina As Integer
            Public Property NomeDisciplina As String
            Public Property Modulos As New List(Of ModuloHabilitacao)
        End Class

        ''' <summary>
        ''' Keys and Paf are copied from the DALIDENT.HabilitacaoVocacional row; Disciplinas is
        ''' filled afterwards and sorted by name.
        ''' </summary>
        Public Class Habilitacao
            Public Property Id As Integer
            Public Property FK_Aluno As Integer
            Public Property FK_Curso As Integer
            ''' <summary>The school year (its first calendar year) of the completion date; 0 when not completed.</summary>
            Public Property AnoLectivoConclusaoTermo As Integer
            Public Property Paf As String
            Public Property Disciplinas As New List(Of DisciplinaHabilitacao)
        End Class

        ' The subjects' table of the qualification, which the module lines point at (Fk_HabilitacaoVocacionalDisciplina), is in no
        ' file: D_HabilitacaoVocacionalDisciplina of the same database, created when missing with the columns read here.
        Private Const SQL_TABELA_DISCIPLINAS As String =
            "IF OBJECT_ID('D_HabilitacaoVocacionalDisciplina') IS NULL CREATE TABLE D_HabilitacaoVocacionalDisciplina (" &
            "PK_HabilitacaoVocacionalDisciplina INT IDENTITY(1,1) PRIMARY KEY, FK_HabilitacaoVocacional INT NOT NULL, FK_Disciplina INT NULL, NomeDisciplina NVARCHAR(250) NULL); "

        ''' <summary>The student's qualifications in the course, each with its subjects (by name) and their modules (in module order).</summary>
        Public Function GetHabilitacao(pkAluno As Integer, pkCursoVocacional As Integer) As List(Of Habilitacao)
            ' These are all the student's qualifications in the course, and res keeps the order in
            ' which the database returns them.
            Dim habs = DALIDENT.DB.Select().From(DALIDENT.HabilitacaoVocacional.Schema).
                Where(DALIDENT.HabilitacaoVocacional.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                And(DALIDENT.HabilitacaoVocacional.Columns.Fk_Curso).IsEqualTo(pkCursoVocacional).
                ExecuteTypedList(Of DALIDENT.HabilitacaoVocacional)()
            Dim res As New List(Of Habilitacao)
            For Each h In habs
                ' The school year begins in September. A completion in month 10 of year Y gives Y,
                ' and one in month 6 of year Y gives Y-1. Having no date, or a date whose year is
                ' not after 1900, gives 0.
                Dim hab As New Habilitacao With {.Id = h.Pk_HabilitacaoVocacional, .FK_Aluno = h.Fk_Aluno, .FK_Curso = h.Fk_Curso, .Paf = h.Paf,
                                                 .AnoLectivoConclusaoTermo = If(h.DataConclusaoHasValue AndAlso h.DataConclusao.Year > 1900,
                                                                                If(h.DataConclusao.Month >= 9, h.DataConclusao.Year, h.DataConclusao.Year - 1), 0)}
                ' The batch runs the create-if-missing statement before its SELECT on every call,
                ' so the SELECT also works where the table does not exist yet, and it then returns
                ' no rows. @h is bound to the qualification's key, with one query per
                ' qualification.
                Dim disciplinas = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                                                     SQL_TABELA_DISCIPLINAS & "SELECT PK_HabilitacaoVocacionalDisciplina, FK_Disciplina, NomeDisciplina FROM D_HabilitacaoVocacionalDisciplina WHERE FK_HabilitacaoVocacional = @h",
                                                     MilaLia.Core.SQL.Parameter(Of Integer)("h", h.Pk_HabilitacaoVocacional))
                For Each r As DataRow In disciplinas.Rows
                    Dim d As New DisciplinaHabilitacao With {.Id = r.Try("PK_HabilitacaoVocacionalDisciplina", 0), .FK_Disciplina = r.Try("FK_Disciplina", 0), .NomeDisciplina = r.Try("NomeDisciplina", "")}
                    ' When the stored name is blank but a subject key is set, the name comes from
                    ' the basic-education Disciplina.NomeExtenso. A row with neither keeps an
                    ' empty name.
                    If String.IsNullOrWhiteSpace(d.NomeDisciplina) AndAlso d.FK_Disciplina > 0 Then d.NomeDisciplina = New DALENSINOBASICO.Disciplina(d.FK_Disciplina).NomeExtenso
                    ' The modules are queried once per subject row, so the number of round trips
                    ' grows with the qualifications times their subjects.
                    Dim modulos = DALIDENT.DB.Select().From(DALIDENT.HabilitacaoVocacionalModulo.Schema).
                        Where(DALIDENT.HabilitacaoVocacionalModulo.Columns.Fk_HabilitacaoVocacionalDisciplina).IsEqualTo(d.Id).
                        ExecuteTypedList(Of DALIDENT.HabilitacaoVocacionalModulo)()
                    ' Modules are ordered by Fk_Modulo, not by name. CType to Date? lets the If
                    ' keep Nothing for a missing date instead of turning it into a default Date.
                    d.Modulos = modulos.OrderBy(Function(m) m.Fk_Modulo).Select(Function(m) New ModuloHabilitacao With {
                        .NomeModulo = m.NomeModulo, .NotaModulo = m.NotaModulo,
                        .DataNotaModulo = If(m.DataNotaModuloHasValue, CType(m.DataNotaModulo, Date?), Nothing)}).ToList()
                    hab.Disciplinas.Add(d)
                Next
                ' The subjects are sorted only after all of them are added; under the default
                ' comparer an empty name sorts before any other.
                hab.Disciplinas = hab.Disciplinas.OrderBy(Function(x) x.NomeDisciplina).ToList()
                res.Add(hab)
            Next
            Return res
        End Function

    End Class
End Namespace
