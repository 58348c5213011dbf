' Provides the receipt records of one school and fiscal year: listing, saving, deleting, checking
' number uniqueness and proposing the next number. Each query filters by school id and fiscal
' year, so the same receipt number can repeat across schools or years. Listing turns database rows
' into DTORecibo objects. Saving copies a DTORecibo back onto a Recibo record. A caller can use
' CheckNumReciboJaExiste and GetUltimoNumeroRecibo before SaveRecibo to pick or validate a number.
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports SubSonic

Namespace SASE

    Public Class RecibosService

        ''' <summary>
        ''' Rows come newest first by receipt date, and each missing column falls back to zero or an
        ''' empty string.
        ''' </summary>
        Public Function GetListaRecibos(IDEscola As Integer, AnoEconomico As Integer) As List(Of DTORecibo)
            Dim lst As New List(Of DTORecibo)
            Dim ds As DataSet = DB.Select.From(Recibo.Schema).Where(Recibo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Recibo.Columns.AnoEconomico).IsEqualTo(AnoEconomico).OrderDesc(Recibo.Columns.DataRecibo).ExecuteDataSet()
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim PKRecibo As Integer = dr.Try("PK_Recibo", 0)
                Dim FK_Fornecedor As Integer = dr.Try("FK_Fornecedor", 0)
                Dim NumeroRecibo As String = dr.Try(Of String)("NumeroRecibo", "")
                ' A missing date becomes the 1900-01-01 sentinel, which is then shown as an empty
                ' string rather than as a real date.
                Dim DataRecibo As Date = dr.Try(Of Date)("DataRecibo", New Date(1900, 1, 1))
                Dim DataReciboStr As String = If(DataRecibo <> New Date(1900, 1, 1), DataRecibo.To_ddmmyyyy_ZeroPadded(), "")
                Dim NIFEntidade As String = dr.Try(Of String)("NIFEntidade", "")
                Dim NomeEntidade As String = dr.Try(Of String)("NomeEntidade", "")
                Dim ValorRecibo As Double = dr.Try(Of Double)("ValorRecibo", 0.0)
                Dim Descricao As String = dr.Try(Of String)("Descricao", "")
                Dim FormaPagamento As String = dr.Try(Of String)("FormaPagamento", "")
                Dim NumeroCheque As String = dr.Try(Of String)("NumeroCheque", "")
                Dim NomeBanco As String = dr.Try(Of String)("NomeBanco", "")
                lst.Add(New DTORecibo(PKRecibo, FK_Fornecedor, NumeroRecibo, DataReciboStr, NIFEntidade, NomeEntidade, Descricao, ValorRecibo, FormaPagamento, NumeroCheque, NomeBanco))
            Next
            Return lst
        End Function

        ''' <summary>
        ''' The Recibo is built from dto.PK_Recibo and overwritten field by field. The key read
        ''' after Save() is returned, so the caller gets the stored record's id.
        ''' </summary>
        Public Function SaveRecibo(IDEscola As Integer, AnoEconomico As Integer, dto As DTORecibo) As Integer
            Dim rcbl As New Recibo(dto.PK_Recibo)
            rcbl.Fk_Escola = IDEscola
            rcbl.AnoEconomico = AnoEconomico
            rcbl.NumeroRecibo = dto.Numero_Recibo
            ' The text date from the DTO is parsed by UtilService.CDateMinha, and .Date drops any
            ' time part.
            rcbl.DataRecibo = UtilService.CDateMinha(dto.Data_Recibo).Date
            rcbl.Fk_Fornecedor = dto.FK_Fornecedor
            rcbl.NIFEntidade = dto.NIF_Entidade
            rcbl.NomeEntidade = dto.Nome_Entidade
            rcbl.Descricao = dto.Descricao_Recibo
            rcbl.ValorRecibo = dto.Valor_Recibo
            rcbl.FormaPagamento = dto.Forma_Pagamento
            rcbl.NumeroCheque = dto.Numero_Cheque
            rcbl.NomeBanco = dto.Nome_Banco
            rcbl.Save()

            Return rcbl.Pk_Recibo
        End Function

        Public Sub DeleteRecibo(PKRecibo As Integer, AnoEconomico As Integer, Utilizador As String)

            ' The log entry is written only for a nonzero key. The record is loaded first so its
            ' receipt number can go into the log text.
            If PKRecibo <> 0 Then
                Dim auxservice As New AuxiliosGalmelioService
                Dim rcb As New Recibo(PKRecibo)
                Dim Descricao As String = "Apagou Recibo Nº " & rcb.NumeroRecibo & " Com PK = " & PKRecibo
                Call auxservice.SaveLog("APAGOU RECIBO", PKRecibo, "", Descricao, AnoEconomico, "", Utilizador)

            End If

            ' The delete runs whether or not a log entry was written. It must come after the log,
            ' because the log reads the number from the row.
            Recibo.Delete(PKRecibo)

        End Sub

        ''' <summary>
        ''' The record's own key is excluded, so re-saving an edited receipt with its unchanged
        ''' number does not count as a duplicate. The result is True when any other row in the same
        ''' school and year has this number.
        ''' </summary>
        Public Function CheckNumReciboJaExiste(IDEscola As Integer, AnoEconomico As Integer, PKRecibo As Integer, NumRecibo As String) As Boolean
            Dim ds As DataSet = DB.Select(Recibo.Columns.Pk_Recibo).From(Recibo.Schema).Where(Recibo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(Recibo.Columns.AnoEconomico).IsEqualTo(AnoEconomico).And(Recibo.Columns.Pk_Recibo).IsNotEqualTo(PKRecibo) _
                .And(Recibo.Columns.NumeroRecibo).IsEqualTo(NumRecibo).ExecuteDataSet

            If ds.Tables(0).Rows.Count = 0 Then Return False Else Return True

        End Function

        Public Function GetUltimoNumeroRecibo(IDEscola As Integer, AnoEconomico As Integer) As Integer
            Dim UltNum As Integer = 0
            Dim ds As DataSet = DB.Select(Recibo.Columns.NumeroRecibo).From(Recibo.Schema).Where(Recibo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(Recibo.Columns.AnoEconomico).IsEqualTo(AnoEconomico).ExecuteDataSet

            ' Numbers are compared as integers, not text. For stored numbers "3", "12" and "A7",
            ' "A7" is skipped and 12 wins over 3.
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim NumDR As String = dr.Try(Of String)("NumeroRecibo", "")
                If IsNumeric(NumDR) Then
                    If CInt(NumDR) > UltNum Then UltNum = CInt(NumDR)
                End If
            Next

            ' Following the example above, the result is 13. With no numeric numbers at all, the
            ' result is 1.
            Return (UltNum + 1) 'Incrementa +1

        End Function

    End Class

End Namespace
