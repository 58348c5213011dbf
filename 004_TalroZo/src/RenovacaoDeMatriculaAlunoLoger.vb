' Keeps the enrolment-renewal requests submitted for one student in one school year, split into a
' general list and separate lists for the 9th, 10th and 12th year forms, and turns any single
' request into a flat ReportView for printing. The constructor reloads stored state by key. Each
' Add overload stamps the request with its next year and a serial number from a shared year-level
' logger, then persists the whole record. The shared GetModel overloads read those stamped values
' back, together with student data looked up through HelperMatriculasEletronicas. Construct an
' instance before calling Add, because Add depends on the shared logger that the constructor sets.
Imports TalroZo.DTOConsultas
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Public Class RenovacaoDeMatriculaAlunoLoger


    ''' <summary>
    ''' Shared by every instance and only assigned in the constructor, so GetNextID and Save in the
    ''' Add methods use the logger for the school year of the most recently constructed instance,
    ''' not necessarily this one's.
    ''' </summary>
    Private Shared RenovacaoGlobal As RenovacaoDeMatriculaLoger

    ''' <summary>
    ''' Joins the type name, student id and school year into the persistence key; for example,
    ''' student 57 in year 2014 gives RenovacaoDeMatriculaAlunoLoger#57#2014.
    ''' </summary>
    Private Const Separator = "#"

    Public Sub New(ByVal idAluno As Integer, ByVal anoLetivo As Integer)
        RenovacaoGlobal = New RenovacaoDeMatriculaLoger(anoLetivo)
        ' IDAluno and AnoLetivo must be set before GetKey runs, because the lookup key is built
        ' from them.
        Me.IDAluno = idAluno
        Me.AnoLetivo = anoLetivo

        ' Loads any record previously saved under this student's key; when none is found, the four
        ' lists keep their empty initial values, so a new student starts with no requests.
        Dim current = NewModelPersistence.DeSerializeModel(Of RenovacaoDeMatriculaAlunoLoger)(Me.GetKey())

        If current IsNot Nothing Then
            ' Only the lists are copied from the loaded record; the id and year stay as passed,
            ' and they match the key used for the lookup.
            Me.ListaRenovacao = current.ListaRenovacao
            Me.ListaRenovacaoNonoAno = current.ListaRenovacaoNonoAno
            Me.ListaRenovacaoDecimoAno = current.ListaRenovacaoDecimoAno
            Me.ListaRenovacaoDecimoSegundoAno = current.ListaRenovacaoDecimoSegundoAno
        End If
    End Sub

#Region "Propriedades"

    ' ID do Aluno
    Property IDAluno As Integer

    ' Ano Letivo:
    ' Ex: 2014 para o ano letivo 2014/2015
    Property AnoLetivo As Integer

    ' Lista de pedidos de renovação
    Property ListaRenovacao As List(Of DTORenovacaoMatricula) = New List(Of DTORenovacaoMatricula)

    'Lista de pedidos de renovacao para 9º ano

    Property ListaRenovacaoNonoAno As List(Of DTORenovacaoMatricula9) = New List(Of DTORenovacaoMatricula9)

    'Lista de pedidos de renovacao para 10º ano

    Property ListaRenovacaoDecimoAno As List(Of DTORenovacaoMatricula10) = New List(Of DTORenovacaoMatricula10)

    'Lista de pedidos de renovacao para 12º ano

    Property ListaRenovacaoDecimoSegundoAno As List(Of DTORenovacaoMatricula12) = New List(Of DTORenovacaoMatricula12)

#End Region

#Region "Salvar"

    ''' <summary>
    ''' Chave do modelo de dados salvo
    ''' </summary>
    Private Function GetKey() As String
        ' Integers are concatenated with & into text, giving one key per runtime type, student and
        ' year; changing this format would stop the constructor from finding records saved under
        ' the old one.
        Return [GetType]().Name & Separator & IDAluno & Separator & AnoLetivo
    End Function

    ''' <summary>
    ''' Salvar o loger
    ''' </summary>
    Private Sub Save()
        ' Persists all four lists under the same key the constructor reads, then calls Save on the
        ' shared year-level logger whose GetNextID the Add method has just used.
        NewModelPersistence.SerializeModel(Of RenovacaoDeMatriculaAlunoLoger)(Me, GetKey())
        RenovacaoGlobal.Save()
    End Sub
#End Region

#Region "Novas Funções"
    ''' <summary>
    ''' Builds the printable view for a general renewal request from the DTO plus identity data
    ''' looked up by the enrolment key FK_Matricula; it reads NumeroDeSerie and NextAno, which Add
    ''' writes onto the DTO before storing it.
    ''' </summary>
    Shared Function GetModel(ByVal dto As DTORenovacaoMatricula) As ReportView

        Dim stud = New ReportView()

        Dim identAluno = HelperMatriculasEletronicas.IdentAluno(dto.FK_Matricula)

        Dim DecoratedData As New RenovacaoDecorator(dto)

        Dim ServiceAluno = New GLOBAL_.AlunoService

        stud.NomeAluno = identAluno.Nome
        ' Missing parent names print as "na" rather than blank.
        stud.NomePai = If(identAluno.Pai Is Nothing, "na", identAluno.Pai)
        stud.NomeMae = If(identAluno.Mae Is Nothing, "na", identAluno.Mae)
        ' The reference combines the student's process number with the serial assigned in Add; for
        ' example, process 1234 and serial 56 give "1234 - 56".
        stud.Referencia = identAluno.NumeroProcesso & " - " & dto.NumeroDeSerie
        stud.DataNascimento = identAluno.Nascimento

        stud.Concelho = HelperMatriculasEletronicas.Conselho(identAluno.Id_Naturalidade)
        stud.Freguesia = HelperMatriculasEletronicas.Freguesia(identAluno.Id_Naturalidade)
        stud.MudarDeEscola = dto.MudarEscola
        stud.Escola1 = dto.MudarEscola1
        stud.Escola2 = dto.MudarEscola2
        stud.Escola3 = dto.MudarEscola3
        stud.Escola4 = dto.MudarEscola4
        stud.Escola5 = dto.MudarEscola5
        stud.Data = dto.DataAlteracao
        ' The report shows the year after the stored one: AnoLectivo 2014 yields "2015/2016".
        stud.AnoLectivoCorrente = (dto.AnoLectivo + 1) & "/" & (dto.AnoLectivo + 2)
        ' A student who passes (Transita) is shown in the computed next year, otherwise in the
        ' current class year; for example, Transita with NextAno 8 gives "8º Ano", and without it
        ' AnoTurma 7 gives "7º Ano".
        stud.Ano = If(dto.Transita, dto.NextAno, dto.AnoTurma) & "º Ano"
        ' The text embeds Ano with a leading space, e.g. " no 8º Ano de escolaridade".
        stud.CicloEnsino = " no {0} de escolaridade".FormatWith(stud.Ano)
        stud.TemIrmaosNaEscola = dto.TemIrmaosNaEscola
        stud.EscolaIrmao = dto.EscolaIrmao
        stud.NomeIrmao = dto.NomeIrmao
        stud.AnoIrmao = dto.AnoEscolaridadeIrmao
        stud.IdadeIrmao = dto.IdadeIrmao

        ' Both religion flags are derived from the same two DTO fields; the free-text confession
        ' name is printed only in the other-confession case.
        stud.MoralCatolica = HelperMatriculasEletronicas.MoralCatolica(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.MoralOutraConfissao = HelperMatriculasEletronicas.MoralOutraConfissao(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.NomeMoral = If(stud.MoralOutraConfissao, dto.MudarEscola_MoralNome, "")

        ' Foreign language names are resolved from ids; only this general form fills them, and the
        ' grade-specific forms leave LEI and LEII at their empty defaults.
        stud.LEI = HelperMatriculasEletronicas.NomeDisciplina(dto.MudarEscola_LEI)
        stud.LEII = HelperMatriculasEletronicas.NomeDisciplina(dto.MudarEscola_LEII)

        ' This form shows the sibling and religion sections. It shows languages unless the helper
        ' suppresses them for this enrolment, and it hides the intended-course section with an
        ' empty course.
        stud.SuprimeIrmaos = False
        stud.SuprimeMoral = False
        stud.SuprimeLinguas = HelperMatriculasEletronicas.SuprimeSeccaoLinguasEstrangeiras(dto.FK_Matricula)
        stud.SuprimeCursoPretendido = True
        stud.CursoPretendido = ""
        Return stud
    End Function

    ''' <summary>
    ''' Appends a general request and persists the record. It returns False without saving when the
    ''' request's DataAlteracao equals that of the last stored request; only the last entry is
    ''' compared, so an equal timestamp further back in the list is not detected.
    ''' </summary>
    Public Function Add(ByVal dto As DTORenovacaoMatricula) As Boolean
        If Me.ListaRenovacao.Count <> 0 Then
            Dim UltimoDTORenovacao = ListaRenovacao.Last
            If UltimoDTORenovacao.DataAlteracao = dto.DataAlteracao Then
                'ja tem renovacao com as mesmas caracteristicas naum vai adicionar a mesma renovacao outra vez
                Return False
            End If
        End If

        Dim DecoratedData As New RenovacaoDecorator(dto)
        ' The caller's DTO is modified here: NextAno and NumeroDeSerie are written onto it before
        ' it is stored, and GetModel later reads both.
        dto.NextAno = DecoratedData.DaAnoSeguinte()
        ' Each accepted request consumes a serial from the shared logger; a rejected duplicate
        ' consumes none, because the check returns first.
        dto.NumeroDeSerie = RenovacaoGlobal.GetNextID()
        ListaRenovacao.Add(dto)
        ' Runs on every accepted add and rewrites the entire record rather than appending to it.
        Me.Save()
        Return True

    End Function

    ''' <summary>
    ''' The 9th-year view carries the same identity, school-choice and sibling data as the general
    ''' form, but hides languages and shows the intended course taken from
    ''' MudarEscola_CursoPretendido.
    ''' </summary>
    Shared Function GetModel(ByVal dto As DTORenovacaoMatricula9) As ReportView

        Dim stud = New ReportView()
        Dim identAluno = HelperMatriculasEletronicas.IdentAluno(dto.FK_Matricula)

        Dim DecoratedData As New RenovacaoDecorator(dto)
        Dim ServiceAluno = New GLOBAL_.AlunoService

        stud.Referencia = identAluno.NumeroProcesso & " - " & dto.NumeroDeSerie
        stud.NomeAluno = identAluno.Nome
        stud.NomePai = If(identAluno.Pai Is Nothing, "na", identAluno.Pai)
        stud.NomeMae = If(identAluno.Mae Is Nothing, "na", identAluno.Mae)
        stud.DataNascimento = identAluno.Nascimento

        stud.Concelho = HelperMatriculasEletronicas.Conselho(identAluno.Id_Naturalidade)
        stud.Freguesia = HelperMatriculasEletronicas.Freguesia(identAluno.Id_Naturalidade)

        stud.MudarDeEscola = dto.MudarEscola
        stud.Escola1 = dto.MudarEscola1
        stud.Escola2 = dto.MudarEscola2
        stud.Escola3 = dto.MudarEscola3
        stud.Escola4 = dto.MudarEscola4
        stud.Escola5 = dto.MudarEscola5
        stud.Data = dto.DataAlteracao
        stud.AnoLectivoCorrente = (dto.AnoLectivo + 1) & "/" & (dto.AnoLectivo + 2)
        stud.Ano = If(dto.Transita, dto.NextAno, dto.AnoTurma) & "º Ano"
        stud.CicloEnsino = " no {0} de escolaridade".FormatWith(stud.Ano)

        stud.TemIrmaosNaEscola = dto.TemIrmaosNaEscola
        stud.EscolaIrmao = dto.EscolaIrmao
        stud.NomeIrmao = dto.NomeIrmao
        stud.AnoIrmao = dto.AnoEscolaridadeIrmao
        stud.IdadeIrmao = dto.IdadeIrmao

        stud.MoralCatolica = HelperMatriculasEletronicas.MoralCatolica(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.MoralOutraConfissao = HelperMatriculasEletronicas.MoralOutraConfissao(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.NomeMoral = If(stud.MoralOutraConfissao, dto.MudarEscola_MoralNome, "")
        stud.SuprimeIrmaos = False
        stud.SuprimeMoral = False
        stud.SuprimeLinguas = True
        stud.SuprimeCursoPretendido = False
        stud.CursoPretendido = dto.MudarEscola_CursoPretendido

        Return stud
    End Function

    'adicinar a modelo

    Public Function Add(ByVal dto As DTORenovacaoMatricula9) As Boolean
        ' Same duplicate rule as the general Add, checked against the 9th-year list only, so an
        ' equal timestamp in another list does not block it.
        If Me.ListaRenovacaoNonoAno.Count <> 0 Then
            Dim UltimoDTORenovacao = ListaRenovacaoNonoAno.Last
            If UltimoDTORenovacao.DataAlteracao = dto.DataAlteracao Then
                'ja tem renovacao com as mesmas caracteristicas naum vai adicionar
                Return False
            End If
        End If

        Dim DecoratedData As New RenovacaoDecorator(dto)
        dto.NextAno = DecoratedData.DaAnoSeguinte()
        dto.NumeroDeSerie = RenovacaoGlobal.GetNextID()
        ListaRenovacaoNonoAno.Add(dto)
        Me.Save()
        Return True
    End Function
    'fim

    Shared Function GetModel(ByVal dto As DTORenovacaoMatricula10) As ReportView
        ' The 10th-year view differs from the 9th-year one in that CicloEnsino also names the
        ' course.
        Dim stud = New ReportView()
        Dim identAluno = HelperMatriculasEletronicas.IdentAluno(dto.FK_Matricula)

        Dim ServiceAluno = New GLOBAL_.AlunoService

        Dim DecoratedData As New RenovacaoDecorator(dto)

        stud.Referencia = identAluno.NumeroProcesso & " - " & dto.NumeroDeSerie
        stud.NomeAluno = identAluno.Nome
        stud.NomePai = If(identAluno.Pai Is Nothing, "na", identAluno.Pai)
        stud.NomeMae = If(identAluno.Mae Is Nothing, "na", identAluno.Mae)
        stud.DataNascimento = identAluno.Nascimento

        stud.Concelho = HelperMatriculasEletronicas.Conselho(identAluno.Id_Naturalidade)
        stud.Freguesia = HelperMatriculasEletronicas.Freguesia(identAluno.Id_Naturalidade)

        stud.MudarDeEscola = dto.MudarEscola
        stud.Escola1 = dto.MudarEscola1
        stud.Escola2 = dto.MudarEscola2
        stud.Escola3 = dto.MudarEscola3
        stud.Escola4 = dto.MudarEscola4
        stud.Escola5 = dto.MudarEscola5
        stud.Data = dto.DataAlteracao
        stud.AnoLectivoCorrente = (dto.AnoLectivo + 1) & "/" & (dto.AnoLectivo + 2)
        stud.Ano = If(dto.Transita, dto.NextAno, dto.AnoTurma) & "º Ano"

        ' A zero FK_Curso means the DTO carries no course, so the course id is taken from the
        ' enrolment instead; FK_Curso 0 looks up IDCursoPelaMatricula(FK_Matricula), while
        ' FK_Curso 7 looks up 7 directly.
        Dim CursoDTO = If(dto.FK_Curso = 0, CursoPeloID(HelperMatriculasEletronicas.IDCursoPelaMatricula(dto.FK_Matricula)), CursoPeloID(dto.FK_Curso))
        ' When the course name comes back empty, the text reads "no curso  no 10º Ano de
        ' escolaridade", with a double space.
        stud.CicloEnsino = "no curso {0} no {1} de escolaridade".FormatWith(CursoDTO, stud.Ano)
        stud.TemIrmaosNaEscola = dto.TemIrmaosNaEscola
        stud.EscolaIrmao = dto.EscolaIrmao
        stud.NomeIrmao = dto.NomeIrmao
        stud.AnoIrmao = dto.AnoEscolaridadeIrmao
        stud.IdadeIrmao = dto.IdadeIrmao

        stud.MoralCatolica = HelperMatriculasEletronicas.MoralCatolica(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.MoralOutraConfissao = HelperMatriculasEletronicas.MoralOutraConfissao(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.NomeMoral = If(stud.MoralOutraConfissao, dto.MudarEscola_MoralNome, "")
        stud.SuprimeIrmaos = False
        stud.SuprimeMoral = False
        stud.SuprimeLinguas = True
        stud.SuprimeCursoPretendido = False
        stud.CursoPretendido = dto.MudarEscola_CursoPretendido
        Return stud
    End Function

    ''' <summary>
    ''' Maps a course id to its name through the dictionary the helper returns for that id, passing
    ''' an empty string as the fallback value to Try.
    ''' </summary>
    Private Shared Function CursoPeloID(ByVal idCurso As Integer) As String
        Dim hashCurso As Dictionary(Of Integer, String) = HelperMatriculasEletronicas.HashCursos(idCurso)
        Return hashCurso.Try(idCurso, "")
    End Function

    ''' <summary>
    ''' Same as the 9th-year Add, but works on ListaRenovacaoDecimoAno; NextAno is still computed by
    ''' the decorator.
    ''' </summary>
    Public Function Add(ByVal dto As DTORenovacaoMatricula10) As Boolean
        If Me.ListaRenovacaoDecimoAno.Count <> 0 Then
            Dim UltimoDTORenovacao = ListaRenovacaoDecimoAno.Last
            If UltimoDTORenovacao.DataAlteracao = dto.DataAlteracao Then
                'ja tem renovacao com as mesmas caracteristicas naum vai adicionar
                Return False
            End If
        End If

        Dim DecoratedData As New RenovacaoDecorator(dto)
        dto.NextAno = DecoratedData.DaAnoSeguinte()
        dto.NumeroDeSerie = RenovacaoGlobal.GetNextID()
        ListaRenovacaoDecimoAno.Add(dto)
        Me.Save()
        Return True
    End Function

    ''' <summary>
    ''' The 12th-year view is built the same way as the 10th-year one, including the course lookup
    ''' and the suppression flags.
    ''' </summary>
    Shared Function GetModel(ByVal dto As DTORenovacaoMatricula12) As ReportView
        Dim stud = New ReportView()
        Dim identAluno = HelperMatriculasEletronicas.IdentAluno(dto.FK_Matricula)

        Dim DecoratedData As New RenovacaoDecorator(dto)

        Dim ServiceAluno = New GLOBAL_.AlunoService

        stud.Referencia = identAluno.NumeroProcesso & " - " & dto.NumeroDeSerie
        stud.NomeAluno = identAluno.Nome
        stud.NomePai = If(identAluno.Pai Is Nothing, "na", identAluno.Pai)
        stud.NomeMae = If(identAluno.Mae Is Nothing, "na", identAluno.Mae)
        stud.DataNascimento = identAluno.Nascimento

        stud.Concelho = HelperMatriculasEletronicas.Conselho(identAluno.Id_Naturalidade)
        stud.Freguesia = HelperMatriculasEletronicas.Freguesia(identAluno.Id_Naturalidade)

        stud.MudarDeEscola = dto.MudarEscola
        stud.Escola1 = dto.MudarEscola1
        stud.Escola2 = dto.MudarEscola2
        stud.Escola3 = dto.MudarEscola3
        stud.Escola4 = dto.MudarEscola4
        stud.Escola5 = dto.MudarEscola5
        stud.Data = dto.DataAlteracao
        stud.AnoLectivoCorrente = (dto.AnoLectivo + 1) & "/" & (dto.AnoLectivo + 2)
        stud.Ano = If(dto.Transita, dto.NextAno, dto.AnoTurma) & "º Ano"
        Dim CursoDTO = If(dto.FK_Curso = 0, CursoPeloID(HelperMatriculasEletronicas.IDCursoPelaMatricula(dto.FK_Matricula)), CursoPeloID(dto.FK_Curso))
        stud.CicloEnsino = "no curso {0} no {1} de escolaridade".FormatWith(CursoDTO, stud.Ano)
        stud.TemIrmaosNaEscola = dto.TemIrmaosNaEscola
        stud.EscolaIrmao = dto.EscolaIrmao
        stud.NomeIrmao = dto.NomeIrmao
        stud.AnoIrmao = dto.AnoEscolaridadeIrmao
        stud.IdadeIrmao = dto.IdadeIrmao

        stud.MoralCatolica = HelperMatriculasEletronicas.MoralCatolica(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.MoralOutraConfissao = HelperMatriculasEletronicas.MoralOutraConfissao(dto.MudarEscola_Moral, dto.MudarEscola_MoralNome)
        stud.NomeMoral = If(stud.MoralOutraConfissao, dto.MudarEscola_MoralNome, "")
        stud.SuprimeIrmaos = False
        stud.SuprimeMoral = False
        stud.SuprimeLinguas = True
        stud.SuprimeCursoPretendido = False
        stud.CursoPretendido = dto.MudarEscola_CursoPretendido
        Return stud
    End Function


    ''' <summary>
    ''' Same duplicate check as the other Add overloads, applied to the 12th-year list.
    ''' </summary>
    Public Function Add(ByVal dto As DTORenovacaoMatricula12) As Boolean
        If Me.ListaRenovacaoDecimoSegundoAno.Count <> 0 Then
            Dim UltimoDTORenovacao = ListaRenovacaoDecimoSegundoAno.Last
            If UltimoDTORenovacao.DataAlteracao = dto.DataAlteracao Then
                'ja tem renovacao com as mesmas caracteristicas naum vai adicionar
                Return False
            End If
        End If

        ' The next year is fixed at 12 rather than computed by the decorator, so a passing request
        ' added here prints "12º Ano".
        dto.NextAno = 12
        dto.NumeroDeSerie = RenovacaoGlobal.GetNextID()
        ListaRenovacaoDecimoSegundoAno.Add(dto)
        Me.Save()
        Return True
    End Function

    ''' <summary>
    ''' A flat view of strings and booleans handed to the report. Strings default to empty so unset
    ''' fields print blank, and every Suprime flag defaults to True so a section stays hidden unless
    ''' a GetModel clears it.
    ''' </summary>
    Public Class ReportView
        Public Property AnoLectivoCorrente As String = ""
        Public Property NomeAluno As String = ""
        Public Property NomePai As String = ""
        Public Property NomeMae As String = ""
        Public Property DataNascimento As String = ""
        Public Property Freguesia As String = ""
        Public Property Concelho As String = ""
        Public Property MudarDeEscola As Boolean

        ''' <summary>
        ''' Holds the year text, with the course name added for the 10th and 12th year forms.
        ''' </summary>
        Public Property CicloEnsino As String = ""
        Public Property Escola1 As String = ""
        Public Property Escola2 As String = ""
        Public Property Escola3 As String = ""
        Public Property Escola4 As String = ""
        Public Property Escola5 As String = ""
        Public Property Data As String = ""
        Public Property Ano As String = ""
        Public Property Referencia As String = ""
        Public Property TemIrmaosNaEscola As Boolean
        Public Property EscolaIrmao As String = ""
        Public Property NomeIrmao As String = ""
        Public Property AnoIrmao As String = ""
        Public Property IdadeIrmao As String = ""

        Public Property MoralCatolica As Boolean
        Public Property MoralOutraConfissao As Boolean
        Public Property NomeMoral As String = ""

        ''' <summary>
        ''' Filled only by the general GetModel.
        ''' </summary>
        Public Property LEI As String = ""
        Public Property LEII As String = ""
        Public Property CursoPretendido As String = ""
        ''' <summary>
        ''' Every GetModel sets all four Suprime flags explicitly, so these defaults only matter for
        ''' a view built by other code.
        ''' </summary>
        Public Property SuprimeCursoPretendido As Boolean = True
        Public Property SuprimeIrmaos As Boolean = True
        Public Property SuprimeLinguas As Boolean = True

        Public Property SuprimeMoral As Boolean = True

    End Class


#End Region
End Class
