' Copies a staff record and its related rows through XML strings. Each constructor that takes an
' id loads the rows linked to that Pessoal key and stores each row as one XML string. Each save
' method rebuilds rows from those strings and saves them as new rows with zeroed keys, relinked to
' a given Pessoal key. GravaPessoal returns the new key in Item1, and the Grava methods of
' ObjPessoalCargo and ObjPessoalDescendente take such a key as idPessoal, so the person must be
' saved before its cargos and descendants.
Imports SubSonic

Public Class ObjPessoal
    ''' <summary>
    ''' One serialized Pessoal row, filled by the loading constructor or set by the caller before
    ''' GravaPessoal reads it.
    ''' </summary>
    Property PessoalXML As String

    ''' <summary>
    ''' One XML string per attached document; it stays empty unless the constructor was called with
    ''' ComDocumentosAnexos True.
    ''' </summary>
    Property PessoalDocumentosXML As List(Of String) = New List(Of String)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the Pessoal row for idPessoal into XML and, on request, every DocumentosPessoal row
    ''' whose Fk_Pessoal equals that id.
    ''' </summary>
    Public Sub New(idPessoal As Integer, ComDocumentosAnexos As Boolean)
        Dim objPessoal As New InovarDal.DALPESSOAL.Pessoal(idPessoal)
        PessoalXML = objPessoal.ToXML

        If ComDocumentosAnexos Then
            Dim objPD As InovarDal.DALIMAGENS.DocumentosPessoalCollection
            objPD = New InovarDal.DALIMAGENS.DocumentosPessoalCollection().Where(InovarDal.DALIMAGENS.DocumentosPessoal.Columns.Fk_Pessoal, idPessoal).Load

            For Each dp In objPD
                PessoalDocumentosXML.Add(dp.ToXML)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns (key, Nome, Cf). Item1 is 0 when the NIF check finds an existing record, and Item3
    ''' then carries the Cf followed by " JÁ EXISTE" instead of the plain Cf.
    ''' </summary>
    Public Function GravaPessoal(UtilizadorLOG As String, VerificaNIF As Boolean) As Tuple(Of Integer, String, String)
        Dim objPessoal As New InovarDal.DALPESSOAL.Pessoal
        objPessoal = objPessoal.FromXML(PessoalXML)

        ' Verifica NIF / cartão de cidadão
        If VerificaNIF Then
            ' A match stops the method before anything is saved, so neither the person nor its
            ' documents are written.
            If VerificaSePessoalExiste(CStr(objPessoal.Cf)) Then Return Tuple.Create(0, objPessoal.Nome, CStr(objPessoal.Cf) & " JÁ EXISTE")
        End If
        ' The source key is kept before it is zeroed below, because the document loop uses it to
        ' pick which documents belong to this person.
        Dim IdAntigo = objPessoal.Pk_Pessoal
        objPessoal.NumArquivo = ""
        ' The copy gets a new process number instead of keeping the source's one.
        objPessoal.Numproc = UltimoProc()

        objPessoal.Pk_Pessoal = 0
        objPessoal.Fk_TabelaUtilizadores = 0
        ' A date whose year is 1900 is treated as empty. For example, Data_Emi 1900-01-01 leaves
        ' Data_EmiHasValue False, while 1901-01-01 is kept. The same rule repeats for each date
        ' field below.
        If objPessoal.Data_EmiHasValue Then
            If objPessoal.Data_Emi.Year = 1900 Then objPessoal.Data_EmiHasValue = False
        End If
        If objPessoal.Data_ValHasValue Then
            If objPessoal.Data_Val.Year = 1900 Then objPessoal.Data_ValHasValue = False
        End If
        objPessoal.DataCessacaoFuncaoHasValue = False
        objPessoal.Fk_MotivoCessacaoFuncao = 0
        objPessoal.DescricaoCessacaoFuncoes = ""
        objPessoal.Activo = True


        If objPessoal.DataConcProfHasValue Then
            If objPessoal.DataConcProf.Year = 1900 Then objPessoal.DataConcProfHasValue = False
        End If
        If objPessoal.DataEntradaEscolaHasValue Then
            If objPessoal.DataEntradaEscola.Year = 1900 Then objPessoal.DataEntradaEscolaHasValue = False
        End If
        If objPessoal.DatainicHasValue Then
            If objPessoal.Datainic.Year = 1900 Then objPessoal.DatainicHasValue = False
        End If
        If objPessoal.DataRemuneracaoTransitoriaHasValue Then
            If objPessoal.DataRemuneracaoTransitoria.Year = 1900 Then objPessoal.DataRemuneracaoTransitoriaHasValue = False
        End If
        If objPessoal.DatasaiHasValue Then
            If objPessoal.Datasai.Year = 1900 Then objPessoal.DatasaiHasValue = False
        End If
        If objPessoal.InicioContratoHasValue Then
            If objPessoal.InicioContrato.Year = 1900 Then objPessoal.InicioContratoHasValue = False
        End If
        If objPessoal.TermoContratoHasValue Then
            If objPessoal.TermoContrato.Year = 1900 Then objPessoal.TermoContratoHasValue = False
        End If
        If objPessoal.TermoContratoHasValue Then
            If objPessoal.TermoContrato.Year = 1900 Then objPessoal.TermoContratoHasValue = False
        End If
        If objPessoal.FalecimentoHasValue Then
            If objPessoal.Falecimento.Year = 1900 Then objPessoal.FalecimentoHasValue = False
        End If
        If objPessoal.LimiteIdadeHasValue Then
            If objPessoal.LimiteIdade.Year = 1900 Then objPessoal.LimiteIdadeHasValue = False
        End If
        If objPessoal.AposentacaoDataHasValue Then
            If objPessoal.AposentacaoData.Year = 1900 Then objPessoal.AposentacaoDataHasValue = False
        End If
        If objPessoal.ExoneracaoHasValue Then
            If objPessoal.Exoneracao.Year = 1900 Then objPessoal.ExoneracaoHasValue = False
        End If

        objPessoal.EmailInstitucional = ""
        objPessoal.TelemovelInstitucional = ""

        ' After Save, the code reads Pk_Pessoal as the saved row's key, both for relinking
        ' documents and for the returned tuple.
        objPessoal.Save(UtilizadorLOG)

        For Each pdXML In PessoalDocumentosXML
            Dim objPessoalDocumentosPessoal As New InovarDal.DALIMAGENS.DocumentosPessoal

            objPessoalDocumentosPessoal = objPessoalDocumentosPessoal.FromXML(pdXML)

            ' Only documents whose Fk_Pessoal equals the source key are copied. Others are
            ' skipped, and each copy gets key 0 and points to the new person.
            If objPessoalDocumentosPessoal.Fk_Pessoal = IdAntigo Then
                objPessoalDocumentosPessoal.Pk_DocumentosPessoal = 0
                objPessoalDocumentosPessoal.Fk_Pessoal = objPessoal.Pk_Pessoal
                objPessoalDocumentosPessoal.Save(UtilizadorLOG)
            End If


        Next
        Return Tuple.Create(objPessoal.Pk_Pessoal, objPessoal.Nome, CStr(objPessoal.Cf))
    End Function

    ''' <summary>
    ''' Looks up a Pessoal row by Cf. It returns False when no row is found (IsNew) or when Deleted
    ''' is set and True, and True when Deleted is empty or False.
    ''' </summary>
    Public Function VerificaSePessoalExiste(nif As String) As Boolean
        Dim item As New InovarDal.DALPESSOAL.Pessoal(InovarDal.DALPESSOAL.Pessoal.Columns.Cf, nif)

        If item.IsNew Then
            Return False
        Else
            If item.DeletedHasValue Then
                If item.Deleted Then
                    Return False
                End If
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Next process number is the service's last one plus one; for example, a last number of 250
    ''' gives 251.
    ''' </summary>
    Private Function UltimoProc() As Integer
        Dim Servico As New TalroZo.Pessoal.PessoalService
        Return Servico.DaUltimoNumeroProcesso + 1
    End Function

End Class
Public Class ObjPessoalCargo

    ''' <summary>
    ''' One XML string per PessoalCargo row of the loaded person.
    ''' </summary>
    Property CargoXML As List(Of String) = New List(Of String)
    Public Sub New()

    End Sub

    Public Sub New(idPessoal As Integer)
        Dim objCargo As InovarDal.DALPESSOAL.PessoalCargoCollection
        objCargo = New InovarDal.DALPESSOAL.PessoalCargoCollection().Where(InovarDal.DALPESSOAL.PessoalCargo.Columns.Fk_Pessoal, idPessoal).Load
        For Each dp In objCargo
            CargoXML.Add(dp.ToXML)
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds each cargo with key 0 and Fk_Pessoal set to idPessoal, blanks year-1900 dates and
    ''' stamps CreatedBy and CreatedOn. The rows are added to one collection and written together by
    ''' a single BatchSave.
    ''' </summary>
    Public Sub Grava(idPessoal As Integer, UtilizadorLOG As String)
        Dim cargosCollection As New InovarDal.DALPESSOAL.PessoalCargoCollection
        For Each item In CargoXML
            Dim objCargoPessoal As New InovarDal.DALPESSOAL.PessoalCargo
            objCargoPessoal = objCargoPessoal.FromXML(item)
            objCargoPessoal.Pk_PessoalCargo = 0
            objCargoPessoal.Fk_Pessoal = idPessoal
            If objCargoPessoal.DataInicioHasValue Then
                If objCargoPessoal.DataInicio.Year = 1900 Then objCargoPessoal.DataInicioHasValue = False
            End If
            If objCargoPessoal.DataTermoHasValue Then
                If objCargoPessoal.DataTermo.Year = 1900 Then objCargoPessoal.DataTermoHasValue = False
            End If
            objCargoPessoal.CreatedBy = UtilizadorLOG
            objCargoPessoal.CreatedOn = Now
            cargosCollection.Add(objCargoPessoal)

        Next
        cargosCollection.BatchSave(UtilizadorLOG)
    End Sub
End Class

Public Class ObjPessoalDescendente

    ''' <summary>
    ''' One XML string per PessoalDescendente row of the loaded person.
    ''' </summary>
    Property DescendentesXML As List(Of String) = New List(Of String)

    Public Sub New()

    End Sub

    Public Sub New(idPessoal As Integer)
        Dim objPD As InovarDal.DALPESSOAL.PessoalDescendenteCollection
        objPD = New InovarDal.DALPESSOAL.PessoalDescendenteCollection().Where(InovarDal.DALPESSOAL.PessoalDescendente.Columns.Fk_Pessoal, idPessoal).Load
        For Each dp In objPD
            DescendentesXML.Add(dp.ToXML)
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as the cargo save: zero the key, relink to idPessoal, empty a
    ''' year-1900 DataNascimento, stamp the creator and write all rows with one BatchSave.
    ''' </summary>
    Public Sub Grava(idPessoal As Integer, UtilizadorLOG As String)
        Dim cDescendentes As New InovarDal.DALPESSOAL.PessoalDescendenteCollection
        For Each item In DescendentesXML
            Dim objPessoalDescendente As New InovarDal.DALPESSOAL.PessoalDescendente
            objPessoalDescendente = objPessoalDescendente.FromXML(item)

            objPessoalDescendente.Pk_PessoalDescendentes = 0
            objPessoalDescendente.Fk_Pessoal = idPessoal
            If objPessoalDescendente.DataNascimentoHasValue Then
                If objPessoalDescendente.DataNascimento.Year = 1900 Then objPessoalDescendente.DataNascimentoHasValue = False
            End If
            objPessoalDescendente.CreatedBy = UtilizadorLOG
            objPessoalDescendente.CreatedOn = Now
            cDescendentes.Add(objPessoalDescendente)
        Next

        cDescendentes.BatchSave(UtilizadorLOG)
    End Sub
End Class
