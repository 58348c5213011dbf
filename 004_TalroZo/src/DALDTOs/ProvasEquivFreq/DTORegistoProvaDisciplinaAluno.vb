' Holds one student's registration for an equivalence exam in one discipline, together with a
' record of grades for each exam phase, and works out the final result from those phases.
' DTORegistoProvaDisciplinaAluno keeps the phase records in a dictionary keyed by phase number.
' TemNotaPositiva and NotaFinal both choose the highest phase, up to a limit, in which the student
' was registered, and then read that record's CF. DTORegistoProvaDisciplinaAlunoClassificacaoFase
' holds one phase's component grades and turns them into a 1–5 grade in CalculaClassificacaoFinal,
' using the component flags of a DTODisciplinaProvaEquiv. Text based on mentions comes from
' EnsinoBasico.UtilService.
Imports TalroZo.DALDTOs.ProvasEquivFreq

Namespace DALDTOs.ProvasEquivFreq
Partial Public Class DTORegistoProvaDisciplinaAluno
    Public Property FK_InscricaoProvasEquivFreq As Int32
    Public Property FK_Disciplina As Int32
    Public Property FK_NivelEnsino As Int32
    Public Property FK_Aluno As Int32
    Public Property FK_Escola As Int32
    'Nova redundancia 11/07/2014
    Public Property CodigoDisciplina As Int32
    Public Property Disciplina As String

    Public Property AnoLectivo As Int32
    Public Property JaAvaliado As Boolean

    ''' <summary>
    ''' Maps each phase number to that phase's grades; a phase appears only once, because adding a
    ''' record for an existing phase replaces it.
    ''' </summary>
    Public Property Classificacoes As Dictionary(Of Integer, DTORegistoProvaDisciplinaAlunoClassificacaoFase)

    Public ReadOnly Property UsaMencoes As Boolean
        Get
            ' Worked out on every read from the discipline, level and school year, so it follows
            ' the current values of those three properties.
            Return EnsinoBasico.UtilService.VerificaSeDisciplinaUsaMencoes(Me.FK_Disciplina, Me.FK_NivelEnsino, Me.AnoLectivo)
        End Get
    End Property

    Public Sub New()
        Me.FK_InscricaoProvasEquivFreq = 0
        Me.FK_Disciplina = 0
        Me.FK_NivelEnsino = 0
        Me.FK_Aluno = 0
        Me.FK_Escola = 0
        Me.CodigoDisciplina = 0
        Me.Disciplina = ""
        Me.AnoLectivo = 0
        Me.JaAvaliado = False
        ' Starts empty rather than Nothing, so the adding and query methods can be called straight
        ' after construction.
        Me.Classificacoes = New Dictionary(Of Int32, DTORegistoProvaDisciplinaAlunoClassificacaoFase)
    End Sub

    Public Sub New(ByVal FK_InscricaoProvasEquivFreq As Int32, ByVal FK_Disciplina As Int32, ByVal FK_NivelEnsino As Int32, ByVal FK_Aluno As Int32, ByVal FK_Escola As Int32, ByVal AnoLectivo As Int32, ByVal CodigoDisciplina As Int32, ByVal Disciplina As String, ByVal JaAvaliado As Boolean)
        Me.FK_InscricaoProvasEquivFreq = FK_InscricaoProvasEquivFreq
        Me.FK_Disciplina = FK_Disciplina
        Me.FK_NivelEnsino = FK_NivelEnsino
        Me.FK_Aluno = FK_Aluno
        Me.FK_Escola = FK_Escola
        Me.CodigoDisciplina = CodigoDisciplina
        Me.Disciplina = Disciplina
        Me.AnoLectivo = AnoLectivo
        Me.JaAvaliado = JaAvaliado
        Me.Classificacoes = New Dictionary(Of Int32, DTORegistoProvaDisciplinaAlunoClassificacaoFase)
    End Sub

    Public Sub New(ByVal FK_InscricaoProvasEquivFreq As Int32, ByVal FK_Disciplina As Int32, ByVal FK_NivelEnsino As Int32, ByVal FK_Aluno As Int32, ByVal FK_Escola As Int32, ByVal AnoLectivo As Int32, ByVal CodigoDisciplina As Int32, ByVal Disciplina As String, ByVal JaAvaliado As Boolean, ByVal Classificacoes As Dictionary(Of Int32, DTORegistoProvaDisciplinaAlunoClassificacaoFase))
        Me.FK_InscricaoProvasEquivFreq = FK_InscricaoProvasEquivFreq
        Me.FK_Disciplina = FK_Disciplina
        Me.FK_NivelEnsino = FK_NivelEnsino
        Me.FK_Aluno = FK_Aluno
        Me.FK_Escola = FK_Escola
        Me.CodigoDisciplina = CodigoDisciplina
        Me.Disciplina = Disciplina
        Me.AnoLectivo = AnoLectivo
        Me.JaAvaliado = JaAvaliado
        ' Keeps the caller's dictionary instance itself, so additions made through this object are
        ' also visible to the caller, and the other way round.
        Me.Classificacoes = Classificacoes
    End Sub

    Public Sub AdicionaClassificacaoDeFase(ByVal PK_RegistoProvasEquivFreq As Integer, ByVal Fase As Integer, ByVal PE As String, ByVal PO As String, ByVal PP As String, ByVal CF As String, ByVal Inscrito As Boolean, ByVal Faltou As Boolean)
        Dim C As New DTORegistoProvaDisciplinaAlunoClassificacaoFase(PK_RegistoProvasEquivFreq, Fase, PE, PO, PP, CF, Inscrito, Faltou)
        AdicionaClassificacaoDeFase(C)
    End Sub

    Public Sub AdicionaClassificacaoDeFase(Classificacao As DTORegistoProvaDisciplinaAlunoClassificacaoFase)
        ' Indexer assignment either adds or overwrites, so two calls with the same Fase keep only
        ' the later record.
        Classificacoes(Classificacao.Fase) = Classificacao
    End Sub

    Public Function TemNotaPositiva() As Boolean
        ' Uses the highest stored phase as the limit; DefaultIfEmpty(0) stops Max from throwing
        ' when no phase exists.
        Return TemNotaPositiva(Classificacoes.Keys.DefaultIfEmpty(0).Max)
    End Function

    Public Function TemNotaPositiva(FaseMaxima As Integer) As Boolean
        If Classificacoes.Count = 0 Then
            Return False
        End If

        Dim result As Boolean

        Dim claF As DTORegistoProvaDisciplinaAlunoClassificacaoFase = New DTORegistoProvaDisciplinaAlunoClassificacaoFase
        Dim CF As String
        ' Walks the phases from highest to lowest and stops at the first registered one. If no
        ' phase is registered, claF ends on the lowest phase within the limit. If no phase is
        ' within the limit, claF stays the blank record created above.
        For Each c In Classificacoes.Where(Function(x) x.Key <= FaseMaxima).OrderByDescending(Function(x) x.Key)
            claF = c.Value
            If claF.Inscrito Then
                Exit For
            End If
        Next

        ' A key of 0, as in the blank default record, is treated as having no grade.
        If claF.PK_RegistoProvasEquivFreq = 0 Then
            Return False
        End If

        If claF.Faltou Then
            Return False
        End If

        If IsNothing(claF.CF) Then
            Return False
        End If
        CF = claF.CF.Trim.ToLower

        ' A numeric grade passes only when it is above 2. For example, " 3 " trims to "3" and
        ' gives True, while "2" gives False.
        If IsNumeric(CF) Then
            Dim nota As Integer
            Int32.TryParse(CF, nota)
            result = nota > 2
        Else
            ' Text longer than two characters is compared as a full mention and shorter text as an
            ' abbreviation. The comparison uses the lowercased value, so "Bom" and "MB" both pass.
            If CF.Length > 2 Then
                result = {"suficiente", "bom", "muito bom"}.Contains(CF)
            Else
                result = {"s", "b", "mb"}.Contains(CF)
            End If
        End If

        Return result
    End Function

    Public Function NotaFinal(Optional ByVal UsaMencoes As Boolean = False, Optional FormaCompacta As Boolean = False) As String
        Return NotaFinal(Classificacoes.Keys.DefaultIfEmpty(0).Max, UsaMencoes, FormaCompacta)
    End Function
    ''' <summary>
    ''' Chooses the phase exactly as TemNotaPositiva does, but returns the raw CF instead of judging
    ''' it; when no record is found, it returns an empty string.
    ''' </summary>
    Public Function NotaFinal(FaseMaxima As Integer, Optional ByVal UsaMencoes As Boolean = False, Optional FormaCompacta As Boolean = False) As String
        Dim CF As String
        Dim claF As DTORegistoProvaDisciplinaAlunoClassificacaoFase = New DTORegistoProvaDisciplinaAlunoClassificacaoFase
        For Each c In Classificacoes.Where(Function(x) x.Key <= FaseMaxima).OrderByDescending(Function(x) x.Key)
            claF = c.Value
            If claF.Inscrito Then
                Exit For
            End If
        Next

        CF = If(claF.PK_RegistoProvasEquivFreq = 0, "", claF.CF)
        ' The UsaMencoes parameter shadows the property of the same name, so only the argument
        ' decides whether the grade is converted for the pauta.
        If UsaMencoes Then
            CF = EnsinoBasico.UtilService.DaClassificacaoParaPauta(CF, UsaMencoes, FormaCompacta)
        End If
        Return CF
    End Function

    Public Function UltimaFaseInscrito() As Integer
        Dim fase As Integer = 0

        ' Returns the highest phase that has Inscrito set, or 0 when no phase has it.
        fase = Classificacoes.Where(Function(x) x.Value.Inscrito).Select(Function(x) x.Key).DefaultIfEmpty(0).Max

        Return fase
    End Function

End Class

Public Class DTORegistoProvaDisciplinaAlunoClassificacaoFase

    Public Property PK_RegistoProvasEquivFreq As Int32
    Public Property Fase As Int32
    Public Property PE As String
    Public Property PO As String
    Public Property PP As String
    Public Property CF As String
    Public Property Inscrito As Boolean
    Public Property Faltou As Boolean

    Public Sub New()
        Me.PK_RegistoProvasEquivFreq = 0
        Me.Fase = 0
        Me.PE = ""
        Me.PO = ""
        Me.PP = ""
        Me.CF = ""
        ' A new blank phase counts as registered. The selection loops rely on its PK of 0, not on
        ' Inscrito, to detect that no real phase was found.
        Me.Inscrito = True
        Me.Faltou = False
    End Sub

    Public Sub New(ByVal PK_RegistoProvasEquivFreq As Int32, ByVal Fase As Int32, ByVal PE As String, ByVal PO As String, ByVal PP As String, ByVal CF As String, ByVal Inscrito As Boolean, ByVal Faltou As Boolean)
        Me.PK_RegistoProvasEquivFreq = PK_RegistoProvasEquivFreq
        Me.Fase = Fase
        Me.PE = PE
        Me.PO = PO
        Me.PP = PP
        Me.CF = CF
        Me.Inscrito = Inscrito
        Me.Faltou = Faltou
    End Sub

    ''' <summary>
    ''' Formats the stored CF through the same pauta conversion that NotaFinal uses, without
    ''' computing it again.
    ''' </summary>
    Public Function PrettyCF(Optional ByVal UsaMencoes As Boolean = False, Optional FormaCompacta As Boolean = False) As String
        Return EnsinoBasico.UtilService.DaClassificacaoParaPauta(CF, UsaMencoes, FormaCompacta)
    End Function

    Public Function CalculaClassificacaoFinal(ResticoesDisciplina As DTODisciplinaProvaEquiv) As String
        Dim Classificacoes As List(Of Integer)

        ' A phase without registration keeps whatever CF was stored, and an absent student gets
        ' "F" before any component grade is read.
        If Not Me.Inscrito Then
            Return CF
        End If
        If Me.Faltou Then
            Return "F"
        End If

        Classificacoes = New List(Of Integer)

        Dim T1, T2, T3 As Integer
        Dim NotaAux As Integer
        Dim NotaIntro, NotaPESubActivs, NotaPOSubActivs As Boolean

        ' Each component the discipline enables must be non-blank and adds its integer value, or 0
        ' when the text does not parse. A disabled component counts as satisfied and adds nothing
        ' to the average.
        If ResticoesDisciplina.TemPE Then
            NotaIntro = Not String.IsNullOrWhiteSpace(PE)
            Int32.TryParse(PE, T1)
            Classificacoes.Add(T1)
        Else
            NotaIntro = True
        End If

        If ResticoesDisciplina.TemPO Then
            NotaPOSubActivs = Not String.IsNullOrWhiteSpace(PO)
            Int32.TryParse(PO, T2)
            Classificacoes.Add(T2)
        Else
            NotaPOSubActivs = True
        End If

        If ResticoesDisciplina.TemPP Then
            NotaPESubActivs = Not String.IsNullOrWhiteSpace(PP)
            Int32.TryParse(PP, T3)
            Classificacoes.Add(T3)
        Else
            NotaPESubActivs = True
        End If

        ' Returns empty when the discipline enables no component or when any enabled component is
        ' blank.
        If Not (Classificacoes.Count > 0 AndAlso
                NotaIntro AndAlso
                NotaPOSubActivs AndAlso
                NotaPESubActivs) Then
            Return ""
        End If

        'NotaAux vai funcionar como media aritmetica 
        NotaAux = Math.Round(Classificacoes.Sum / Classificacoes.Count, 0, MidpointRounding.AwayFromZero)

        ' Example: with PE 65 and PO 74 enabled, the average is 139 / 2 = 69.5, which rounds away
        ' from zero to 70, falls in the 70–89 band and gives "4". An average outside 0–100 matches
        ' no band and falls through to the empty string.
        Select Case NotaAux
            Case 0 To 19
                Return "1"
            Case 20 To 49
                Return "2"
            Case 50 To 69
                Return "3"
            Case 70 To 89
                Return "4"
            Case 90 To 100
                Return "5"
        End Select

        Return ""
    End Function

    Public Function TemNotasPreenchidas() As Boolean
        ' True when at least one of the three component grades has non-blank text, whichever
        ' components the discipline uses.
        Return (Not String.IsNullOrWhiteSpace(PE) OrElse Not String.IsNullOrWhiteSpace(PO)) OrElse
                Not String.IsNullOrWhiteSpace(PP)
    End Function
End Class
End Namespace
