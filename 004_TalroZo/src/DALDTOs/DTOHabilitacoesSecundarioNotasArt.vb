' Holds one discipline's grade data in three parallel groups of fields, suffixed 10, 11 and 12,
' along with final-result fields and six validation states. The parameterless constructor leaves
' everything at language defaults. The six-argument constructor fills the keys and name, then
' resets every other field to blanks, 1900-01-01 dates and Correcto. The full constructor copies
' every value it is given. ToNotas builds a copy through the full constructor, with all validation
' states reset.
Namespace DALDTOs
Public Class DTOHabilitacoesSecundarioNotasArt
    Property CompCurricular As Boolean
    Property textoToolTip10 As String
    Property textoToolTip11 As String
    Property textoToolTip12 As String
    Property Fk_TipoDisciplina As Integer
    ''' <summary>
    ''' This initializer also runs under the parameterless constructor, so this is the only Date
    ''' that starts at 1900-01-01 there; the other Date properties keep Date's default of 0001-01-01
    ''' unless a constructor sets them.
    ''' </summary>
    Property DataConclusaoCurso As Date = New DateTime(1900, 1, 1)
    Property Conclusao As String
    Property NotaFinal As String
    Property PK_HabilitacaoArt10 As Integer
    Property PK_HabilitacaoArt11 As Integer
    Property PK_HabilitacaoArt12 As Integer
    Property FK_HabilitacaoSecundario As Integer
    ''' <summary>
    ''' Explicitly zero, which matches the Integer default, so every constructor that does not set
    ''' it yields 0.
    ''' </summary>
    Property FK_Disciplina As Integer = 0
    Property FK_GrupoOpcaoDisciplinar As Integer
    Property Nome_Disciplina As String
    Property Nota10_Ano As String
    Property ExameAcumulacao10_Ano As Boolean
    Property Data10_Ano As Date
    Property Nota11_Ano As String
    Property ExameAcumulacao11_Ano As Boolean
    Property Data11_Ano As Date
    Property Nota12_Ano As String
    Property ExameAcumulacao12_Ano As Boolean
    Property Data12_Ano As Date
    Property Nota_ExameAcumulacao10 As String
    Property Nota_ExameAcumulacao11 As String
    Property Nota_ExameAcumulacao12 As String
    Property NotaPG As String
    Property DataPG As Date
    Property CIF As String
    Property CFD As String
    Property AnoLetivo10 As Integer
    Property AnoLetivo11 As Integer
    Property AnoLetivo12 As Integer
    ''' <summary>
    ''' Six validation states, one per checked value; the six-argument constructor and ToNotas set
    ''' all of them to Correcto.
    ''' </summary>
    Property vNota10Ano As Validacao
    Property vNota11Ano As Validacao
    Property vNota12Ano As Validacao
    Property vNotaExame As Validacao
    Property vCIF As Validacao
    Property vNotaFinal As Validacao
    Property externo As Boolean


    ''' <summary>
    ''' Strings stay Nothing, Booleans stay False (including CompCurricular) and validation states
    ''' keep their type's default, unlike the six-argument constructor.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Construtor carrega dados basicos
    ''' </summary>
    Sub New(PKHabilitacaoArt10 As Integer, PKHabilitacaoArt11 As Integer, PKHabilitacaoArt12 As Integer, _
            FKHabilitacaoSecundario As Integer, FKDisciplina As Integer, _
            NomeDisciplina As String)

        ' Only keys and the name come from arguments. Fk_TipoDisciplina is never assigned here, so
        ' it keeps its default of 0.
        Me.PK_HabilitacaoArt10 = PKHabilitacaoArt10
        Me.PK_HabilitacaoArt11 = PKHabilitacaoArt11
        Me.PK_HabilitacaoArt12 = PKHabilitacaoArt12
        Me.FK_HabilitacaoSecundario = FKHabilitacaoSecundario
        Me.FK_Disciplina = FKDisciplina
        Me.Nome_Disciplina = NomeDisciplina
        Me.vNota10Ano = Validacao.Correcto
        Me.vNota11Ano = Validacao.Correcto
        Me.vNota12Ano = Validacao.Correcto
        Me.vNotaExame = Validacao.Correcto
        Me.vCIF = Validacao.Correcto
        Me.vNotaFinal = Validacao.Correcto
        ' Grades are blanked with empty strings rather than Nothing, so string comparisons on them
        ' do not meet null.
        Nota10_Ano = ""
        ExameAcumulacao10_Ano = False
        Data10_Ano = New DateTime(1900, 1, 1)
        Nota11_Ano = ""
        ExameAcumulacao11_Ano = False
        Data11_Ano = New DateTime(1900, 1, 1)
        Nota12_Ano = ""
        ExameAcumulacao12_Ano = False
        Data12_Ano = New DateTime(1900, 1, 1)
        Nota_ExameAcumulacao10 = ""
        Nota_ExameAcumulacao11 = ""
        Nota_ExameAcumulacao12 = ""
        Conclusao = ""
        NotaFinal = ""
        DataConclusaoCurso = New DateTime(1900, 1, 1)
        textoToolTip10 = ""
        textoToolTip11 = ""
        textoToolTip12 = ""
        CIF = ""
        CFD = ""
        ' The six-argument constructor starts CompCurricular as True, whereas the parameterless
        ' constructor leaves it False.
        CompCurricular = True

        AnoLetivo10 = 0
        AnoLetivo11 = 0
        AnoLetivo12 = 0

        NotaPG = ""
        DataPG = New DateTime(1900, 1, 1)

        externo = False
    End Sub

    ''' <summary>
    ''' Construtor carrega todos os campos da habilitação
    ''' </summary>
    Sub New(PKHabilitacaoArt10 As Integer, PKHabilitacaoArt11 As Integer, PKHabilitacaoArt12 As Integer, _
            FKHabilitacaoSecundario As Integer, FKDisciplina As Integer, _
            NomeDisciplina As String, Nota10Ano As String, ExameAcumulacao10Ano As Boolean, Data10Ano As Date, _
            Nota11Ano As String, ExameAcumulacao11Ano As Boolean, Data11Ano As Date, _
            Nota12Ano As String, ExameAcumulacao12Ano As Boolean, Data12Ano As Date, _
             Nota_PG As String, Data_PG As Date, ConclusaoCurso As String, NotaFinalCurso As String, _
             DataConclusao As Date, idTipoDisciplina As Integer, toolTip10 As String, toolTip11 As String, _
             toolTip12 As String, CIFDisciplina As String, CFDDisciplina As String, CompCurric As Boolean, _
             valNota10 As Validacao, valNota11 As Validacao, valNota12 As Validacao, valNotaExame As Validacao, _
             valCIF As Validacao, valNotaFinal As Validacao, NotaExameAcumulacao10 As String, _
             NotaExameAcumulacao11 As String, NotaExameAcumulacao12 As String, _
             AnoLetivo_10 As Integer, AnoLetivo_11 As Integer, AnoLetivo_12 As Integer, externo As Boolean)
        ' Arguments are positional and their order differs from the property order: NotaPG/DataPG
        ' come right after the 12th-year group, and the exam-accumulation grades come after the
        ' validation states. Because many neighbouring parameters are Strings, swapped arguments
        ' still compile and land in the wrong property.
        vNota10Ano = valNota10
        vNota11Ano = valNota11
        vNota12Ano = valNota12
        vNotaExame = valNotaExame
        vCIF = valCIF
        vNotaFinal = valNotaFinal
        Me.PK_HabilitacaoArt10 = PKHabilitacaoArt10
        Me.PK_HabilitacaoArt11 = PKHabilitacaoArt11
        Me.PK_HabilitacaoArt12 = PKHabilitacaoArt12
        Me.FK_HabilitacaoSecundario = FKHabilitacaoSecundario
        Me.FK_Disciplina = FKDisciplina
        Me.Nome_Disciplina = NomeDisciplina
        Me.Nota10_Ano = Nota10Ano
        Me.ExameAcumulacao10_Ano = ExameAcumulacao10Ano
        Me.Data10_Ano = Data10Ano
        Me.Nota11_Ano = Nota11Ano
        Me.ExameAcumulacao11_Ano = ExameAcumulacao11Ano
        Me.Data11_Ano = Data11Ano
        Me.Nota12_Ano = Nota12Ano
        Me.ExameAcumulacao12_Ano = ExameAcumulacao12Ano
        Me.Data12_Ano = Data12Ano
        Me.Nota_ExameAcumulacao10 = NotaExameAcumulacao10
        Me.Nota_ExameAcumulacao11 = NotaExameAcumulacao11
        Me.Nota_ExameAcumulacao12 = NotaExameAcumulacao12

        Conclusao = ConclusaoCurso
        NotaFinal = NotaFinalCurso
        DataConclusaoCurso = DataConclusao
        Fk_TipoDisciplina = idTipoDisciplina


        textoToolTip10 = toolTip10
        textoToolTip11 = toolTip11
        textoToolTip12 = toolTip12

        Me.CIF = CIFDisciplina
        Me.CFD = CFDDisciplina

        CompCurricular = CompCurric

        AnoLetivo10 = AnoLetivo_10
        AnoLetivo11 = AnoLetivo_11
        AnoLetivo12 = AnoLetivo_12

        NotaPG = Nota_PG
        DataPG = Data_PG

        ' Me is required because the parameter externo hides the property; without it the
        ' parameter would be assigned to itself and the property would stay False.
        Me.externo = externo

    End Sub

    ''' <summary>
    ''' Devolve só as notas
    ''' </summary>
    Function ToNotas() As DTOHabilitacoesSecundarioNotasArt
        ' Every field is passed through unchanged except the six validation arguments, which are
        ' always Correcto. For example, a source with vCIF set to anything else yields a copy
        ' whose vCIF is Correcto. The result is a new object, so later changes to it do not touch
        ' this instance's properties.
        Return New DTOHabilitacoesSecundarioNotasArt(Me.PK_HabilitacaoArt10, Me.PK_HabilitacaoArt11, _
                                                  Me.PK_HabilitacaoArt12, Me.FK_HabilitacaoSecundario, _
                                                  Me.FK_Disciplina, Me.Nome_Disciplina, Me.Nota10_Ano, _
                                                  Me.ExameAcumulacao10_Ano, Me.Data10_Ano, Me.Nota11_Ano, _
                                                  Me.ExameAcumulacao11_Ano, Me.Data11_Ano, Me.Nota12_Ano, _
                                                  Me.ExameAcumulacao12_Ano, Me.Data12_Ano, Me.NotaPG, Me.DataPG, Me.Conclusao, _
                                                  Me.NotaFinal, Me.DataConclusaoCurso, Me.Fk_TipoDisciplina, _
                                                  Me.textoToolTip10, Me.textoToolTip11, Me.textoToolTip12, _
                                                  Me.CIF, Me.CFD, Me.CompCurricular, Validacao.Correcto, _
                                                  Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, _
                                                  Me.Nota_ExameAcumulacao10, Me.Nota_ExameAcumulacao11, Me.Nota_ExameAcumulacao12, _
                                                  Me.AnoLetivo10, Me.AnoLetivo11, Me.AnoLetivo12, Me.externo)
    End Function
End Class
End Namespace
