' Shared columns for the mother and father filiation tables: ages, postal locality, and references
' to nationality, naturality, profession, employment and qualification dimensions. NIF and
' DocIdent are held in memory only.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2.Entidades
  Public Class FiliacaoBase

    <PrimaryKey, AutoIncrement>
    Public Property Id As Int32

#Region "RGPD Anonimizar"

    Public Property Idade15Set As Int32

    Public Property Idade31Dez As Int32

    <StringLength(255)>
    Public Property CP4CP3Localidade As String

    <References(GetType(D_Nacionalidade))>
    Public Property IdNacionalidade As Integer

    <References(GetType(D_Naturalidade))>
    Public Property IdNaturalidade As Integer

    <References(GetType(D_ClasseProfissao))>
    Public Property IdAreaProfissional As Integer


    <References(GetType(D_SituacaoEmprego))>
    Public Property IdSituacaoEmprego As Integer

    <References(GetType(D_FormacaoAcademica))>
    Public Property IdFormacaoAcademica As Integer

    ''' <summary>
    ''' With OrmLite's Ignore attribute this value is left out of the table, so it exists only on
    ''' the object.
    ''' </summary>
    <Ignore>
    Public Property NIF As Int32

    <Ignore>
    Public Property DocIdent As String

#End Region 'RGPD Anonimizar

  End Class
End Namespace
