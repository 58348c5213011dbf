Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
    ''' <summary>
    ''' The teachers' overtime hours imported for payment (DTOHoraExtraImportada): kept one row per hour in the
    ''' payroll database's HoraExtraImportada table, with the DTO's fields as columns, created when missing (it sits
    ''' beside VencHorasExtraRetroativo). The payroll classifies each hour into its cell (first or later hour of the
    ''' week, day or night, teaching or not) and marks the hours paid in the month it processes them.
    ''' </summary>
    Public Class ImportacaoHorasExtraService

        Private Shared ReadOnly Property Cn As String
            Get
                Return SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal
            End Get
        End Property

        Private Const CriaTabela As String =
            "IF OBJECT_ID(N'dbo.HoraExtraImportada', N'U') IS NULL " &
            "CREATE TABLE dbo.HoraExtraImportada (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdProfessor INT NOT NULL, Nif NVARCHAR(20) NULL, Data DATETIME NULL, Hora TIME NOT NULL, " &
            "Letiva BIT NOT NULL DEFAULT 0, Noturna BIT NOT NULL DEFAULT 0, PrimeiraHoraSemana BIT NOT NULL DEFAULT 0, Importado BIT NOT NULL DEFAULT 0, AtribuidaHorario BIT NOT NULL DEFAULT 0, " &
            "Paga BIT NOT NULL DEFAULT 0, AnoProcessamento INT NOT NULL DEFAULT 0, MesProcessamento INT NOT NULL DEFAULT 0, Estado INT NOT NULL DEFAULT 0, ValorCabimentar FLOAT NOT NULL DEFAULT 0, " &
            "IdTurma INT NULL, IdDisciplina INT NULL, Categoria NVARCHAR(100) NULL, NumeroTurno INT NOT NULL DEFAULT 0, FkTipoDisciplina INT NOT NULL DEFAULT 0, GrupoApoio NVARCHAR(100) NULL, " &
            "IdAtividadeNaoLectiva INT NULL, IdProfessorAtividadeNaoLectiva INT NULL, IdHoraAgse BIGINT NULL, AppItem INT NOT NULL DEFAULT 0, IdGrupoOpcaoDisciplinar INT NULL, " &
            "NomeAprovador NVARCHAR(255) NULL, NifAprovador NVARCHAR(20) NULL, ModifiedBy NVARCHAR(100) NULL, ModifiedOn DATETIME NULL)"

        Private Shared Sub GaranteTabela()
            SQL.X(Cn, CriaTabela)
        End Sub

        ''' <summary>The teacher's overtime hours dated within the period (both ends included), by date and hour.</summary>
        Public Shared Function GetHorasExtraPorPeriodo(IdProfessor As Integer, DataInicio As Date, DataTermo As Date) As List(Of DTOHoraExtraImportada)
            GaranteTabela()
            Dim T As DataTable = SQL.Q(Cn, "SELECT * FROM dbo.HoraExtraImportada WHERE (IdProfessor = @Prof) AND (Data >= @Ini) AND (Data < @Fim) ORDER BY Data, Hora",
                                       SQL.Parameter("Prof", IdProfessor), SQL.Parameter("Ini", DataInicio.Date), SQL.Parameter("Fim", DataTermo.Date.AddDays(1)))
            Return T.Rows.Cast(Of DataRow).Select(Function(R) ParaDto(R)).ToList()
        End Function

        ''' <summary>Fills the DTO's writable fields from the row's columns of the same name (null: the field's default).</summary>
        Friend Shared Function ParaDto(R As DataRow) As DTOHoraExtraImportada
            Dim D As New DTOHoraExtraImportada
            For Each P In GetType(DTOHoraExtraImportada).GetProperties()
                If Not P.CanWrite OrElse Not R.Table.Columns.Contains(P.Name) OrElse R.IsNull(P.Name) Then Continue For
                Dim V As Object = R(P.Name)
                Dim Tipo As Type = If(Nullable.GetUnderlyingType(P.PropertyType), P.PropertyType)
                P.SetValue(D, If(Tipo.IsInstanceOfType(V), V, Convert.ChangeType(V, Tipo)))
            Next
            Return D
        End Function

        ''' <summary>
        ''' After a payslip's overtime back-pay months are removed: each month no back-pay record of the person still
        ''' covers has its hours marked unpaid again (not paid, no processing year or month).
        ''' </summary>
        Public Shared Sub ReverterPagamentoSeNaoReferenciado(FKPessoal As Integer, Meses As List(Of Tuple(Of Integer, Integer)), LogIp As String)
            If Meses Is Nothing OrElse Meses.Count = 0 Then Exit Sub
            GaranteTabela()
            For Each M In Meses
                Dim Ainda As Integer = SQL.S(Of Integer)(Cn, "SELECT COUNT(*) FROM " & GetType(PessoalOrmModel.VencHorasExtraRetroativo).Name & " WHERE (FK_Pessoal = @Pessoal) AND (Ano = @Ano) AND (Mes = @Mes)",
                                                         SQL.Parameter("Pessoal", FKPessoal), SQL.Parameter("Ano", M.Item1), SQL.Parameter("Mes", M.Item2))
                If Ainda > 0 Then Continue For
                SQL.X(Cn, "UPDATE h SET h.Paga = 0, h.AnoProcessamento = 0, h.MesProcessamento = 0, h.ModifiedBy = @By, h.ModifiedOn = GETDATE() " &
                          "FROM dbo.HoraExtraImportada h WHERE (h.Nif = (SELECT TOP 1 CAST(CAST(p.CF AS BIGINT) AS NVARCHAR(20)) FROM " & InovarDal.DALPESSOAL.Tables.Pessoal & " p WHERE p.PK_Pessoal = @Pessoal)) " &
                          "AND (YEAR(h.Data) = @Ano) AND (MONTH(h.Data) = @Mes)",
                      SQL.Parameter("By", Left(If(LogIp, ""), 100)), SQL.Parameter("Pessoal", FKPessoal), SQL.Parameter("Ano", M.Item1), SQL.Parameter("Mes", M.Item2))
            Next
        End Sub

        ''' <summary>The person's overtime hours processed in that payroll year and month are unpaid again (not paid, no processing year or month).</summary>
        Public Shared Sub ReverterPagamentoDoProcessamento(FKPessoal As Integer, AnoProcessamento As Integer, MesProcessamento As Integer, LogIp As String)
            GaranteTabela()
            SQL.X(Cn, "UPDATE h SET h.Paga = 0, h.AnoProcessamento = 0, h.MesProcessamento = 0, h.ModifiedBy = @By, h.ModifiedOn = GETDATE() " &
                      "FROM dbo.HoraExtraImportada h WHERE (h.Nif = (SELECT TOP 1 CAST(CAST(p.CF AS BIGINT) AS NVARCHAR(20)) FROM " & InovarDal.DALPESSOAL.Tables.Pessoal & " p WHERE p.PK_Pessoal = @Pessoal)) " &
                      "AND (h.AnoProcessamento = @Ano) AND (h.MesProcessamento = @Mes)",
                  SQL.Parameter("By", Left(If(LogIp, ""), 100)), SQL.Parameter("Pessoal", FKPessoal), SQL.Parameter("Ano", AnoProcessamento), SQL.Parameter("Mes", MesProcessamento))
        End Sub

        ''' <summary>
        ''' Counts one hour in its cell: first (1) or later (2) hour of the week, day (D) or night (N); teaching hours
        ''' go to the _L cells of the pay year or the _LR cells of an earlier year, other hours to the plain cells of
        ''' the pay year or the _AA cells of an earlier year. Neither year flag set: nothing is counted.
        ''' </summary>
        Public Shared Sub AcumulaNaCelula(Acum As ContagemCelulaHorasExtra, Letiva As Boolean, Noturna As Boolean, PrimeiraHoraSemana As Boolean, AnoCorrente As Boolean, AnoAnterior As Boolean)
            If Acum Is Nothing Then Exit Sub
            Dim Primeira As Boolean = PrimeiraHoraSemana
            If Letiva Then
                If AnoCorrente Then
                    If Noturna Then
                        If Primeira Then Acum.H1N_L += 1 Else Acum.H2N_L += 1
                    Else
                        If Primeira Then Acum.H1D_L += 1 Else Acum.H2D_L += 1
                    End If
                ElseIf AnoAnterior Then
                    If Noturna Then
                        If Primeira Then Acum.H1N_LR += 1 Else Acum.H2N_LR += 1
                    Else
                        If Primeira Then Acum.H1D_LR += 1 Else Acum.H2D_LR += 1
                    End If
                End If
            Else
                If AnoCorrente Then
                    If Noturna Then
                        If Primeira Then Acum.H1N += 1 Else Acum.H2N += 1
                    Else
                        If Primeira Then Acum.H1D += 1 Else Acum.H2D += 1
                    End If
                ElseIf AnoAnterior Then
                    If Noturna Then
                        If Primeira Then Acum.H1N_AA += 1 Else Acum.H2N_AA += 1
                    Else
                        If Primeira Then Acum.H1D_AA += 1 Else Acum.H2D_AA += 1
                    End If
                End If
            End If
        End Sub

    End Class
End Namespace
