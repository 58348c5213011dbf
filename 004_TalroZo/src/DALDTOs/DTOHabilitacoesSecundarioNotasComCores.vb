' Carries one subject's row of secondary-school marks: the 10th-, 11th- and 12th-year marks, the
' exam mark, CIF and the final mark, plus tooltip text for each year and a Validacao state beside
' each mark. The full constructor fills every property in one call. ToNotas builds a copy of the
' row in which all six validation states are reset to Correcto and every other value is carried
' over unchanged.
Imports System.Web
Namespace DALDTOs
Public Class DTOHabilitacoesSecundarioNotasComCores

    Public Property CompCurricular As Boolean
    Public Property CIF As Double
    Public Property textoToolTip10 As String
    Public Property textoToolTip11 As String
    Public Property textoToolTip12 As String
    Public Property Fk_TipoDisciplina As Integer
    ''' <summary>
    ''' Only the parameterless constructor leaves this 1 January 1900 value in place, because the
    ''' full constructor always overwrites it with its DataConclusao argument.
    ''' </summary>
    Public Property DataConclusaoCurso As DateTime = New DateTime(1900, 1, 1)
    Public Property Conclusao As String
    Public Property NotaFinal As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property PK_HabilitacaoSecundarioNotas As Integer
    Public Property FK_HabilitacaoSecundario As Integer
    Public Property FK_Disciplina As Integer
    Public Property Nome_Disciplina As String
    ''' <summary>
    ''' The marks are kept as strings, so an empty or non-numeric value is stored exactly as given;
    ''' CIF is the only score typed as Double.
    ''' </summary>
    Public Property Nota10_Ano As String
    Public Property Nota11_Ano As String
    Public Property Nota12_Ano As String
    Public Property Nota_Exame As String
    Public Property vNota10Ano As DALDTOs.Validacao
    Public Property vNota11Ano As DALDTOs.Validacao
    Public Property vNota12Ano As DALDTOs.Validacao
    Public Property vNotaExame As DALDTOs.Validacao
    Public Property vCIF As DALDTOs.Validacao
    Public Property vNotaFinal As DALDTOs.Validacao
    Public Property Exame10 As Boolean
    Public Property Exame11 As Boolean
    Public Property Exame12 As Boolean
    Public Property externo As Boolean

    ''' <summary>
    ''' Every property keeps its type's default except DataConclusaoCurso, which keeps its 1900
    ''' initializer, so callers then set the properties one by one.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' The parameters come in a different order from the property declarations, so positional
    ''' callers must follow this signature exactly; ToNotas is one such caller and depends on this
    ''' order.
    ''' </summary>
    Public Sub New(ByVal PKHabilitacaoSecundarioNotas As Integer, ByVal FKHabilitacaoSecundario As Integer, _
               ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, _
               ByVal Nota10Ano As String, ByVal Nota11Ano As String, _
               ByVal Nota12Ano As String, ByVal NotaExame As String, ByVal GrupoOpcaoDisc As Integer, _
               ByVal ConclusaoCurso As String, ByVal NotaFinalCurso As String, ByVal DataConclusao As DateTime, _
               ByVal idTipoDisciplina As Integer, ByVal toolTip10 As String, ByVal toolTip11 As String, _
               ByVal toolTip12 As String, ByVal CIFDisciplina As Double, ByVal CompCurric As Boolean, ByVal valNota10 As DALDTOs.Validacao, ByVal valNota11 As DALDTOs.Validacao, ByVal valNota12 As DALDTOs.Validacao, ByVal valNotaExame As DALDTOs.Validacao, ByVal valCIF As DALDTOs.Validacao, ByVal valNotaFinal As DALDTOs.Validacao, ByVal ex10 As Boolean, ByVal ex11 As Boolean, ByVal ex12 As Boolean, ByVal externo As Boolean)

        vNota10Ano = valNota10
        vNota11Ano = valNota11
        vNota12Ano = valNota12
        vNotaExame = valNotaExame
        vCIF = valCIF
        vNotaFinal = valNotaFinal

        PK_HabilitacaoSecundarioNotas = PKHabilitacaoSecundarioNotas
        FK_HabilitacaoSecundario = FKHabilitacaoSecundario
        FK_Disciplina = FKDisciplina
        Nome_Disciplina = NomeDisciplina
        Nota10_Ano = Nota10Ano
        Nota11_Ano = Nota11Ano
        Nota12_Ano = Nota12Ano
        Nota_Exame = NotaExame
        Fk_GrupoOpcaoDisciplinar = GrupoOpcaoDisc
        Conclusao = ConclusaoCurso
        NotaFinal = NotaFinalCurso
        DataConclusaoCurso = DataConclusao
        Fk_TipoDisciplina = idTipoDisciplina
        textoToolTip10 = toolTip10
        textoToolTip11 = toolTip11
        textoToolTip12 = toolTip12
        CIF = CIFDisciplina
        CompCurricular = CompCurric
        Exame10 = ex10
        Exame11 = ex11
        Exame12 = ex12

        ' Me is needed here because the parameter externo has the same name as the property, and a
        ' bare externo would refer to the parameter.
        Me.externo = externo
    End Sub

    ''' <summary>
    ''' Leaves this instance unchanged and returns a new one built through the full constructor,
    ''' with the six validation arguments fixed to Correcto. For example, if vNota12Ano held any
    ''' other state, the copy has vNota12Ano = Correcto and the same Nota12_Ano text.
    ''' </summary>
    Public Function ToNotas() As DTOHabilitacoesSecundarioNotasComCores
        Return New DTOHabilitacoesSecundarioNotasComCores(Me.PK_HabilitacaoSecundarioNotas, Me.FK_HabilitacaoSecundario, _
                                                          Me.FK_Disciplina, Me.Nome_Disciplina, _
                                                          Me.Nota10_Ano, Me.Nota11_Ano, _
                                                          Me.Nota12_Ano, Me.Nota_Exame, Me.Fk_GrupoOpcaoDisciplinar, _
                                                          Me.Conclusao, Me.NotaFinal, Me.DataConclusaoCurso, Me.Fk_TipoDisciplina, _
                                                          Me.textoToolTip10, Me.textoToolTip11, Me.textoToolTip12, Me.CIF, Me.CompCurricular, DALDTOs.Validacao.Correcto, DALDTOs.Validacao.Correcto, DALDTOs.Validacao.Correcto, DALDTOs.Validacao.Correcto, DALDTOs.Validacao.Correcto, DALDTOs.Validacao.Correcto, Me.Exame10, Me.Exame11, Me.Exame12, Me.externo)
    End Function



End Class
End Namespace
