' Declares classes for enrolment data, mapped to storage through ServiceStack data annotations.
' F_Inscricao is the central row, and F_Avaliacao and F_Ausencia link back to it through
' IdInscricao. Integer properties marked References tie rows to lookup classes such as D_Sexo or
' to parent records such as F_Mae. Properties marked Ignore are not columns, so calling code must
' load or save those related rows itself through the matching Id fields. D_Sexo also supplies its
' seed rows and maps a one-letter code to the ids those rows use.
Imports i9.Services.Vertis.Facades
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades


    ''' <summary>
    ''' Adds to the fields inherited from FiliacaoBase a relationship id and a D_Freguesia
    ''' reference; F_Inscricao points to it through IdEncarregadoEducacao.
    ''' </summary>
    Public Class F_EncarregadoEducacao
        Inherits FiliacaoBase
        Public Property IdParentesco As Integer
        <References(GetType(D_Freguesia))> _
        Public Property IdFreguesiaResidencia As Integer

    End Class

    Public Class F_Inscricao

        ''' <summary>
        ''' Id is generated by the database on insert, so F_Avaliacao and F_Ausencia rows can only
        ''' set IdInscricao once the enrolment row has been inserted and its Id is known.
        ''' </summary>
        <PrimaryKey()>
        <AutoIncrement()>
        Public Property Id As Integer
        Public Property AnoLetivo As Integer
        Public Property Idade15Set As Integer
        Public Property Idade31Dez As Integer

        <References(GetType(D_Sexo))>
        Public Property IdSexo As Integer
        <References(GetType(D_Naturalidade))>
        Public Property IdNaturalidade As Integer
        <References(GetType(D_Nacionalidade))>
        Public Property IdNacionalidade As Integer
        <References(GetType(D_Freguesia))>
        Public Property IdFreguesiaResidencia As Integer
        ''' <summary>
        ''' Stored as text capped at 10 characters rather than as a number, so any arithmetic on it
        ''' needs parsing first.
        ''' </summary>
        <System.ComponentModel.DataAnnotations.StringLength(10)>
        Public Property TamanhoAgregadoFamiliar As String
        <References(GetType(D_Agrupamento))>
        Public Property IdAgrupamento As Integer
        <References(GetType(D_Escola))>
        Public Property IdEscola As Integer
        <References(GetType(D_Curso))>
        Public Property IdCurso As Integer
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
        ''' These flags are strings of at most 5 characters, not booleans; nothing in this class
        ''' restricts which values they hold.
        ''' </summary>
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property TemComputador As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property TemInternet As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property UsaTransporteEscolar As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property EnsinoArticulado As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property NEE As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property AEC As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property ReduzTurma As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property PIEF As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property CEI As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property CurriculoAlternativo As String
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property Progride As String
        <References(GetType(D_Situacao))>
        Public Property IdSituacao As Integer
        <System.ComponentModel.DataAnnotations.StringLength(50)>
        Public Property DataSituacao As String

        <References(GetType(F_Mae))>
        Public Property IdMae As Integer
        <References(GetType(F_Pai))>
        Public Property IdPai As Integer
        <References(GetType(F_EncarregadoEducacao))>
        Public Property IdEncarregadoEducacao As Integer

        ''' <summary>
        ''' Ignored by the mapper, so a plain row load leaves these empty; they must be filled from
        ''' IdMae, IdPai, IdEncarregadoEducacao and from child rows whose IdInscricao equals this
        ''' Id.
        ''' </summary>
        <Ignore()>
        Public Property Mae As F_Mae
        <Ignore()>
        Public Property Pai As F_Pai
        <Ignore()>
        Public Property EE As F_EncarregadoEducacao
        <Ignore()>
        Public Property Avaliacoes As List(Of F_Avaliacao)
        <Ignore()>
        Public Property Ausencias As List(Of F_Ausencia)
    End Class
    ''' <summary>
    ''' Links an enrolment to a D_Avaliacao value for a given D_Disciplina and D_Momento.
    ''' </summary>
    Public Class F_Avaliacao

        <PrimaryKey()>
        <AutoIncrement()>
        Public Property Id As Integer
        <References(GetType(F_Inscricao))>
        Public Property IdInscricao As Integer
        <References(GetType(D_Disciplina))>
        Public Property IdDisciplina As Integer
        <References(GetType(D_Momento))>
        Public Property IdMomento As Integer
        <References(GetType(D_Avaliacao))>
        Public Property IdAvaliacao As Integer

    End Class

    Public Class F_Ausencia
        <PrimaryKey()>
        <AutoIncrement()>
        Public Property Id As Integer
        <References(GetType(F_Inscricao))>
        Public Property IdInscricao As Integer
        <References(GetType(D_Disciplina))>
        Public Property IdDisciplina As Integer
        <References(GetType(D_Momento))>
        Public Property IdMomento As Integer

        ''' <summary>
        ''' The three absence counts are kept separately per enrolment, subject and moment; a total
        ''' is their sum, for example 2 + 1 + 0 = 3.
        ''' </summary>
        Public Property FaltasInjustificadas As Integer
        Public Property FaltasJustificadas As Integer
        Public Property FaltasDisciplinares As Integer
    End Class

    ''' <summary>
    ''' IdSexo has no AutoIncrement, so ids are set explicitly, which keeps GetDefaults and
    ''' GetIdFromSigla aligned on 1 and 2.
    ''' </summary>
    Public Class D_Sexo
        <PrimaryKey()>
        Public Property IdSexo As Integer
        <System.ComponentModel.DataAnnotations.StringLength(255)>
        Public Property Sexo As String
        Public Property Ordem As Integer
        <System.ComponentModel.DataAnnotations.StringLength(5)>
        Public Property Sigla As String

        ''' <summary>
        ''' Compares case-insensitively against F only: "f" gives 1, while "M" or any other text
        ''' gives 2. sigla must not be Nothing, because ToUpper is called on it.
        ''' </summary>
        Public Shared Function GetIdFromSigla(sigla As String) As Integer

            Return If(sigla.ToUpper() = "F", 1, 2)

        End Function


        Public Shared Function GetDefaults() As List(Of D_Sexo)

            Dim ret As New List(Of D_Sexo)

            ' The id 0 entry has no Sigla, so GetIdFromSigla never returns it; its Ordem of 0
            ' sorts it before the other entries.
            ret.Add(New D_Sexo() With {
                    .IdSexo = 0,
                    .Sexo = "",
                    .Ordem = 0})

            ret.Add(New D_Sexo() With {
                    .IdSexo = 1,
                    .Sexo = "Feminino",
                    .Sigla = "F",
                    .Ordem = 1})

            ret.Add(New D_Sexo() With {
                    .IdSexo = 2,
                    .Sexo = "Masculino",
                    .Sigla = "M",
                    .Ordem = 2})


            ' A new list is built on each call, so a caller can change it without affecting later
            ' calls.
            Return ret

        End Function
    End Class

End Namespace
