''' <summary>
''' Defines numeric codes for the categories of a global financial analysis, with display texts,
''' plus an immutable record that pairs a type id with type and subtype text. DiscriminacaoSaldos
''' and AnaliseFinanceiraGlobal give the same value to each matching name (AE = 1, DI = 2, … VE =
''' 12, LV = 13, MEsc/M_E = 14), so a value stored under one enum reads back correctly through the
''' other. The two shared functions turn AnaliseFinanceiraGlobal into integer-keyed dictionaries,
''' one with long labels and one with member names.
''' </summary>
Public Class Tipos

    ''' <summary>
    ''' Members are not declared in numeric order, and only the explicit values matter, since
    ''' [Enum].GetValues returns them sorted by value. Changing a value breaks the match with
    ''' AnaliseFinanceiraGlobal. The descriptions equal the labels in
    ''' AnaliseFinanceiraGlobal_ToDictionaryOrdV1, except for 10 and 11, which read "Seguros
    ''' (Acidentes)" and "Seguros (Prémios)" here.
    ''' </summary>
    Public Enum DiscriminacaoSaldos
        <System.ComponentModel.Description("Auxílios Económicos (A.E.)")> AE = 1
        <System.ComponentModel.Description("Auxílios Económicos (V.E.)")> VE = 12
        <System.ComponentModel.Description("Auxílios Económicos (L.V.)")> LV = 13
        <System.ComponentModel.Description("Auxílios Económicos (M.E.)")> MEsc = 14
        <System.ComponentModel.Description("Auxílios Económicos (B.M.)")> BM = 3
        <System.ComponentModel.Description("Auxílios Económicos (D.I.)")> DI = 2
        <System.ComponentModel.Description("Auxílios Económicos (AU)")> Aut = 4
        <System.ComponentModel.Description("Leite Escolar")> LeiteEscolar = 7
        <System.ComponentModel.Description("Bufete")> AlimentacaoBufete = 6
        <System.ComponentModel.Description("Papelaria")> Produtos = 8
        <System.ComponentModel.Description("Refeitório")> AlimentacaoRefeitorios = 5
        <System.ComponentModel.Description("Seguros (Acidentes)")> SeguroEscolar = 10
        <System.ComponentModel.Description("Seguros (Prémios)")> SaudeEscolar = 11
        <System.ComponentModel.Description("Transportes")> TransportesEscolares = 9
    End Enum

    ''' <summary>
    ''' Outras (7) is declared last although it falls between 6 and 8. Livros (9) and MatEscolar
    ''' (10) split what MaterialEscolar (2) describes as one category.
    ''' </summary>
    Public Enum AuxiliosEconomicos
        <System.ComponentModel.Description("Alojamento")> Alojamento = 1
        <System.ComponentModel.Description("Livros e Material Escolar")> MaterialEscolar = 2
        <System.ComponentModel.Description("Acções Complemento Curricular")> AccoesComplementoCurricular = 3
        <System.ComponentModel.Description("Material Específico para Deficientes")> MaterialEspecificoDeficientes = 4
        <System.ComponentModel.Description("Transporte para Deficientes")> TransporteDeficientes = 5
        <System.ComponentModel.Description("Bolsa de Mérito")> BolsaDeMerito = 6
        <System.ComponentModel.Description("Visitas de estudo")> VisitasEstudo = 8
        ' Para 2010/2011
        <System.ComponentModel.Description("Livros")> Livros = 9
        ' Para 2010/2011
        <System.ComponentModel.Description("Material Escolar")> MatEscolar = 10
        ' Outras 
        <System.ComponentModel.Description("Outras")> Outras = 7

    End Enum

    ''' <summary>
    ''' Source enum for both dictionary functions. Its short Description texts differ from the
    ''' labels those functions produce, so the same value shows different text depending on which
    ''' one a caller reads.
    ''' </summary>
    Public Enum AnaliseFinanceiraGlobal
        <System.ComponentModel.Description("A.E.")> AE = 1
        <System.ComponentModel.Description("D.I.")> DI = 2
        <System.ComponentModel.Description("B.M.")> BM = 3
        <System.ComponentModel.Description("Aut.")> Aut = 4
        <System.ComponentModel.Description("Alimentação Refeitórios")> AlimentacaoRefeitorios = 5
        <System.ComponentModel.Description("Alimentação Bufete")> AlimentacaoBufete = 6
        <System.ComponentModel.Description("Leite Escolar")> LeiteEscolar = 7
        <System.ComponentModel.Description("Produtos")> Produtos = 8
        <System.ComponentModel.Description("Transportes Escolares")> TransportesEscolares = 9
        <System.ComponentModel.Description("Seguro Escolar")> SeguroEscolar = 10
        <System.ComponentModel.Description("Prevenção e Saude Escolar")> SaudeEscolar = 11
        <System.ComponentModel.Description("VE")> VE = 12
        <System.ComponentModel.Description("LV")> LV = 13
        <System.ComponentModel.Description("ME")> M_E = 14
    End Enum

    ''' <summary>
    ''' Builds a fresh dictionary on each call, mapping all 14 AnaliseFinanceiraGlobal values to
    ''' long labels. The Add order puts 12–14 straight after AE, then DI before BM, which is not
    ''' numeric order. Add throws ArgumentException on a repeated key, so a new member here that
    ''' reuses an existing value fails at run time.
    ''' </summary>
    Public Shared Function AnaliseFinanceiraGlobal_ToDictionaryOrdV1() As Dictionary(Of Integer, String)
        Dim ret As New Dictionary(Of Integer, String)
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AE, "Auxílios Económicos (A.E.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.VE, "Auxílios Económicos (V.E.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.LV, "Auxílios Económicos (L.V.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.M_E, "Auxílios Económicos (M.E.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.DI, "Auxílios Económicos (D.I.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.BM, "Auxílios Económicos (B.M.)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.Aut, "Auxílios Económicos (AU)")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AlimentacaoRefeitorios, "Refeitório")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AlimentacaoBufete, "Bufete")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.LeiteEscolar, "Leite Escolar")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.Produtos, "Papelaria")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.TransportesEscolares, "Transportes")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.SeguroEscolar, "Seguro Escolar")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.SaudeEscolar, "Prevenção e Saude Escolar")
        Return ret
    End Function

    ''' <summary>
    ''' Uses the same keys in the same Add order as the V1 function, but each value is the member
    ''' name (M_E becomes "ME"), so the two results can be joined on the integer key.
    ''' </summary>
    Public Shared Function AnaliseFinanceiraGlobal_ToDictionaryOrd() As Dictionary(Of Integer, String)
        Dim ret As New Dictionary(Of Integer, String)
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AE, "AE")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.VE, "VE")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.LV, "LV")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.M_E, "ME")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.DI, "DI")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.BM, "BM")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.Aut, "Aut")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AlimentacaoRefeitorios, "AlimentacaoRefeitorios")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.AlimentacaoBufete, "AlimentacaoBufete")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.LeiteEscolar, "LeiteEscolar")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.Produtos, "Produtos")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.TransportesEscolares, "TransportesEscolares")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.SeguroEscolar, "SeguroEscolar")
        ret.Add(Tipos.AnaliseFinanceiraGlobal.SaudeEscolar, "SaudeEscolar")
        Return ret
    End Function


End Class

''' <summary>
''' The three values are set only by the constructor and exposed only through read-only properties.
''' Nothing checks the strings, so Nothing is kept as given.
''' </summary>
Public Class AnaliseFinanceiraGlobalTipos
    Private _IDTipo As Integer
    Private _Tipo As String
    Private _SubTipo As String

    Public ReadOnly Property IDTipo As Integer
        Get
            Return _IDTipo
        End Get
    End Property

    Public ReadOnly Property Tipo As String
        Get
            Return _Tipo
        End Get
    End Property

    Public ReadOnly Property SubTipo As String
        Get
            Return _SubTipo
        End Get
    End Property

    Public Sub New(ByVal idTipo As Integer, ByVal tipo As String, ByVal subTipo As String)
        _IDTipo = idTipo
        _Tipo = tipo
        _SubTipo = subTipo
    End Sub
End Class
