Imports InovarDal.SubSonicHelper
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class RefeitorioService

        ' No DAL record holds the food supplements given by the canteens: the table S_SuplementosAlimentares of
        ' the SASE database, created when missing (as ResticoesDisciplinasBlocosService creates its table), with the
        ' columns DTOSuplementosAlimentares carries.
        Private Const TabelaSuplementos As String = "S_SuplementosAlimentares"
        ''' <summary>
        ''' The flag is shared by every instance in the process and is set only after the create
        ''' statement succeeds. Once set, later calls skip the database round trip.
        ''' </summary>
        Private Shared TabelaSuplementosCriada As Boolean

        Private Shared Sub CriaTabelaSuplementos()
            If TabelaSuplementosCriada Then Return
            ' The OBJECT_ID check creates the table only when it is missing, so existing rows
            ' survive repeated calls. Ciclo and Escalao are stored as integers and named through
            ' the arrays below.
            MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                               "IF OBJECT_ID(N'dbo." & TabelaSuplementos & "', N'U') IS NULL " &
                               "CREATE TABLE dbo." & TabelaSuplementos & " (PK_SuplementoAlimentar INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                               "FK_Escola INT NOT NULL, FK_EscolaAgrup INT NOT NULL, AnoLectivo INT NOT NULL, Mes INT NOT NULL, " &
                               "Ciclo INT NOT NULL, Escalao INT NOT NULL, TotalAlunos INT NOT NULL, TotalSuplementos INT NOT NULL)",
                               MilaLia.Core.SQL.EmptyParam)
            TabelaSuplementosCriada = True
        End Sub

        ''' <summary>
        ''' The stored Ciclo is an index into this array: 0 is pre-school and 4 is secondary. The
        ''' stored Escalao works the same way: 0 means no bracket, and 1 to 3 mean A to C.
        ''' </summary>
        Private Shared ReadOnly NomesCiclos As String() = {"Pré-Escolar", "1.º Ciclo", "2.º Ciclo", "3.º Ciclo", "Secundário"}
        Private Shared ReadOnly NomesEscaloes As String() = {"Sem Escalão", "A", "B", "C"}

        ''' <summary>
        ''' The school's food supplements of that school year and month, by grouping, each line with its grouping's
        ''' name and MISI code and its cycle's and bracket's names.
        ''' </summary>
        Public Function GetSuplementosAlimentares(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Mes As Integer) As Dictionary(Of Integer, List(Of DTOSuplementosAlimentares))
            CriaTabelaSuplementos()
            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                "SELECT PK_SuplementoAlimentar, FK_EscolaAgrup, Ciclo, Escalao, TotalAlunos, TotalSuplementos FROM dbo." & TabelaSuplementos &
                " WHERE FK_Escola = @escola AND AnoLectivo = @ano AND Mes = @mes ORDER BY FK_EscolaAgrup, Ciclo, Escalao",
                MilaLia.Core.SQL.Parameter("escola", IDEscola), MilaLia.Core.SQL.Parameter("ano", AnoLectivo), MilaLia.Core.SQL.Parameter("mes", Mes))
            ' The result is keyed by school grouping. Each grouping's record is loaded once per
            ' call and cached in the second dictionary.
            Dim d As New Dictionary(Of Integer, List(Of DTOSuplementosAlimentares))
            Dim agrupamentos As New Dictionary(Of Integer, InovarDal.DALIDENT.EscolasAgrupamento)
            For Each r As DataRow In dt.Rows
                Dim idAg As Integer = r.Try("FK_EscolaAgrup", 0)
                ' The grouping's record is loaded by key. When no record exists, IsNew is true,
                ' and its name and code below become "".
                If Not agrupamentos.ContainsKey(idAg) Then agrupamentos(idAg) = New InovarDal.DALIDENT.EscolasAgrupamento(idAg)
                Dim ag = agrupamentos(idAg)
                Dim ciclo As Integer = r.Try("Ciclo", 0)
                Dim escalao As Integer = r.Try("Escalao", 0)
                If Not d.ContainsKey(idAg) Then d(idAg) = New List(Of DTOSuplementosAlimentares)
                ' An index outside an array gives an empty name: Ciclo 5 or -1 both give "". Rows
                ' are appended in query order, so each grouping's list is sorted by cycle and then
                ' by bracket.
                d(idAg).Add(New DTOSuplementosAlimentares(r.Try("PK_SuplementoAlimentar", 0), idAg, If(ag.IsNew, "", ag.NomeEscola),
                                                          ciclo, If(ciclo >= 0 AndAlso ciclo < NomesCiclos.Length, NomesCiclos(ciclo), ""),
                                                          escalao, If(escalao >= 0 AndAlso escalao < NomesEscaloes.Length, NomesEscaloes(escalao), ""),
                                                          r.Try("TotalAlunos", 0), r.Try("TotalSuplementos", 0), If(ag.IsNew, "", ag.CodigoEscolaMISI)))
            Next
            Return d
        End Function

    End Class
End Namespace
