' Helpers on UtilService for report sheets and class records. They check a transition or pass
' remark against the enrolment's level, build and strip a "user ip" audit string, and decide
' whether a course is shown. They also pick default lesson minutes and the lead teacher's title by
' teaching level, and turn a stored grade into report text. Grades flow from the overload that
' takes discipline, level and year, through VerificaSeDisciplinaUsaMencoes, into the Boolean
' overload. Level lookups go through TurmaServiceNovoLayout, whose result is indexed by
' NivelEnsino values.
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports i9.Services.Linq.Extension
Imports InovarDal.DALPrimeiroCiclo
Imports i9.Services.Linq
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports InovarDal
Imports System.Drawing.Drawing2D
Imports ServiceStack.Text
Imports MilaLia.Auxilio
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class UtilService

    ''' <summary>
    ''' Returns a warning when the remark disagrees with whether the enrolment's level is the last
    ''' year of its cycle, and an empty string when they agree; Contains is case-sensitive and
    ''' matches anywhere in the remark.
    ''' </summary>
    Public Function DarCausaSeAverbamentoPodeNaoSerOCorrecto(matriculaId As Integer, averbamento As String) As String
        Dim matr = New DALENSINOBASICO.Matricula(matriculaId)

        If IsLastYearOfCicle(matr.Fk_Nivel) AndAlso averbamento.Contains("Transita") Then
            Return "O(A) aluno(a) está no ano terminal do curso. O averbamento correto seria 'Aprovado'."
        End If

        If Not IsLastYearOfCicle(matr.Fk_Nivel) AndAlso averbamento.Contains("Aprovado") Then
            Return "O(A) aluno(a) não está no ano terminal do curso. O averbamento correto seria 'Transita'."
        End If

        Return ""
    End Function

    Public Shared Function BuildBySubSonic(user As String, ip As String, Optional length As Integer = 50) As String
        ' The user part is cut to length minus the ip length minus 2, and Max floors that at 0 so
        ' Left never gets a negative count; with length 50 and a 13-character ip, the user keeps
        ' at most 35 characters.
        Dim username As String = Left(user, {0, length - ip.Length - 2}.Max)
        Dim extra As String = Left(ip, length)

        Return "{0} {1}".FormatWith(username, extra)
    End Function

    Public Shared Function GetBySubSonicWithNoIP(ByVal by As String) As String

        If (by.NullOrEmpty()) Then Return ""
        Dim posLastSpace As Integer

        posLastSpace = by.LastIndexOf(" "c)

        ' With no space the whole value is taken as the user and returned unchanged.
        If (posLastSpace < 0) Then Return by

        Return by.Substring(0, posLastSpace).Trim()

    End Function

    ''' <summary>
    ''' Azores schools and years up to 2012 always show the course; otherwise levels 2, 3 and 4 hide
    ''' codes below 275, 276 and 277, and any other level shows everything.
    ''' </summary>
    Public Shared Function CourseCanBeShown(ByVal levelID As Integer, ByVal cod As Integer, ByVal schoolYear As Integer, acores As Boolean) As Boolean

        If (acores) Then Return True

        If (schoolYear <= 2012) Then Return True

        If levelID = 2 AndAlso cod < 275 Then Return False
        If levelID = 3 AndAlso cod < 276 Then Return False
        If levelID = 4 AndAlso cod < 277 Then Return False

        Return True

    End Function

    Public Function GetDefaultMinutesToTeachingTimeByClass(pkTurma As Integer) As Integer
        ' Resolves the class to its school year and then to its teaching level, so the level rule
        ' below decides the minutes.
        Dim turma As New Turma(pkTurma)
        Dim ano = New NomeAnoEscolar(turma.Fk_Ano)
        Return GetDefaultMinutesToTeachingTimeByLevel(ano.Fk_NivelEnsino)
    End Function

    Public Function GetDefaultMinutesToTeachingTimeByLevel(pkNivelEnsino As Integer) As Integer
        Dim service As New TurmaServiceNovoLayout()
        Dim obj = service.VerificaNivel(pkNivelEnsino)

        ' CEF and Vocacional levels get 50 minutes; every other level falls back to the 45
        ' returned by GetDefaultMinutesToTeachingTime.
        If obj.Item(NivelEnsino.CEF) OrElse obj.Item(NivelEnsino.Vocacional) Then
            Return 50
        End If

        Return GetDefaultMinutesToTeachingTime()
    End Function

    Public Function GetDefaultMinutesToTeachingTime() As Integer
        Return 45
    End Function

    Public Function GetAbsencesTypeCanBeMarkedSameTimeWithOthers() As Integer()
        Return {2, 5, 6}
    End Function

    ''' <summary>
    ''' Same checks as GetDirectorDesignation without the "O(A)" prefix, but Creche is not tested
    ''' here and falls through to the director titles.
    ''' </summary>
    Public Shared Function GetDirectorDesignationSemOA(pkAno As Integer) As String

        Dim service = New TurmaServiceNovoLayout()
        Dim obj = service.VerificaNivelPeloAno(pkAno)

        If obj.Item(NivelEnsino.Pre) Then
            Return "Educador(a)"
        End If

        If obj.Item(NivelEnsino.PriCiclo) Then
            Return "Professor(a) Titular"
        End If

        ' Angola keeps the "Director" spelling; every other country gets "Diretor".
        If Culture.GetCountry = Culture.Country.Angola Then
            Return "Director(a) de Turma"
        End If

        Return "Diretor(a) de Turma"

    End Function

    Public Shared Function GetDirectorDesignation(pkAno As Integer) As String

        Dim service = New TurmaServiceNovoLayout()
        Dim obj = service.VerificaNivelPeloAno(pkAno)

        If obj.Item(NivelEnsino.Creche) OrElse obj.Item(NivelEnsino.Pre) Then
            Return "O(A) Educador(a)"
        End If

        If obj.Item(NivelEnsino.PriCiclo) Then
            Return "O(A) Professor(a) Titular"
        End If

        If Culture.GetCountry = Culture.Country.Angola Then
            Return "O(A) Director(a) de Turma"
        End If

        Return "O(A) Diretor(a) de Turma"

    End Function

    Public Shared Function GetDirectorDesignationMale(pkAno As Integer) As String
        ' Replace removes only the lowercase "(a)", so "O(A) Educador(a)" becomes "O(A) Educador".
        Return GetDirectorDesignation(pkAno).Replace("(a)", "")
    End Function

    Public Shared Function VerificaSeDisciplinaUsaMencoes(FK_Disciplina As Integer, FK_NivelEnsino As Integer, AnoLectivo As Integer) As Boolean
        ' In 2015 level 2 uses mentions except disciplines 168 and 5; from 2016 every level 2
        ' discipline does; earlier years never do. Matching years with other levels reach the
        ' final Return False.
        Select Case AnoLectivo
            Case 2015

                If FK_NivelEnsino = 2 AndAlso Not {168, 5}.Contains(FK_Disciplina) Then


                    Return True
                End If

            Case Is >= 2016
                If FK_NivelEnsino = 2 Then

                    Return True
                End If

            Case Else
                Return False
        End Select


        Return False
    End Function

    'Parametros usados
    'classificação, valor guardado numa variavel string
    'Disciplina e o ano de escolaridade (convertido em nivel) - para saber qual o nivel associado
    'devo usar classificação ou mencao, se for mencao devolver a descricao dessa classificacao...
    Public Shared Function DaClassificacaoParaPauta(classificacao As String, FK_Disciplina As Integer, FK_NivelEnsino As Integer, AnoLectivo As Integer, Optional ByVal FormaCompacta As Boolean = False) As String

        Dim UsaMencoes As Boolean = VerificaSeDisciplinaUsaMencoes(FK_Disciplina, FK_NivelEnsino, AnoLectivo)
        'reutiliza a que recebe boolean!
        Return DaClassificacaoParaPauta(classificacao, UsaMencoes, FormaCompacta)

    End Function

    ''' <summary>
    ''' Only whole-number grades from 1 to 5 with UsaMencoes become mention text; null, blank,
    ''' non-numeric qualitative grades and numbers outside the range come back unchanged.
    ''' </summary>
    Public Shared Function DaClassificacaoParaPauta(classificacao As String, Optional UsaMencoes As Boolean = False, Optional ByVal FormaCompacta As Boolean = False) As String

        Dim cod As Integer
        If String.IsNullOrWhiteSpace(classificacao) = False Then

            If int32.TryParse(classificacao, cod) Then

                If UsaMencoes AndAlso cod.Between(1, 5) Then
                    ' The integer is assigned directly to NotasMencoes, so code n maps to the enum
                    ' member whose value is n.
                    Dim MencoesEnum As NotasMencoes = cod

                    If FormaCompacta Then

                        Dim descricao = ""
                        ' Compact form keeps the first character of each space-separated word of
                        ' the description, so a two-word description yields two letters.
                        Dim palavras = MencoesEnum.GetDescription.Split(" "c)


                        For Each Letra In palavras
                            descricao = descricao & Letra(0)
                        Next

                        Return descricao
                    Else

                        Return MencoesEnum.GetDescription

                    End If

                Else

                    Return classificacao
                End If

                'Caso nao existe codigo, é uma avaliação qualitativa
                'Ver TabelaAvaliacaoQualitativa e TabelaAvaliacaoAlinea
            Else
                Return classificacao
            End If
        End If

        Return classificacao

    End Function

    ''' <summary>
    ''' Groups teacher records that clash: duplicates by NIF, BI or process number are each listed
    ''' under the shared value, alongside teachers linked to several users and users linked to
    ''' several teachers.
    ''' </summary>
    Public Class ErroEstadoDocenteUtilizador
        Public Property DocentesMesmoNIF As New List(Of DocenteID)
        Public Property DocentesMesmoBI As New List(Of DocenteID)
        Public Property DocentesMesmoProcesso As New List(Of DocenteID)
        'Para além dos professores ligados todos os que tenham F_User diferente, que tem o mesmo NIF que um professor ligado... 

        'Um Docente com dois Utilizadores!
        Public Property DocentesVariosUtilizadores As New List(Of DocenteUtilizadores)

        'Um utilizador com dois docentes...
        Public Property UtilizadoresVariosDocentes As New List(Of UtilizadorDocentes)

        Public Class DocenteID
            ''' <summary>
            ''' Holds the teachers that share the value in ID.
            ''' </summary>
            Public Property Docentes() As New List(Of String)
            Public Property ID As String
        End Class

        Public Class DocenteUtilizadores
            Public Property Docente As String
            Public Property Utilizadores As New List(Of String)
        End Class


        Public Class UtilizadorDocentes
            Public Property Utilizador As String
            Public Property Docentes As New List(Of String)

        End Class

    End Class

End Class
End Namespace
