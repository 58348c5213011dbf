' Declares the student-area dimensions, each deriving from DimensaoBase. Some add their own
' columns, such as an abbreviation, a parent id or flags. Others supply fixed rows through a
' shared GetDefaults that builds a new list with CreateInstance. D_ASE and D_Parentesco put a
' CreateEmpty item at the head of that list, while D_FormacaoAcademica and D_SituacaoEmprego have
' none. D_Disciplina pairs an instance BuildKey with a shared overload, so stored entries and raw
' description text are normalized the same way.
Imports System.Web.ApplicationServices
Imports System.Web.Routing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.[Shared]
Imports ICSharpCode.SharpZipLib.Zip
Imports galnevex.endpoint.api
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports ServiceStack.Support.WebHost.Endpoints.Extensions
Imports i9.Services.CredentialManager
Imports MilaLia.Auxilio
Imports MilaLia.Core.Extensions


Namespace BELVONO.V1

    ''' <summary>
    ''' Classes de Dimensões para a área dos Alunos (BELVONO)
    ''' </summary>
    Public Class D_ASE
        Inherits DimensaoBase

        ''' <summary>
        ''' Seeds three rows after the empty item, and the first and third arguments are equal for
        ''' each one.
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_ASE)
            Dim result As New List(Of D_ASE)
            result.Add(CreateEmpty(Of D_ASE)())

            result.Add(CreateInstance(Of D_ASE)(1, "A", 1))
            result.Add(CreateInstance(Of D_ASE)(2, "B", 2))
            result.Add(CreateInstance(Of D_ASE)(3, "C", 3))

            Return result
        End Function
    End Class


    Public Class D_Parentesco
        Inherits DimensaoBase

        ''' <summary>
        ''' Ids run 1 to 10 in step with the third argument, apart from the last entry.
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_Parentesco)
            Dim result As New List(Of D_Parentesco)
            result.Add(CreateEmpty(Of D_Parentesco)())

            result.Add(CreateInstance(Of D_Parentesco)(1, "Pai", 1))
            result.Add(CreateInstance(Of D_Parentesco)(2, "Mãe", 2))
            result.Add(CreateInstance(Of D_Parentesco)(3, "Avô", 3))
            result.Add(CreateInstance(Of D_Parentesco)(4, "Avó", 4))
            result.Add(CreateInstance(Of D_Parentesco)(5, "Irmão", 5))
            result.Add(CreateInstance(Of D_Parentesco)(6, "Irmã", 6))
            result.Add(CreateInstance(Of D_Parentesco)(7, "Tio", 7))
            result.Add(CreateInstance(Of D_Parentesco)(8, "Tia", 8))
            result.Add(CreateInstance(Of D_Parentesco)(9, "Próprio", 9))
            result.Add(CreateInstance(Of D_Parentesco)(10, "Tutor", 10))
            ' "Outro" breaks the sequence on purpose: its first argument is 99 while its third is
            ' 11, so it sorts last without taking the next id.
            result.Add(CreateInstance(Of D_Parentesco)(99, "Outro", 11))

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Formação Académica
    ''' </summary>
    Public Class D_FormacaoAcademica
        Inherits DimensaoBase

        ''' <summary>
        ''' There is no CreateEmpty item, and the first argument does not follow list position: it
        ''' falls from 10 to 1 while the third argument rises from 0 to 11.
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_FormacaoAcademica)
            Dim result As New List(Of D_FormacaoAcademica)
            result.Add(CreateInstance(Of D_FormacaoAcademica)(10, "Sem Habilitações", 0))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(9, "Básico (1º ciclo)", 1))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(8, "Básico (2º ciclo)", 2))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(7, "Básico (3º ciclo)", 3))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(6, "Secundário", 4))
            ' Id 5 is skipped here and given to "Pós-graduação" further down, so for example
            ' Bacharelato passes 4 with third argument 5, and Pós-graduação passes 5 with 9.
            result.Add(CreateInstance(Of D_FormacaoAcademica)(4, "Bacharelato", 5))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(3, "Licenciatura", 6))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(2, "Mestrado", 7))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(1, "Doutoramento", 8))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(5, "Pós-graduação", 9))
            result.Add(CreateInstance(Of D_FormacaoAcademica)(99, "Outra", 10))
            ' 99 and 98 are the two catch-all entries, placed after all the ranked levels.
            result.Add(CreateInstance(Of D_FormacaoAcademica)(98, "Formação Desconhecida", 11))
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Situação no Emprego
    ''' </summary>
    Public Class D_SituacaoEmprego
        Inherits DimensaoBase

        ''' <summary>
        ''' There is no leading empty item, and here the first and third arguments match from 1 to
        ''' 9.
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_SituacaoEmprego)
            Dim result As New List(Of D_SituacaoEmprego)
            result.Add(CreateInstance(Of D_SituacaoEmprego)(1, "Trabalhador por conta de outrem", 1))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(2, "Trabalhador por conta própria como isolado", 2))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(3, "Trabalhador por conta própria como empregador", 3))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(4, "Desempregado", 4))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(5, "Estudante", 5))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(6, "Doméstico", 6))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(7, "Reformado", 7))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(8, "Situação Desconhecida", 8))
            result.Add(CreateInstance(Of D_SituacaoEmprego)(9, "Outra", 9))
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Dimensão Concelho
    ''' </summary>
    Public Class D_Concelho
        Inherits DimensaoBase

    End Class

    ''' <summary>
    ''' Dimensão Freguesia
    ''' </summary>
    Public Class D_Freguesia
        Inherits DimensaoBase

        ''' <summary>
        ''' The OrmLite References attribute links IdConcelho to the D_Concelho table, tying each
        ''' parish row to a municipality row.
        ''' </summary>
        <[References](GetType(D_Concelho))>
        Public Property IdConcelho As Integer

    End Class

    Public Class D_AnoEscolar
        Inherits DimensaoBase

    End Class

    Public Class D_NivelEnsino
        Inherits DimensaoBase

    End Class

    Public Class D_TipologiaEnsino
        Inherits DimensaoBase

    End Class

    Public Class D_Agrupamento
        Inherits DimensaoBase

    End Class

    Public Class D_Escola
        Inherits DimensaoBase

        ''' <summary>
        ''' A plain integer with no References attribute, so no link to D_Agrupamento is declared.
        ''' </summary>
        Public Property IdAgrupamento As Integer

        Public Property IsSede As Boolean

    End Class

    Public Class D_Disciplina
        Inherits DimensaoBase

        ''' <summary>
        ''' This Sigla allows up to 50 characters, against 2 in D_Situacao.
        ''' </summary>
        <StringLength(50)>
        Public Property Sigla As String

        ''' <summary>
        ''' Builds the key from this instance's Descricao by calling the shared overload, so both
        ''' paths always produce the same key.
        ''' </summary>
        Public Function BuildKey() As String
            Return BuildKey(Me.Descricao)
        End Function

        Public Shared Function BuildKey(descricao As String) As String
            ' The steps run in order: trim, remove every space, strip accents, then lowercase.
            ' "Educação Física" and " Educação  Física " become the same text after the first two
            ' steps, so they give the same key. A null description fails at Trim.
            Return descricao.Trim().Replace(" ", "").StripAccents().ToLower()
        End Function
    End Class

    ''' <summary>
    ''' Dimensão Momento (BELVONO)
    ''' </summary>
    Public Class D_Momento
        Inherits DimensaoBase

        ''' <summary>
        ''' Same 50-character limit as the Sigla in D_Disciplina.
        ''' </summary>
        <StringLength(50)>
        Public Property Sigla As String

    End Class


    Public Class D_Avaliacao
        Inherits DimensaoBase

        ''' <summary>
        ''' Valor sits next to two independent flags; nothing in this class ties Positiva or
        ''' QualidadeEnsino to the numeric value.
        ''' </summary>
        Public Property Valor As Integer

        Public Property Positiva As Boolean

        Public Property QualidadeEnsino As Boolean

    End Class

End Namespace
