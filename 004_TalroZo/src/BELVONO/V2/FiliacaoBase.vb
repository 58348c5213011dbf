' Holds the shared column set that F_Mae, F_Pai and F_EncarregadoEducacao inherit, so each derived
' class's table gets the same key and lookup references, declared through References to the D_
' tables.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2

''' <summary>
'''     <c>FiliaçãoBase</c> 
''' </summary>

  Public Class FiliacaoBase

    ''' <summary>
    ''' The database fills Id on insert, so new rows leave it at zero.
    ''' </summary>
    <PrimaryKey()>
    <AutoIncrement()>
    Public Property Id As Integer
    Public Property Idade15Set As Integer
    Public Property Idade31Dez As Integer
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
    ''' Ignore keeps NIF and DocIdent out of the table, so the ORM never writes or reads them and
    ''' their values exist only in memory.
    ''' </summary>
    <Ignore()>
    Public Property NIF As Integer
    <Ignore()>
    Public Property DocIdent As String

   
End Class
End Namespace
