Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI

Namespace GLOBAL_

Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Lookup lists that the loop searches by id. A miss leaves the matching export field empty or
    ''' at 0.
    ''' </summary>
    Private _ListaAgrupamentos As List(Of EscolasAgrupamento)
    Private _ListaContratosME As List(Of TipoContratoME_Misi)
    Private _ListaTipoParentescoME As List(Of Parentesco_Misi)
    Private _ListaNacionalidade As List(Of Nacionalidade_Misi)
    Private _ListaFormacaoAcademica As List(Of FormacaoAcademica_Misi)
    Private _ListaProfissao As List(Of Profissao_Misi)
    Private _ListaSitEmprego As List(Of SituacaoEmprego_Misi)
    Private _ListaFreguesias As List(Of Freguesias_Misi)

    ''' <summary>
    ''' Loads the MISI lookup lists (schools, contracts, kinships, nationalities, qualifications,
    ''' professions, employment situations, parishes) that the student exports search by id.
    ''' </summary>
    Private Sub CarregaListasGenericas()
        _ListaAgrupamentos = New EscolasAgrupamentoCollection().Load().GetList()
        _ListaContratosME = New TipoContratoME_MisiCollection().Load().GetList()
        _ListaTipoParentescoME = New Parentesco_MisiCollection().Load().GetList()
        _ListaNacionalidade = New Nacionalidade_MisiCollection().Load().GetList()
        _ListaFormacaoAcademica = New FormacaoAcademica_MisiCollection().Load().GetList()
        _ListaProfissao = New Profissao_MisiCollection().Load().GetList()
        _ListaSitEmprego = New SituacaoEmprego_MisiCollection().Load().GetList()
        _ListaFreguesias = New Freguesias_MisiCollection().Load().GetList()
    End Sub

    ''' <summary>
    ''' The MISI code (2 digits) of the district whose code the guardian's record keeps; "0" when
    ''' the MISI table has no such district.
    ''' </summary>
    Private Function GetDistrito(codigo As Integer) As String
        Dim d As New Distritos_Misi(Distritos_Misi.Columns.CodDist, CStr(codigo).PadLeft(2, "0"c))
        Return If(d.IsNew, "0", d.CodDist)
    End Function

    ''' <summary>
    ''' The MISI code (4 digits) of the municipality whose code the guardian's record keeps; "0"
    ''' when the MISI table has no such municipality.
    ''' </summary>
    Private Function GetConcelho(codigo As Integer) As String
        Dim c As New Concelhos_Misi(Concelhos_Misi.Columns.CodConc, CStr(codigo).PadLeft(4, "0"c))
        Return If(c.IsNew, "0", c.CodConc)
    End Function

End Class

End Namespace
