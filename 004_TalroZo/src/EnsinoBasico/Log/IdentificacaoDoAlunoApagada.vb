' Records a snapshot of a deleted student identification and reads such snapshots back for
' display. The caller of SetLog passes a DTO holding identification fields, vaccine records, photo
' bytes, parent links and extra enrolment data. SetLog serializes the DTO to JSON and hands it to
' LogService. GetLog reads entries for every type string that API.ListarTipos returns for this log
' type, deserializes each payload into a DTO and keeps those that match the process-number and
' name filters. It wraps each match in a DTOLog. The DTO shape is the contract between writer and
' reader, so renaming or retyping a property changes how previously stored JSON maps back onto it.
Imports System.Data.SqlClient
Imports InovarDal.IdentOrmModel
Imports InovarDal.Models.Ident
Imports MilaLia.Core
Imports MilaLia.Core.Database
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Messaging.Observer
Imports MilaLia.Core.Messaging.Source
Imports MilaLia.Core.Utils
Imports MilaLia.Utilizadores
Imports ServiceStack.Text
Imports ServiceStack
Imports SisoDb
Imports SisoDb.Linq
Imports SubSonic.SubStructure
Imports SubSonic.Utilities
Imports INOVARSTR = TalroZo.Autenticacao
Imports RLWS = RecorrenteService

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' Exposes this log type's filters and its API.Tipo value, and implements ILogType.GetLog to
    ''' return matching entries.
    ''' </summary>
    Friend Class IdentificacaoDoAlunoApagada
        Implements ILogType

        ''' <summary>
        ''' Holds the snapshot serialized into each log entry, and its nested classes give that
        ''' snapshot its own shape.
        ''' </summary>
        Friend Class DTO

            ''' <summary>
            ''' A flat copy of the identification data. Integer, Boolean and Date properties are
            ''' value types, so a field absent from stored JSON comes back as zero, False or
            ''' Date.MinValue rather than Nothing.
            ''' </summary>
            Public Class Identificacao

#Region "Members"
                Public Property IdentAluno As Integer
                Public Property Nome As String
                Public Property Pai As String
                Public Property Mae As String
                Public Property Sexo As String
                Public Property Nascimento As Date
                Public Property Bi As Integer
                Public Property Data_Bi As Date
                Public Property Residencia As String
                Public Property TELEFONE1 As String
                Public Property TELEFONE2 As String
                Public Property TELEFONE3 As String
                Public Property Fax As String
                Public Property Email As String
                Public Property Deslocado As Boolean
                Public Property Tempo_Percurso As Integer
                Public Property N_Benef As String
                Public Property Fotografia As Boolean
                Public Property Id_Servico_Social As Integer
                Public Property Id_Naturalidade As Integer
                Public Property Id_Nacionalidade As Integer
                Public Property Id_Codigo_Postal As Integer
                Public Property Codigo_Deficiencia As Integer
                Public Property Codigo_Transporte As Integer

                Public Property Codigo_Nivel_Pai As Integer
                Public Property Codigo_Nivel_Mae As Integer
                Public Property Codigo_Socio_Pai As Integer
                Public Property Codigo_Socio_Mae As Integer
                Public Property Id_Utilizador As Integer
                Public Property Id_Posto As Integer
                Public Property Data_Alt As Date
                Public Property Hora_Alt As Date
                Public Property Id_GrupoCultural As Integer
                Public Property Id_NaturalidadePais As Integer
                Public Property Observ As String
                Public Property Telemovel As String
                Public Property Id_Arquivo As Integer
                Public Property Codigo_Prof_Pai As Integer
                Public Property Codigo_Prof_Mae As Integer
                Public Property Passaporte As String
                Public Property Cedula As String
                Public Property NElementosAgregado As Integer
                Public Property NFiscal As Integer
                Public Property NFiscalPAI As Integer
                Public Property NFiscalMAE As Integer
                Public Property Id_Nacionalidade_Pai As Integer
                Public Property Id_Nacionalidade_Mae As Integer
                Public Property Id_Freguesia_Residencia As Integer
                Public Property Id_SituacaoEmp_Pai As Integer
                Public Property Id_SituacaoEmp_Mae As Integer
                Public Property Id_Naturalidade_Mae As Integer
                Public Property Id_Naturalidade_Pai As Integer
                Public Property Falecido_Pai As Boolean
                Public Property Falecido_Mae As Boolean
                Public Property SubsidioEntidade As Integer
                Public Property SubsidioNumero As String
                Public Property Nib As String
                Public Property Email_Pai As String
                Public Property Email_Mae As String
                Public Property Telemovel_Pai As String
                Public Property Telemovel_Mae As String
                Public Property Id_TipoDocIdent As Integer
                Public Property NArquivoMorto As String
                Public Property OutroDocIdent As String
                Public Property NumeroProcesso As Integer
                Public Property IdEscola As Integer
                Public Property BoletimVacinasActualizado As Boolean
                Public Property DataProximaVacina As Date
                Public Property ValidadeDocIdent As Date
                Public Property EntidadeEmpregadoraPai As String
                Public Property EntidadeEmpregadoraMae As String
                Public Property Iban As String
                Public Property Swift_Bic As String
                Public Property Escola As String
                Public Property CodPostalPriParte As String
                Public Property CodPostalSegParte As String
                Public Property CodPostalLocalidade As String
                Public Property Naturalidade As String
                Public Property Naturalidade_Pai As String
                Public Property Naturalidade_Mae As String
                Public Property NaturalidadePais As String
                Public Property Nacionalidade As String
                Public Property NacionalidadePai As String
                Public Property NacionalidadeMae As String
                Public Property Transporte As String
                Public Property Freguesia As String
                Public Property SituacaoEmpregoPai As String
                Public Property SituacaoEmpregoMae As String
#End Region

            End Class

            ''' <summary>
            ''' One vaccine record. The Vacinas list holds any number of these, one per record
            ''' copied into the snapshot.
            ''' </summary>
            Public Class BoletimVacina

#Region "Members"
                Public Property Pk_BoletimVacina As Integer
                Public Property Id_Aluno As Integer
                Public Property Id_Vacina As Integer
                Public Property Ultima_Dose As Date
                Public Property Proxima_Dose As Date
                Public Property Atrasada As Boolean
                Public Property Terminada As Boolean
                Public Property Id_Utilizador As Integer
                Public Property Id_Posto As Integer
                Public Property Data_Hora_Alt As Date
                Public Property CreatedOn As Date
                Public Property CreatedBy As String
                Public Property ModifiedOn As Date
                Public Property ModifiedBy As String
#End Region

            End Class

            ''' <summary>
            ''' Adds no members, so its serialized shape is exactly the inherited ORM model's, and a
            ''' change to that model changes the logged JSON.
            ''' </summary>
            Public Class Filiacao
                Inherits InovarDal.IdentOrmModel.Filiacao
            End Class

            Public Class MatriculaDadosExtra
                Inherits InovarDal.IdentOrmModel.MatriculaDadosExtra
            End Class

#Region "Properties"
            ''' <summary>
            ''' Ident, the two lists and the extra data are created with New, so a freshly built DTO
            ''' has non-null containers. Foto has no initializer and stays Nothing unless it is
            ''' assigned.
            ''' </summary>
            Public Property Ident As New Identificacao
            Public Property Vacinas As New List(Of BoletimVacina)
            Public Property Foto As Byte()
            Public Property IdentFiliacao As New List(Of Filiacao)
            Public Property IdentMatriculaDadosExtra As New MatriculaDadosExtra
#End Region

        End Class

        ''' <summary>
        ''' Pairs a deserialized DTO with its entry's creator, timestamp and IP. GetLog builds one
        ''' of these for each entry that passes its filters.
        ''' </summary>
        Friend Class DTOLog
            Implements I

            Friend Property Data As New DTO

#Region "Implementation of I"
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins five labelled fields with ", ". The "B.I." label shows OutroDocIdent, not the
            ''' Bi property. Because VB's &amp; treats Nothing as an empty string, a missing name
            ''' gives "Aluno: " rather than an error. For example, NumeroProcesso 57 and Nome "Ana"
            ''' start the result with "Nº Processo: 57, Aluno: Ana".
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID

                Return String.Join(", ",
                                    "Nº Processo: " & Data.Ident.NumeroProcesso,
                                    "Aluno: " & Data.Ident.Nome,
                                    "B.I.: " & Data.Ident.OutroDocIdent,
                                    "Pai: " & Data.Ident.Pai,
                                    "Mae: " & Data.Ident.Mae)

            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint

                ' Dumps the whole DTO, including the vaccine list and the Foto byte array, in
                ' ServiceStack's type-serializer text form.
                Return TypeSerializer.Dump(Of DTO)(Data)
            End Function

            Public Property IP As String Implements I.IP

#End Region

        End Class

#Region "Implementation of ILogType"

        ''' <summary>
        ''' These are the same two query fields that GetLog tests: student name and process number.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso}
            End Get
        End Property

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaIdentificacaoDoAluno
            End Get
        End Property


        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim r As New List(Of I)
            ' Built with empty user and IP strings only for reading. SetLog passes the caller's
            ' actual values.
            Dim tool As New LogService("", "")
            ' A single ILogType value can map to several type strings, so entries stored under any
            ' of them are read.
            For Each tipo As String In API.ListarTipos(LogType)
                For Each item As LogService.LogItem In tool.GetLogWithDetails(tipo)
                    ' The stored object's string form is parsed as JSON into the same DTO shape
                    ' that SetLog serialized.
                    Dim d = item.Obj.ToString.FromJson(Of DTO)()
                    ' A process number of 0 means no filter. A query of 57 accepts only entries
                    ' with NumeroProcesso 57. A negative query satisfies neither branch, so it
                    ' rejects every entry.
                    Dim ok1 = ((query.NumeroProcesso > 0 AndAlso d.Ident.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0)
                    ' An empty name means no filter. Otherwise both names go through NormComp2,
                    ' and the entry matches when the query is a substring of the stored name. An
                    ' entry with an empty Nome is rejected whenever a name is given.
                    Dim ok2 = ((Not query.NomeAluno.NullOrEmpty AndAlso Not d.Ident.Nome.NullOrEmpty AndAlso d.Ident.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse query.NomeAluno.NullOrEmpty)
                    ' An entry is kept only when both the process-number filter and the name
                    ' filter accept it.
                    If Not (ok1 AndAlso ok2) Then Continue For
                    r.Add(New DTOLog With {
                          .CreatedBy = item.CreatedBy,
                          .CreatedOn = item.CreatedOn,
                          .IP = item.IP,
                          .Data = d})
                Next
            Next

            ' Results come back in the order the types and entries were read, with no sorting or
            ' de-duplication.
            Return r

        End Function

        ''' <summary>
        ''' Serializes the entire DTO, photo bytes included, to JSON. The fixed identifier string,
        ''' Nothing and an empty string are passed straight to LogService.SetLog. GetLog reads back
        ''' only the types listed by API.ListarTipos(LogType), so entries written here are found
        ''' only if that list covers them.
        ''' </summary>
        Public Sub SetLog(data As DTO, user As String, ip As String)
            Dim tool As New LogService(user, ip)
            tool.SetLog("E4C5D491-3127-40AB-80C4-B8BB6D604849", data.ToJson(), Nothing, "")
        End Sub

#End Region

    End Class


End Namespace
