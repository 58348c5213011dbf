' One flat row with AnoLetivo, two age integers, keys into D_ lookup tables and V1 records, and
' string flags capped at five characters. Properties marked Ignore stay out of the stored table
' and carry related records in memory beside the row.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO

Public Class F_Inscricao

#Region "Standard Fields"
    ''' <summary>
    ''' Auto-incremented here, whereas the DimensaoBase rows it references get their Ids set
    ''' explicitly.
    ''' </summary>
    <PrimaryKey> <AutoIncrement>
    Public Property Id As Integer

    Public Property AnoLetivo As Integer

    Public Property Idade15Set As Integer

    Public Property Idade31Dez As Integer
#End Region

#Region "Common fields"

#Region "From Estudante"
    ''' <summary>
    ''' D_Sexo.GetIdFromSigla yields 1 or 2 for this key; 0 matches the empty default row.
    ''' </summary>
    <References(GetType(D_Sexo))>
    Public Property IdSexo As Integer

    ''' <summary>
    ''' D_Naturalidade.FromNacionalidade keeps the source Id, so this key and IdNacionalidade can
    ''' hold the same number.
    ''' </summary>
    <References(GetType(D_Naturalidade))>
    Public Property IdNaturalidade As Integer

    <References(GetType(D_Nacionalidade))>
    Public Property IdNacionalidade As Integer

    <References(GetType(D_Freguesia))>
    Public Property IdFreguesiaResidencia As Integer

#End Region

#Region "From Agregado Familiar"
    <StringLength(5)>
    Public Property TamanhoAgregadoFamiliar As String
#End Region

#Region "From Aluno"

    <References(GetType(D_Agrupamento))>
    Public Property IdAgrupamento As Integer

    <References(GetType(D_Escola))>
    Public Property IdEscola As Integer

    <References(GetType(D_Curso))>
    Public Property IdCurso As Integer

    ''' <summary>
    ''' Both this key and IdAnoDoAluno reference D_AnoEscolar, so a row can hold two different
    ''' years.
    ''' </summary>
    <References(GetType(D_AnoEscolar))>
    Public Property IdAnoDaTurma As Integer

    Public Property Turma As String

    <References(GetType(D_AnoEscolar))>
    Public Property IdAnoDoAluno As Integer

    <References(GetType(D_NivelEnsino))>
    Public Property IdNivelNaTurma As Integer

    <References(GetType(D_TipologiaEnsino))>
    Public Property IdTipologiaEnsino As Integer

    <References(GetType(D_ASE))>
    Public Property IdEscalaoASE As Integer

    ''' <summary>
    ''' Flags are stored as short text, not Boolean, so no set of allowed values is enforced here.
    ''' </summary>
    <StringLength(5)>
    Public Property TemComputador As String

    <StringLength(5)>
    Public Property TemInternet As String

    <StringLength(5)>
    Public Property UsaTransporteEscolar As String

    <StringLength(5)>
    Public Property EnsinoArticulado As String

    <StringLength(5)>
    Public Property NEE As String

    <StringLength(5)>
    Public Property AEC As String

    <StringLength(5)>
    Public Property ReduzTurma As String

    <StringLength(5)>
    Public Property PIEF As String

    <StringLength(5)>
    Public Property CEI As String

    <StringLength(5)>
    Public Property CurriculoAlternativo As String

    <StringLength(5)>
    Public Property Progride As String

    <References(GetType(D_Situacao))>
    Public Property IdSituacao As Integer

    ''' <summary>
    ''' Kept as text up to 50 characters, so no date parsing or validation happens on this property.
    ''' </summary>
    <StringLength(50)>
    Public Property DataSituacao As String
#End Region

#End Region

#Region "Referencias"
    <References(GetType(V1.F_Mae))>
    Public Property IdMae As Integer

    <References(GetType(V1.F_Pai))>
    Public Property IdPai As Integer

    <References(GetType(V1.F_EncarregadoEducacao))>
    Public Property IdEncarregadoEducacao As Integer
#End Region

#Region "Related Objects"
    ''' <summary>
    ''' The stored links are IdMae, IdPai and IdEncarregadoEducacao. Nothing in this class keeps
    ''' these objects in step with those Ids.
    ''' </summary>
    <Ignore>
    Public Property Mae As V1.F_Mae

    <Ignore>
    Public Property Pai As V1.F_Pai

    <Ignore>
    Public Property EE As V1.F_EncarregadoEducacao

    ''' <summary>
    ''' Both lists stay Nothing until something assigns them.
    ''' </summary>
    <Ignore>
    Public Property Avaliacoes As List(Of F_Avaliacao)

    <Ignore>
    Public Property Ausencias As List(Of F_Ausencia)
#End Region

End Class

End Namespace
