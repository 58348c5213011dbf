' Decides which internal course codes count as artistic, whether articulated, integrated or
' theatre-based, and fetches subjects, instrument ids and grade labels for them. Most checks build
' a new Curso catalogue and filter ListaCursosArtisticos by level and TipoEnsino. Class-based
' entry points first turn a turma or course id into an internal code through CurriculosService,
' then reuse the code-based checks. The older CursoArtisticoAntigoBase catalogue is consulted only
' when CheckIfMetropolitanaArtistico is true. For IsCursoAntigoMetropolitana, the code must also
' be one of four fixed values.
Imports i9.Helpers
Imports i9.Services
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports TalroZo.Cursos
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Partial Public Class CursoArtisticoHelper

    Private Const TipoEnsinoArticulado = 1
    Private Const TipoEnsinoRegimeLivre = 3

    ''' <summary>
    ''' These two codes are the same ones IsArtisticoBasicoTeatro tests, so both places must change
    ''' together.
    ''' </summary>
    Private Shared Function GetCodigosInternosBasicoTeatro() As List(Of Integer)

        Return {692, 693}.ToList

    End Function

    ''' <summary>
    ''' This list matches the literal one in isArtisticoSecundarioIntegrado; a code added here and
    ''' not there would be returned by GetCodigosInternos but not recognised as integrated.
    ''' </summary>
    Private Shared Function GetCodigosInternosSecundarioIntegrado() As List(Of Integer)

        Return {643, 644, 646, 645}.ToList

    End Function

    Public Shared Function GetCodigosInternos() As List(Of Integer)

        ' Takes the first- to third-cycle artistic codes, then adds the fixed secondary-integrated
        ' and theatre codes; Union drops any code that appears in more than one source.
        Dim codigos = (From curso In New Curso().ListaCursosArtisticos
                       Where {NivelEnsinoAN.PrimeiroCicloEnsinoBasico,
                              NivelEnsinoAN.SegundoCicloEnsinoBasico,
                              NivelEnsinoAN.TerceiroCicloEnsinoBasico
                              }.Contains(curso.Nivel)
                       Select curso.ID).Union(GetCodigosInternosSecundarioIntegrado()).Union(GetCodigosInternosBasicoTeatro)

        ' Only articulated old courses are added, and only for the school matched by
        ' CheckIfMetropolitanaArtistico; other schools get the new catalogue alone.
        If CheckIfMetropolitanaArtistico() Then
            ' adicionar os cursos antigos extra
            Dim codigosExtras = (From curso In New CursoArtisticoAntigoBase().ListaCursosArtisticos Where curso.TipoEnsino = TipoEnsinoArtistico.Articulado Select curso.ID)
            ' Any runs the old-course query once here, and ToList below runs the whole deferred
            ' chain again.
            If codigosExtras.Any Then
                codigos = codigos.Union(codigosExtras)
            End If
        End If

        ' The query stays lazy until this point, so the service and catalogue reads all happen
        ' here.
        Return codigos.ToList

    End Function

    Public Shared Function IsArtisticoBasicoTeatro(codInterno As Integer) As Boolean

        Return codInterno.IsIn(692, 693)

    End Function

    Private Shared Function IsCursoAntigoMetropolitana(codCurso As Integer) As Boolean

        ' The code test comes first, so AndAlso skips the NIF lookup for any other code.
        Return codCurso.IsIn(582, 585, 605, 608) AndAlso CheckIfMetropolitanaArtistico()

    End Function

    Private Shared Function CheckIfMetropolitanaArtistico() As Boolean

        ' This is true only when the school's NIF, after trimming, equals NIFs.NorbeTia. It is read
        ' again on every call.
        Return Trim(GLOBAL_.EscolaService.GetNIFEscola(1, AppItem.Artistico)) = NIFs.NorbeTia

    End Function

    Public Shared Function GetDisciplinasByIdTurma(idTurma As Integer) As List(Of Curso.Disciplina)

        ' The class is resolved to the internal course code, which is what the catalogue lookups
        ' are keyed by.
        Dim codCurso As Integer = CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)

        Return GetDisciplinasByCodigoInterno(codCurso)

    End Function

    Public Shared Function GetDisciplinasArtisticoByIdTurma(idTurma As Integer) As List(Of Curso.Disciplina)

        Dim codCurso As Integer = CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)

        Return GetDisciplinasArtisticoByCodigoInterno(codCurso)

    End Function

    Public Shared Function GetDisciplinasByCodigoInterno(idCurso As Integer) As List(Of Curso.Disciplina)

        ' The current catalogue wins; the old one is only a fallback for codes it does not
        ' contain.
        Dim curso As Curso = New Curso().CursoByID(idCurso)

        If Not curso Is Nothing Then
            Return curso.Disciplinas
        Else

            ' como pode ser um curso antigo carregar esse
            If IsCursoAntigoMetropolitana(idCurso) Then
                Dim cursoMetrop As CursoArtisticoAntigoBase = New CursoArtisticoAntigoBase().CursoByID(idCurso)

                If Not cursoMetrop Is Nothing Then
                    Return cursoMetrop.Disciplinas
                End If

            End If

        End If

        ' No course found in either catalogue gives an empty list rather than Nothing, so callers
        ' can iterate without a null check.
        Return New List(Of Curso.Disciplina)

    End Function

    ''' <summary>
    ''' This mirrors GetDisciplinasByCodigoInterno but returns the DisciplinasArtistico set of the
    ''' same course objects.
    ''' </summary>
    Public Shared Function GetDisciplinasArtisticoByCodigoInterno(idCurso As Integer) As List(Of Curso.Disciplina)

        Dim curso As Curso = New Curso().CursoByID(idCurso)

        If Not curso Is Nothing Then
            Return curso.DisciplinasArtistico
        Else

            ' como pode ser um curso antigo carregar esse
            If IsCursoAntigoMetropolitana(idCurso) Then

                Dim cursoMetrop As CursoArtisticoAntigoBase = New CursoArtisticoAntigoBase().CursoByID(idCurso)

                If Not cursoMetrop Is Nothing Then
                    Return cursoMetrop.DisciplinasArtistico
                End If

            End If

        End If

        Return New List(Of Curso.Disciplina)

    End Function

    'retorna os codigos internos dos instrumentos do curso
    Public Shared Function IdsDisciplinasInstrumentoDoCurso(codInternoCurso As Integer) As List(Of Integer)

        ' A zero or negative code, or a course that is neither articulated nor integrated, has no
        ' instruments.
        If codInternoCurso <= 0 OrElse Not isArtistico(codInternoCurso) Then
            Return New List(Of Integer)
        End If
        ' Every artistic course gets the same instrument id list; the code only gates whether it
        ' is returned.
        Return ArtisticoDisciplinasHelper.IdsInstrumento()

    End Function

    Public Shared Function DeveTerVistoAutomatico(idDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, idsInstrumento As List(Of Integer)) As Boolean

        'verifica se é instrumento
        If idsInstrumento.Contains(idDisciplina) Then Return False

        'se esta disciplina pode ser uma d eopção mas nao aparece ntotal devido ao número de horas
        If idDisciplina.IsIn(12, 14, 15, 16, 857) Then Return False

        'TIC dos 2ª e 3º ciclo
        If idDisciplina = 13 AndAlso idGrupoOpcaoDisciplinar = 24 Then Return False

        Return True

    End Function

    Public Shared Function IsInstrumentoOuClasseConjunto(nomeDisciplina As String) As Boolean

        ' The match is a substring search that ignores case and accents, so "CLASSE DE CONJUNTO -
        ' Cordas" counts too.
        Return {"Instrumento -",
                "Classe de conjunto",
                "Classes de conjunto"
                }.Any(Function(n) ContemTexto(nomeDisciplina, n))

    End Function

    Public Shared Function DisciplinasMudancaTurma(disciplinasTurma As IDictionary(Of Integer, String), disciplinasAnteriores As IDictionary(Of Integer, String), nomeInstrumentoMatricula As String) As List(Of Integer)

        ' The enrolment instrument is used only when the previous subjects have no instrument of
        ' their own. Otherwise the name is empty, so every changed instrument subject is reported.
        ' A subject missing from the previous ones is compared as an empty name, so it counts as
        ' changed.
        Dim nomeInstrumentoAnterior = If(Not disciplinasAnteriores.Values.Any(Function(n) ContemTexto(n, "Instrumento -")) AndAlso Not String.IsNullOrWhiteSpace(nomeInstrumentoMatricula), "Instrumento - " & nomeInstrumentoMatricula.Trim, "")

        ' Example: class subjects {5:"Instrumento - Piano", 7:"Coro"}, previous {7:"Coro"},
        ' enrolment "Piano". Key 7 matches its previous name and is dropped. Key 5 differs from
        ' the previous name, but it equals "Instrumento - Piano", so it is dropped too and the
        ' result is empty. With enrolment "Violino" the result would be [5].
        Return (From d In disciplinasTurma
                Where Not MesmoTexto(disciplinasAnteriores.Try(d.Key), d.Value) _
                AndAlso (Not ContemTexto(d.Value, "Instrumento -") OrElse Not MesmoTexto(d.Value, nomeInstrumentoAnterior))
                Select d.Key).ToList

    End Function

    Public Shared Function NomesDisciplinas(idsDisciplina As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)

        ' Duplicate ids are removed before querying; with no ids the database is not touched.
        Dim ids = idsDisciplina.Distinct.ToList
        If Not ids.Any Then Return New Dictionary(Of Integer, String)

        ' Reads id and full name for the given primary keys. Ids with no row are simply absent
        ' from the dictionary, and a NULL name becomes "".
        Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso).From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(ids).ExecuteDataSet.Tables(0).AsEnumerable _
            .ToDictionary(Function(r) CInt(r.Item(0)), Function(r) If(IsDBNull(r.Item(1)), "", CStr(r.Item(1))))

    End Function

    Private Shared Function ContemTexto(texto As String, procura As String) As Boolean

        If String.IsNullOrEmpty(texto) Then Return False

        ' Comparison uses the invariant culture with IgnoreNonSpace, so accented and unaccented
        ' spellings match; null or empty text never contains anything.
        Return Globalization.CultureInfo.InvariantCulture.CompareInfo.IndexOf(texto, procura, Globalization.CompareOptions.IgnoreCase Or Globalization.CompareOptions.IgnoreNonSpace) >= 0

    End Function

    Private Shared Function MesmoTexto(a As String, b As String) As Boolean

        ' Only the first argument is trimmed and a null first argument becomes "", so the second
        ' argument must already be trimmed for a match.
        Return String.Compare(If(a, "").Trim, b, Globalization.CultureInfo.InvariantCulture, Globalization.CompareOptions.IgnoreCase Or Globalization.CompareOptions.IgnoreNonSpace) = 0

    End Function

    Public Shared Function EArtisticoArticuladoByIdCurso(idCurso As Integer) As Boolean

        Dim codCurso As Integer = CurriculosService.GetCodigoInternoCurso(idCurso)

        Return EArtisticoArticulado(codCurso)

    End Function

    Public Shared Function EArtisticoArticuladoByIdTurma(idTurma As Integer) As Boolean

        Dim codCurso As Integer = CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)

        Return EArtisticoArticulado(codCurso)

    End Function

    Public Shared Function EArtisticoArticulado(codCurso As Integer) As Boolean

        ' Articulated means secondary, second- or third-cycle level with TipoEnsino Articulado;
        ' first-cycle courses never qualify.
        Dim resultado As Boolean = New Curso().ListaCursosArtisticos.Any(Function(curso) {NivelEnsinoAN.EnsinoSecundario,
                NivelEnsinoAN.SegundoCicloEnsinoBasico,
                NivelEnsinoAN.TerceiroCicloEnsinoBasico
                }.Contains(curso.Nivel) AndAlso curso.TipoEnsino = TipoEnsinoArtistico.Articulado AndAlso curso.ID = codCurso)

        'verifica se o curso pode ser um curso antigo
        If Not resultado Then
            ' The old catalogue is checked only when the new one has no match and the code passes
            ' the old-course filter, so other codes cost no extra lookup.
            If IsCursoAntigoMetropolitana(codCurso) Then
                resultado = New CursoArtisticoAntigoBase().ListaCursosArtisticos.Any(Function(curso) {NivelEnsinoAN.EnsinoSecundario,
                        NivelEnsinoAN.SegundoCicloEnsinoBasico,
                        NivelEnsinoAN.TerceiroCicloEnsinoBasico
                         }.Contains(curso.Nivel) AndAlso curso.TipoEnsino = TipoEnsinoArtistico.Articulado AndAlso curso.ID = codCurso)
            End If
        End If

        Return resultado

    End Function

    Public Shared Function isArtisticoBAsicoIntegrado(ByVal codCurso As Integer) As Boolean

        ' Basic integrated covers first to third cycle with either integrated-with-free-regime or
        ' free-regime teaching.
        Return New Curso().ListaCursosArtisticos.Any(Function(curso) {NivelEnsinoAN.PrimeiroCicloEnsinoBasico,
                        NivelEnsinoAN.SegundoCicloEnsinoBasico,
                        NivelEnsinoAN.TerceiroCicloEnsinoBasico
                        }.Contains(curso.Nivel) AndAlso {TipoEnsinoArtistico.IntegradoComRegimeLivre,
                                                         TipoEnsinoArtistico.RegimeLivre}.Contains(curso.TipoEnsino) AndAlso curso.ID = codCurso)

    End Function

    Public Shared Function isArtisticoSecundarioIntegrado(ByVal codCurso As Integer) As Boolean

        ' Fixed codes, not read from the catalogue; they must match
        ' GetCodigosInternosSecundarioIntegrado.
        Return {643, 644, 646, 645}.Contains(codCurso)

    End Function

    Public Shared Function isArtisticoIntegrado(ByVal codCurso As Integer) As Boolean

        ' Either branch suffices; the basic branch reads the catalogue, the secondary branch does
        ' not.
        Return isArtisticoBAsicoIntegrado(codCurso) OrElse isArtisticoSecundarioIntegrado(codCurso)

    End Function

    Public Shared Function isArticulado3Ciclo(ByVal codCurso As Integer) As Boolean

        ' Unlike EArtisticoArticulado, this and the other level checks below read only the current
        ' catalogue and never the old courses.
        Dim list = (From curso In New Curso().ListaCursosArtisticos
                Where curso.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico And
                curso.TipoEnsino = TipoEnsinoArtistico.Articulado
                Select curso.ID).ToList

        Return list.Contains(codCurso)

    End Function

    Public Shared Function isArticulado2Ciclo(ByVal codCurso As Integer) As Boolean

        Dim list = (From curso In New Curso().ListaCursosArtisticos
                Where curso.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico And
                curso.TipoEnsino = TipoEnsinoArtistico.Articulado
                Select curso.ID).ToList

        Return list.Contains(codCurso)

    End Function

    Public Shared Function isArticuladoSecundario(ByVal codCurso As Integer) As Boolean

        Dim list = (From curso In New Curso().ListaCursosArtisticos
                    Where curso.Nivel = NivelEnsinoAN.EnsinoSecundario And
                    curso.TipoEnsino = TipoEnsinoArtistico.Articulado
                    Select curso.ID).ToList

        Return list.Contains(codCurso)

    End Function

    Public Shared Function isArticuladoBasico(ByVal codCurso As Integer) As Boolean

        ' Despite the name, only third- and second-cycle articulated codes are gathered;
        ' first-cycle courses are not included.
        Dim list = (From curso In New Curso().ListaCursosArtisticos
                    Where curso.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico And
                        curso.TipoEnsino = TipoEnsinoArtistico.Articulado
                    Select curso.ID).ToList

        list.AddRange((From curso In New Curso().ListaCursosArtisticos
                         Where curso.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico And
                            curso.TipoEnsino = TipoEnsinoArtistico.Articulado
                         Select curso.ID).ToList)

        Return list.Contains(codCurso)

    End Function

    ''' <summary>
    ''' Verifica se a turma é artística integrado com regime livre ou e artistico secundario
    ''' </summary>
    Public Shared Function IsSecundarioIntegradoOuArticulado(idTurma As Integer) As Boolean
        Dim codCursoNovo = CurriculosService.GetCodigoInternoCursoDaTurma(idTurma)

        Return isArtisticoSecundarioIntegrado(codCursoNovo) OrElse isArticuladoSecundario(codCursoNovo)

    End Function

    Public Shared Function ConverteAnosGrau(ano As String) As String

        ' Labels already expressed as a cycle or a grade are returned unchanged.
        If ano.ToLower.Contains("ciclo") Then
            Return ano
        ElseIf ano.ToLower.Contains("grau") Then
            Return ano
        Else
            ' Example: "7º ano" becomes "7", then 7 - 4 = 3, giving "3º Grau " with a trailing
            ' space. Text that is still not numeric after stripping makes CInt throw.
            Dim grau As Integer = CInt((ano.ToLower.Replace("ano", "").Replace("º", "").Replace(" ", ""))) - 4
            ' Years up to 4 give a grade of 0 or less, so the original label is kept.
            If grau > 0 Then
                Return grau.ToString & "º Grau "
            Else
                Return ano
            End If

        End If

    End Function

    Public Shared Function ConverteAnosGrau(ano As Integer) As Integer

        ' No lower bound is applied, so year 3 yields -1.
        Return ano - 4

    End Function

    Public Shared Function daAnoGrau(fk_turma As Integer, idAno As Integer) As String
        Dim currrService As New CurriculosService

        Dim rCurso = currrService.DaCursoDaTurma(fk_turma)
        ' The short year name comes from the school year record for idAno.
        Dim anoAbreviado = New DALIDENT.NomeAnoEscolar(idAno).NomeAbreviadoParaTurma


        ' Replace is case-sensitive here, so only lowercase "ano" is removed.
        anoAbreviado = Trim(Replace(anoAbreviado, "ano", ""))

        ' An empty string equals Nothing in Visual Basic, so a name that was only "ano" gives "".
        If anoAbreviado = Nothing Then Return ""

        If Not anoAbreviado.Contains("º") Then
            ' Example: "7" becomes "7º", which ConverteAnosGrau can then strip back to a number.
            anoAbreviado += "º"
        End If

        Dim anoGrau = anoAbreviado

        ' Only articulated courses show grades; any other course keeps the school year label.
        If EArtisticoArticulado(rCurso.CodigoInterno) Then
            anoGrau = ConverteAnosGrau(anoAbreviado)
        End If

        Return anoGrau
    End Function

    Public Shared Function daAnoGrau(fk_turma As Integer, ano As String) As String

        Dim currrService As New CurriculosService

        Dim rCurso = currrService.DaCursoDaTurma(fk_turma)

        ' Same steps as the overload above, except the year text is passed in rather than read
        ' from idAno.
        Dim anoAbreviado = Trim(Replace(ano, "ano", ""))

        If anoAbreviado = Nothing Then Return ""

        If Not anoAbreviado.Contains("º") Then
            anoAbreviado += "º"
        End If

        Dim anoGrau = anoAbreviado

        If EArtisticoArticulado(rCurso.CodigoInterno) Then
            anoGrau = ConverteAnosGrau(anoAbreviado)
        End If

        Return anoGrau
    End Function

    Public Shared Function IsArtisticoByIDCurso(idCurso As Integer) As Boolean

        Dim codCurso As Integer = CurriculosService.GetCodigoInternoCurso(idCurso)

        Return EArtisticoArticulado(codCurso) OrElse isArtisticoIntegrado(codCurso)

    End Function

    Public Shared Function isArtistico(codInterno As Integer) As Boolean

        ' A course counts as artistic when it is articulated, or is integrated at basic or
        ' secondary level.
        Return EArtisticoArticulado(codInterno) OrElse isArtisticoIntegrado(codInterno)

    End Function

    Public Shared Function TurmaIsArtistico(PKTurma As Integer) As Boolean

        Dim currService As New CurriculosService
        Dim cursoTurma As DTOCursoTurma = currService.DaCursoDaTurma(PKTurma)

        ' Same test as isArtistico, applied to the class's course DTO.
        Return EArtisticoArticulado(cursoTurma.CodigoInterno) OrElse isArtisticoIntegrado(cursoTurma.CodigoInterno)

    End Function

    Public Shared Function DevolveGrausNivel(nivel As Integer) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()

        ' Each level lists a "--" row with key 0 and then its grades: 3 gives 1–2, 4 gives 3–5 and
        ' 5 gives 6–8. Any other level returns the two columns with no rows.
        Select Case nivel
            Case 3
                dt.Rows.Add(0, "--")
                dt.Rows.Add(1, "1º")
                dt.Rows.Add(2, "2º")
            Case 4
                dt.Rows.Add(0, "--")
                dt.Rows.Add(3, "3º")
                dt.Rows.Add(4, "4º")
                dt.Rows.Add(5, "5º")
            Case 5
                dt.Rows.Add(0, "--")
                dt.Rows.Add(6, "6º")
                dt.Rows.Add(7, "7º")
                dt.Rows.Add(8, "8º")
        End Select

        Return dt

    End Function

End Class
