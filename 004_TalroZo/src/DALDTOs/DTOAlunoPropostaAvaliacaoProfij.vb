' Carries one student row of Proposta and Avaliacao marks for three periods, with the identity,
' situation and enrolment keys that belong to it. The only constructor takes all 24 values by
' position and copies each into the public auto-property of the same name, so no instance is built
' with a member left unset. Every property stays writable afterwards. Nothing is parsed or
' checked: marks and DataSituacao stay exactly the strings supplied.
Namespace DALDTOs
    Public Class DTOAlunoPropostaAvaliacaoProfij

#Region "CONSTRUTOR"

        ''' <summary>
        ''' Arguments come in the same order as the properties are declared. Many neighbouring
        ''' parameters share the type Int32 or String, so swapping two of them still compiles, for
        ''' example fkNotaProposta1Periodo and fkNotaAvaliacao1Periodo, and each value silently
        ''' lands in the other's property.
        ''' </summary>
        Public Sub New(ByVal numeroOrdem As Int32, ByVal processo As Int32, ByVal nome As String, ByVal situacao As String,
                       ByVal dataSituacao As String, ByVal fkNotaProposta1Periodo As Int32, ByVal fkNotaAvaliacao1Periodo As Int32,
                       ByVal notaProposta1Periodo As String, ByVal notaAvaliacao1Periodo As String,
                       ByVal fkNotaProposta2Periodo As Int32, ByVal fkNotaAvaliacao2Periodo As Int32,
                       ByVal notaProposta2Periodo As String, ByVal notaAvaliacao2Periodo As String,
                       ByVal fkNotaProposta3Periodo As Int32, ByVal fkNotaAvaliacao3Periodo As Int32,
                       ByVal notaProposta3Periodo As String, ByVal notaAvaliacao3Periodo As String,
                       ByVal fkLinhaMatricula As Int32, ByVal fkTipoAvaliacao As Int32, ByVal fkSituacaoDaMatricula As Int32,
                       ByVal situacaoDaMatricula As String, ByVal fkSituacaoDisciplina As Int32, ByVal fkAluno As Int32, ByVal isModulo As Boolean)

            ' Me. is needed on every line here. Visual Basic names ignore case, so numeroOrdem and
            ' NumeroOrdem are one identifier inside this constructor, and without Me. each
            ' statement would assign the parameter to itself and leave the property at its
            ' default.
            Me.NumeroOrdem = numeroOrdem
            Me.Processo = processo
            Me.Nome = nome
            Me.Situacao = situacao
            Me.DataSituacao = dataSituacao
            Me.FK_NotaProposta1Periodo = fkNotaProposta1Periodo
            Me.FK_NotaAvaliacao1Periodo = fkNotaAvaliacao1Periodo
            Me.NotaProposta1Periodo = notaProposta1Periodo
            Me.NotaAvaliacao1Periodo = notaAvaliacao1Periodo
            Me.FK_NotaProposta2Periodo = fkNotaProposta2Periodo
            Me.FK_NotaAvaliacao2Periodo = fkNotaAvaliacao2Periodo
            Me.NotaProposta2Periodo = notaProposta2Periodo
            Me.NotaAvaliacao2Periodo = notaAvaliacao2Periodo
            Me.FK_NotaProposta3Periodo = fkNotaProposta3Periodo
            Me.FK_NotaAvaliacao3Periodo = fkNotaAvaliacao3Periodo
            Me.NotaProposta3Periodo = notaProposta3Periodo
            Me.NotaAvaliacao3Periodo = notaAvaliacao3Periodo
            Me.FK_LinhaMatricula = fkLinhaMatricula
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me.SituacaoDaMatricula = situacaoDaMatricula
            Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
            Me.FK_Aluno = fkAluno
            Me.IsModulo = isModulo

        End Sub

#End Region

#Region "PROPRIEDADES"

        Public Property NumeroOrdem As Int32
        Public Property Processo As Int32
        Public Property Nome As String
        Public Property Situacao As String
        Public Property DataSituacao As String

        ''' <summary>
        ''' Each period repeats the same four members: an integer key and a text mark for the
        ''' proposal, then the same pair for the evaluation. Periods 2 and 3 below follow this
        ''' layout exactly.
        ''' </summary>
        Public Property FK_NotaProposta1Periodo As Int32
        Public Property FK_NotaAvaliacao1Periodo As Int32
        Public Property NotaProposta1Periodo As String
        Public Property NotaAvaliacao1Periodo As String

        Public Property FK_NotaProposta2Periodo As Int32
        Public Property FK_NotaAvaliacao2Periodo As Int32
        Public Property NotaProposta2Periodo As String
        Public Property NotaAvaliacao2Periodo As String

        Public Property FK_NotaProposta3Periodo As Int32
        Public Property FK_NotaAvaliacao3Periodo As Int32
        Public Property NotaProposta3Periodo As String
        Public Property NotaAvaliacao3Periodo As String

        Public Property FK_LinhaMatricula As Int32
        Public Property FK_TipoAvaliacao As Int32
        Public Property FK_SituacaoDaMatricula As Int32
        Public Property SituacaoDaMatricula As String
        Public Property FK_SituacaoDisciplina As Int32
        Public Property FK_Aluno As Int32
        Public Property IsModulo As Boolean

#End Region

    End Class
End Namespace
