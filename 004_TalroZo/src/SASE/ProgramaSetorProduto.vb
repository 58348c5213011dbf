Imports InovarDal

Namespace SASE

    ''' <summary>
    ''' The sectors (E_Sector, the Fk_Sector of a product's configuration) that the SIGE product import
    ''' sorts the SIGE families into.
    ''' </summary>
    Public NotInheritable Class ProgramaSetorProduto

        ' The canteen is sector 20, as ArmazensService.GetIdArmazemByEscolaAgrupamento finds the canteen's warehouses.
        Public Const Refeitorio As Integer = 20

        Private Shared _setores As List(Of Tuple(Of Integer, String))
        Private Shared ReadOnly _lock As New Object

        Private Sub New()
        End Sub

        ' The other sectors no file values: they are read from E_Sector by the words the import matches the SIGE families by.
        Public Shared ReadOnly Property Auxilio As Integer
            Get
                Return PorNome("AUXILIO", "AUXÍLIO")
            End Get
        End Property

        Public Shared ReadOnly Property Bufete As Integer
            Get
                Return PorNome("BUFETE")
            End Get
        End Property

        Public Shared ReadOnly Property Papelaria As Integer
            Get
                Return PorNome("PAPELARIA")
            End Get
        End Property

        Public Shared ReadOnly Property Seguros As Integer
            Get
                Return PorNome("SEGUROS")
            End Get
        End Property

        Public Shared ReadOnly Property Transporte As Integer
            Get
                Return PorNome("TRANSPORTE")
            End Get
        End Property

        Public Shared ReadOnly Property Leite As Integer
            Get
                Return PorNome("LEITE")
            End Get
        End Property

        ''' <summary>The first sector (by key) whose description holds one of the words; 0 when none does.</summary>
        Private Shared Function PorNome(ParamArray palavras As String()) As Integer
            SyncLock _lock
                If _setores Is Nothing Then
                    Dim dt As DataTable = DALSASE.DB.Select(DALSASE.Sector.Columns.Pk_Sector, DALSASE.Sector.Columns.DescricaoSector) _
                        .From(DALSASE.Sector.Schema).OrderAsc(DALSASE.Sector.Columns.Pk_Sector).ExecuteDataSet().Tables(0)
                    _setores = New List(Of Tuple(Of Integer, String))
                    For Each r As DataRow In dt.Rows
                        _setores.Add(Tuple.Create(CInt(r(0)), If(IsDBNull(r(1)), "", UCase(CStr(r(1))))))
                    Next
                End If
            End SyncLock
            For Each s In _setores
                If s.Item1 = Refeitorio Then Continue For
                If palavras.Any(Function(p) s.Item2.Contains(p)) Then Return s.Item1
            Next
            Return 0
        End Function

    End Class

    ''' <summary>
    ''' The kinds of stock exit (S_ProdutoSaida.Fk_TipoSaida) under the name the SIGE import uses, the same
    ''' values as EnumTipoSaida.
    ''' </summary>
    Public Enum ProgramaTipoSaidaProduto
        EncomendaRefeitorio = EnumTipoSaida.EncomendaRefeitorio
        ' No file values it: the next kind after the one EnumTipoSaida gives, as the callers list them.
        ConsumoMovimento = 2
    End Enum

End Namespace
