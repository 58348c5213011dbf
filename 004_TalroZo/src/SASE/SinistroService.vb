Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    ''' <summary>The school insurance's accident records (SE_Sinistro) as the accident prints read them.</summary>
    Public Class SinistroService

        ' The pedestrian accident's details (driver, vehicle, witnesses) have no DAL record: the table
        ' SE_SinistroAtropelamentoDetalhe of the SASE database, one row per accident, created when missing (as
        ' ResticoesDisciplinasBlocosService creates its table), with DetalhesAtropelamento's fields as columns.
        Private Const TabelaDetalhes As String = "SE_SinistroAtropelamentoDetalhe"
        ''' <summary>
        ''' The flag is shared by every instance in the process and is set only after the create
        ''' statement succeeds, so a failed create is tried again on the next call.
        ''' </summary>
        Private Shared TabelaDetalhesCriada As Boolean

        Private Shared Sub CriaTabelaDetalhes()
            If TabelaDetalhesCriada Then Return
            ' Each string property of DetalhesAtropelamento becomes a nullable NVARCHAR(500)
            ' column, named as Campos gives it. The list is used only when the table is created. A
            ' property added later gets no column in a table that already exists, and reading the
            ' details then leaves that property "".
            Dim colunas As String = String.Join(", ", DetalhesAtropelamento.Campos.Select(Function(c) c & " NVARCHAR(500) NULL"))
            MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                               "IF OBJECT_ID(N'dbo." & TabelaDetalhes & "', N'U') IS NULL " &
                               "CREATE TABLE dbo." & TabelaDetalhes & " (PK_SinistroAtropelamentoDetalhe INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FK_Sinistro INT NOT NULL, " & colunas & ")",
                               MilaLia.Core.SQL.EmptyParam)
            TabelaDetalhesCriada = True
        End Sub

        ''' <summary>
        ''' The pedestrian accident of that school year with its details; throws when the record is not a pedestrian
        ''' accident of that year.
        ''' </summary>
        Public Function LoadAtropelamento(ByVal IDSinistro As Integer, ByVal AnoLectivo As Integer) As Atropelamento_View
            ' Filtering by both key and school year means a key from another year finds no row and
            ' throws below.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                "SELECT * FROM dbo.SE_Sinistro WHERE PK_Sinistro = @id AND AnoLectivo = @ano", MilaLia.Core.SQL.Parameter("id", IDSinistro), MilaLia.Core.SQL.Parameter("ano", AnoLectivo))
            If dt.Rows.Count = 0 Then Throw New ArgumentException("Não existe o sinistro " & IDSinistro & " no ano letivo " & AnoLectivo & ".")
            Dim r As DataRow = dt.Rows(0)
            ' r.Try gives False when the column is NULL, so a record with no pedestrian flag is
            ' treated as not being a pedestrian accident.
            If Not r.Try("Atropelamento", False) Then Throw New ArgumentException("O sinistro " & IDSinistro & " não é um atropelamento.")
            ' Columns that the DAL record does not hold (place, injured part, hospital, enrolment) are read when the
            ' table has them, else left empty.
            Dim s As New SinistroAtropelamento With {
                .Id = r.Try("PK_Sinistro", 0),
                .Numero = r.Try("Numero", 0),
                .Data = r.Try("DataHora", DateTime.MinValue),
                .FK_Turma = r.Try("FK_Turma", 0),
                .FK_Matricula = r.Try("FK_Matricula", 0),
                .Nome_Turma = r.Try("Turma", ""),
                .Ano_Turma = r.Try("Ano", ""),
                .Matricula_Basico = r.Try("MatriculaInovarAlunos", False),
                .Matricula_Profissional = r.Try("MatriculaInovarProfissional", False),
                .Matricula_EFA = r.Try("MatriculaInovarEFA", False),
                .FkLocalSinistro = r.Try("FK_LocalSinistro", 0),
                .FkLocalCorpoLesionado = r.Try("FK_LocalCorpoLesionado", 0),
                .Hospital = r.Try("Hospital", "")}

            ' The details table is created if needed before it is read, so the first print on a
            ' fresh database doesn't fail.
            CriaTabelaDetalhes()
            ' When an accident has several detail rows, ordering by key descending and taking TOP
            ' 1 returns the one with the highest key.
            Dim det As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                "SELECT TOP 1 * FROM dbo." & TabelaDetalhes & " WHERE FK_Sinistro = @id ORDER BY PK_SinistroAtropelamentoDetalhe DESC", MilaLia.Core.SQL.Parameter("id", IDSinistro))
            Dim d As New DetalhesAtropelamento
            ' Without a detail row, every field keeps its default of "", so the print shows empty
            ' fields rather than failing.
            If det.Rows.Count > 0 Then d.Preenche(det.Rows(0))
            Return New Atropelamento_View With {.Sinistro = s, .Detalhes = d}
        End Function

    End Class

    ''' <summary>A pedestrian accident with its details.</summary>
    Public Class Atropelamento_View
        Public Property Sinistro As SinistroAtropelamento
        Public Property Detalhes As DetalhesAtropelamento
    End Class

    ''' <summary>The accident record's fields the prints use.</summary>
    Public Class SinistroAtropelamento
        Public Property Id As Integer
        Public Property Numero As Integer
        Public Property Data As DateTime
        Public Property FK_Turma As Integer
        Public Property FK_Matricula As Integer
        Public Property Nome_Turma As String
        Public Property Ano_Turma As String
        Public Property Matricula_Basico As Boolean
        Public Property Matricula_Profissional As Boolean
        Public Property Matricula_EFA As Boolean
        Public Property FkLocalSinistro As Integer
        Public Property FkLocalCorpoLesionado As Integer
        Public Property Hospital As String
    End Class

    ''' <summary>A pedestrian accident's details: the driver, the vehicle, the pupil's route and up to three witnesses.</summary>
    Public Class DetalhesAtropelamento
        Public Property AcompanhamentoAluno As String = ""
        Public Property ApoliceVeiculo As String = ""
        ''' <summary>
        ''' A leading underscore is dropped from the column name, so this property is stored as
        ''' CausaProvavelAcidente. The same holds for the witnesses' telephone properties.
        ''' </summary>
        Public Property _CausaProvavelAcidente As String = ""
        Public Property CompanhiaSegurosVeiculo As String = ""
        Public Property DanosNoVeiculo As String = ""
        Public Property DistanciaCasaEscola As String = ""
        Public Property EnderecoAtropelante As String = ""
        Public Property EntidadeEmissoraAtropelante As String = ""
        Public Property EntidadeQueTomouNotaDoAtropelamento As String = ""
        Public Property EstadoCivilAtropelante As String = ""
        Public Property HorarioEntradaAluno As String = ""
        Public Property HorarioSaidaAluno As String = ""
        Public Property NLicConducaoAtropelante As String = ""
        Public Property MatriculaAtropelante As String = ""
        Public Property NomeAtropelante As String = ""
        Public Property ProfissaoAtropelante As String = ""
        Public Property NomeProprietarioVeiculo As String = ""
        Public Property EnderecoPropreatarioVeiculo As String = ""
        Public Property Observacoes As String = ""
        Public Property TipoLesao As String = ""
        Public Property TipoVeiculo As String = ""
        Public Property Testemunha1Nome As String = ""
        Public Property Testemunha1Profissao As String = ""
        Public Property Testemunha1Endereco As String = ""
        Public Property _Testemunha1Telefone As String = ""
        Public Property Testemunha2Nome As String = ""
        Public Property Testemunha2Profissao As String = ""
        Public Property Testemunha2Endereco As String = ""
        Public Property _Testemunha2Telefone As String = ""
        Public Property Testemunha3Nome As String = ""
        Public Property Testemunha3Profissao As String = ""
        Public Property Testemunha3Endereco As String = ""
        Public Property _Testemunha3Telefone As String = ""

        ''' <summary>The stored columns: the properties' names without the leading underscore.</summary>
        Friend Shared ReadOnly Property Campos As IEnumerable(Of String)
            Get
                ' Only String properties are stored, and a leading underscore is trimmed:
                ' _Testemunha1Telefone becomes Testemunha1Telefone. Preenche uses the same filter
                ' and trim, so the table's column names and the properties always match by name,
                ' whatever order reflection returns them in.
                Return GetType(DetalhesAtropelamento).GetProperties().Where(Function(p) p.PropertyType Is GetType(String)).Select(Function(p) p.Name.TrimStart("_"c))
            End Get
        End Property

        Friend Sub Preenche(ByVal r As DataRow)
            For Each p In GetType(DetalhesAtropelamento).GetProperties().Where(Function(x) x.PropertyType Is GetType(String))
                ' Each string property is set from the column of its trimmed name. A NULL value,
                ' or a column the table lacks, leaves "" through r.Try.
                p.SetValue(Me, r.Try(p.Name.TrimStart("_"c), ""))
            Next
        End Sub
    End Class
End Namespace
