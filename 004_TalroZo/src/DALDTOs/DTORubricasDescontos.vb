' Holds one salary item as plain settable properties in three groups: the item and its deduction
' flags, extra classifications with INSS and IRT thresholds, and the fields of an employment-link
' allowance. The full constructor fills the first two groups and leaves the allowance group at its
' defaults. The empty constructor leaves every property at its default. No member holds logic or
' checks values.
Namespace DALDTOs
''' <summary>
''' Carries one salary item with the deduction flags that apply to it. The full constructor takes
''' every value; the empty one serves the allowances of an employment link (AbonosVinculosService).
''' </summary>
Public Class DTORubricasDescontos

#Disable Warning
    ''' <summary>
    ''' Warnings are switched off only between these directives, which cover these nine
    ''' underscore-named properties. A new property named like one of them without the underscore
    ''' would clash with that property's hidden backing field.
    ''' </summary>
    Public Property _ClassificacaoPOC As String
    Public Property _ClassificacaoEconAlternativa As String
    Public Property _NomeRubricaAlternativa As String
    Public Property _ClassificacaoOrgaosGestao As String
    Public Property _ClassificacaoPOCOrgaosGestao As String
    Public Property _DescontaINSS As Boolean
    Public Property _DescontaINSSAcimaDe As Double
    Public Property _DescontaIRT As Boolean
    Public Property _DescontaIRTAcimaDe As Double
#Enable Warning

    Public Property PK_RubricaDescontaDesconto As Integer
    Public Property FK_Rubrica As Integer
    Public Property Rubrica_Docente As Boolean
    Public Property Rubrica_Classificacao As String
    Public Property Rubrica_Nome As String
    Public Property Rubrica_Abreviatura As String
    Public Property Tipo_Rubrica As Integer
    Public Property Desconta_IRS As Boolean
    Public Property Desconta_CGA As Boolean
    Public Property Desconta_SS As Boolean
    Public Property Desconta_ADSE As Boolean
    Public Property Aplica_TaxaReducaoSalarial As Boolean

    ' An allowance of an employment link (AbonosVinculoDesconto with its TabelaOrcamento row).
    Public Property Id As Integer
    Public Property FkAbono As Integer
    Public Property Designacao As String
    Public Property CodigoCGA As String
    Public Property SS10Perc As Boolean
    Public Property Ordem As Integer
    Public Property Abreviatura As String
    Public Property TipoClassificacao As String
    Public Property ClassificacaoEcon As String
    Public Property _PorDefeitoNoVencimento As Boolean

    ''' <summary>
    ''' Every property starts at 0, False or Nothing, so a String read before it is set is Nothing.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Arguments are positional and many share a type, so swapping two Booleans or the two AcimaDe
    ''' Doubles still compiles. Id through _PorDefeitoNoVencimento are not set here and keep 0,
    ''' False or Nothing.
    ''' </summary>
    Sub New(PKRubricaDescontaDesconto As Integer,
               FKRubrica As Integer,
               RubricaDocente As Boolean,
               RubricaClassificacao As String,
               RubricaNome As String,
               RubricaAbreviatura As String,
               TipoRubrica As Integer,
               DescontaIRS As Boolean,
               DescontaCGA As Boolean,
               DescontaSS As Boolean,
               DescontaADSE As Boolean,
               AplicaTaxaReducaoSalarial As Boolean,
               ClassificacaoPOC As String,
               ClassificacaoEconAlternativa As String,
               NomeRubricaAlternativa As String,
               ClassificacaoOrgaosGestao As String,
               ClassificacaoPOCOrgaosGestao As String,
               DescontaINSS As Boolean,
               DescontaINSSAcimaDe As Double,
               DescontaIRT As Boolean,
               DescontaIRTAcimaDe As Double)

        ' Me._PK_RubricaDescontaDesconto writes the hidden backing field of the auto property
        ' PK_RubricaDescontaDesconto, which has the same effect as the setter. Renaming a property
        ' means renaming this underscore form too.
        Me._PK_RubricaDescontaDesconto = PKRubricaDescontaDesconto
        Me._FK_Rubrica = FKRubrica
        Me._Rubrica_Docente = RubricaDocente
        Me._Rubrica_Classificacao = RubricaClassificacao
        Me._Rubrica_Nome = RubricaNome
        Me._Rubrica_Abreviatura = RubricaAbreviatura
        Me._Tipo_Rubrica = TipoRubrica
        Me._Desconta_IRS = DescontaIRS
        Me._Desconta_CGA = DescontaCGA
        Me._Desconta_SS = DescontaSS
        Me._Desconta_ADSE = DescontaADSE
        Me._Aplica_TaxaReducaoSalarial = AplicaTaxaReducaoSalarial
        ' These names already begin with an underscore, so Me._ClassificacaoPOC is the property
        ' itself, not a backing field.
        Me._ClassificacaoPOC = ClassificacaoPOC
        Me._ClassificacaoEconAlternativa = ClassificacaoEconAlternativa
        Me._NomeRubricaAlternativa = NomeRubricaAlternativa
        Me._ClassificacaoOrgaosGestao = ClassificacaoOrgaosGestao
        Me._ClassificacaoPOCOrgaosGestao = ClassificacaoPOCOrgaosGestao
        Me._DescontaINSS = DescontaINSS
        Me._DescontaINSSAcimaDe = DescontaINSSAcimaDe
        Me._DescontaIRT = DescontaIRT
        Me._DescontaIRTAcimaDe = DescontaIRTAcimaDe
    End Sub
End Class
End Namespace
