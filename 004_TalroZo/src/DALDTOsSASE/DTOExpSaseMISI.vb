Namespace DALDTOsSASE
    ''' <summary>One school's monthly SASE export to MISI, as MISIService.DaDadosExportacaoMISI builds it.</summary>
    Public Class DTOExpSaseMISI
        ''' <summary>
        ''' The constructor below is the only one, so an instance can only be made by passing all
        ''' twenty values.
        ''' </summary>
        Public Property PK_ExportacaoMISI As Integer
        Public Property CodigoEscolaAgrupamento As String
        ''' <summary>
        ''' The export date is text, while each log line's Data is a DateTime. Code comparing the
        ''' two must convert one of them first.
        ''' </summary>
        Public Property DataExportacao As String
        Public Property AnoEconomico As Integer
        Public Property AnoLectivo As String
        ''' <summary>
        ''' The month is a plain Integer, and this type does not restrict it to 1 to 12.
        ''' </summary>
        Public Property Mes As Integer
        Public Property NifEntidade As String
        Public Property Responsavel As String
        Public Property Email As String
        Public Property Telefone As String
        Public Property Fax As String
        Public Property EstabelecimentosRefeicao As List(Of DTOCantinaEscola)
        ''' <summary>
        ''' Linhas of a new DTOExpMISIAuxilios starts as an empty list, but if Nothing is passed
        ''' here, Auxilios itself stays Nothing.
        ''' </summary>
        Public Property Auxilios As DTOExpMISIAuxilios
        Public Property SeguroEscolar As DTOExpMISISeguroEscolar
        Public Property LeiteEscolar As List(Of DTOExpMISILeiteEscolar)
        Public Property Mapa7A As DTOAnaliseFinanceiraMisi
        Public Property Balanco As DTOBalancoMercadorias
        Public Property Transportados As List(Of DTOAlunosTransportados)
        Public Property ASE As List(Of DTOAlunosAse)
        Public Property Logs As List(Of DTOExpSaseMISILOG)

        ''' <summary>
        ''' The twenty parameters follow the same order as the property declarations above. Lists
        ''' and nested objects are stored by reference, not copied.
        ''' </summary>
        Public Sub New(ByVal pkExportacaoMISI As Integer, ByVal codigoEscolaAgrupamento As String, ByVal dataExportacao As String, ByVal anoEconomico As Integer,
                       ByVal anoLectivo As String, ByVal mes As Integer, ByVal nifEntidade As String, ByVal responsavel As String, ByVal email As String,
                       ByVal telefone As String, ByVal fax As String, ByVal estabelecimentosRefeicao As List(Of DTOCantinaEscola), ByVal auxilios As DTOExpMISIAuxilios,
                       ByVal seguroEscolar As DTOExpMISISeguroEscolar, ByVal leiteEscolar As List(Of DTOExpMISILeiteEscolar), ByVal mapa7A As DTOAnaliseFinanceiraMisi,
                       ByVal balanco As DTOBalancoMercadorias, ByVal transportados As List(Of DTOAlunosTransportados), ByVal ase As List(Of DTOAlunosAse),
                       ByVal logs As List(Of DTOExpSaseMISILOG))
            ' Each assignment is qualified with Me because the parameters differ from the
            ' properties only in letter case, and Visual Basic names are case-insensitive. Without
            ' Me, a line like Mes = mes would assign the parameter to itself.
            Me.PK_ExportacaoMISI = pkExportacaoMISI
            Me.CodigoEscolaAgrupamento = codigoEscolaAgrupamento
            Me.DataExportacao = dataExportacao
            Me.AnoEconomico = anoEconomico
            Me.AnoLectivo = anoLectivo
            Me.Mes = mes
            Me.NifEntidade = nifEntidade
            Me.Responsavel = responsavel
            Me.Email = email
            Me.Telefone = telefone
            Me.Fax = fax
            Me.EstabelecimentosRefeicao = estabelecimentosRefeicao
            Me.Auxilios = auxilios
            Me.SeguroEscolar = seguroEscolar
            Me.LeiteEscolar = leiteEscolar
            Me.Mapa7A = mapa7A
            Me.Balanco = balanco
            Me.Transportados = transportados
            Me.ASE = ase
            Me.Logs = logs
        End Sub
    End Class
End Namespace
