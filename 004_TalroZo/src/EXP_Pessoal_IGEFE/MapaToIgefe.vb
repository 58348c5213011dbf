Namespace EXP_Pessoal_IGEFE
    ''' <summary>
    ''' The school's codes as the IGeFE files carry them. Places go by their official DICOFRE codes (district 2 digits,
    ''' municipality 4, parish 6) as the school holds them; links by their ME code (Me_Acessos.CodVinc).
    ''' </summary>
    Public Module MapaToIgefe

        Private ReadOnly CacheVinculos As New Dictionary(Of Integer, String)

        ''' <summary>The civil-status key as the file carries it ("0" when none).</summary>
        Public Function MapEstadoCivil(IDEstadoCivil As Integer) As String
            Return Math.Max(0, IDEstadoCivil).ToString()
        End Function

        Public Function MapDistrito(Codigo As String) As String
            Return Codigo_(Codigo, 2)
        End Function

        Public Function MapConcelho(Codigo As String) As String
            Return Codigo_(Codigo, 4)
        End Function

        Public Function MapFreguesia(Codigo As String) As String
            Return Codigo_(Codigo, 6)
        End Function

        Private Function Codigo_(Codigo As String, Digitos As Integer) As String
            Dim C As String = Trim(If(Codigo, "")).Replace(".", "").Replace(" ", "")
            If C = "" Then C = "0"
            If C.Length > Digitos Then Return C.Substring(C.Length - Digitos)
            Return C.PadLeft(Digitos, "0"c)
        End Function

        ''' <summary>The link's ME code (Me_Acessos.CodVinc); "0" when the link has none.</summary>
        Public Function MapVinculo(FKVinculo As Integer) As String
            SyncLock CacheVinculos
                Dim C As String = Nothing
                If CacheVinculos.TryGetValue(FKVinculo, C) Then Return C
                Dim V As New InovarDal.DALPESSOAL.Me_Acesso(FKVinculo)
                C = If(V.IsNew, "0", V.CodVinc.ToString())
                CacheVinculos(FKVinculo) = C
                Return C
            End SyncLock
        End Function

        ''' <summary>
        ''' The category's ME code; none is "99". Teachers' categories 39, 40 and 41 go as 99, as the MISI staff export
        ''' sends them (ExportacoesService).
        ''' </summary>
        Public Function MapCategoriaProfissional(Codigo As String, Docente As Boolean) As String
            Dim C As String = Trim(If(Codigo, ""))
            If C = "" OrElse C = "0" Then Return "99"
            If Docente AndAlso (C = "39" OrElse C = "40" OrElse C = "41") Then Return "99"
            Return C
        End Function

        ''' <summary>Whether the fiscal civil status is married or in a civil partnership ("C", "Casado", "U", "União de facto").</summary>
        Public Function IsCasadoParaIRS(EstadoCivil As String) As Boolean
            Dim E As String = Trim(If(EstadoCivil, "")).ToUpperInvariant()
            Return E.StartsWith("C") OrElse E.StartsWith("U")
        End Function

        ''' <summary>
        ''' The IRS withholding table (the mainland tables since 2023): work income I (single, or married with two
        ''' holders), III (married, sole holder), with disability IV and VI; awaiting retirement, the pension tables VII
        ''' (single or two holders), VIII (married, sole holder), IX (with disability).
        ''' </summary>
        Public Function MapTabelaIRS(Casado As Boolean, Titulares As Integer, Deficiente As String, AguardaAposentacao As Boolean) As String
            Dim UnicoTitular As Boolean = Casado AndAlso Titulares = 1
            Dim Def As Boolean = Trim(If(Deficiente, "")).ToUpperInvariant() = "S"
            If AguardaAposentacao Then
                If Def Then Return "IX"
                Return If(UnicoTitular, "VIII", "VII")
            End If
            If Def Then Return If(UnicoTitular, "VI", "IV")
            Return If(UnicoTitular, "III", "I")
        End Function

    End Module
End Namespace
