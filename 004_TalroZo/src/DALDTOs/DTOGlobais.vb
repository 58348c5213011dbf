' Carries a student's second-cycle and third-cycle data for an articulated curriculum, with two or
' three school-year values and texts plus a list of per-subject grade rows. Each class can be
' built from separate values or copied from a data-layer record. In the copy, that record's year
' fields for years five and six, or seven to nine, go into the generic slots AnoLectivo_1,
' AnoLectivo_2 and AnoLectivo_3. The grade list is stored by reference and is not copied.
Imports TalroZo.DALDTOs
Imports System
Imports System.Collections.Generic
Imports InovarDal.DALIDENT

Namespace DALDTOs
Public Class DTOHabilitacoes2CicloArticulado

#Region "Propriedades"
    Public Property PK_Habilitacoes2Ciclo As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Curriculo As Integer
    Public Property Nome_Curriculo As String
    Public Property AnoLectivo_1 As Integer
    Public Property AnoLectivo1_Texto As String
    Public Property AnoLectivo_2 As Integer
    Public Property AnoLectivo2_Texto As String
    ''' <summary>
    ''' Holds the same list object passed to a constructor, so later changes the caller makes to
    ''' that list also show here.
    ''' </summary>
    Public Property Lista_Notas As List(Of DTOHabilitacoesNotasArtistico2Ciclo)
#End Region

#Region "Construtor"
    Public Sub New(ByVal PKHabilitacoes2Ciclo As Integer, ByVal FKAluno As Integer, ByVal FKCurriculo As Integer, ByVal NomeCurriculo As String, ByVal AnoLectivo1 As Integer, ByVal AnoLectivo1Texto As String, ByVal AnoLectivo2 As Integer, ByVal AnoLectivo2Texto As String, ByVal listanotas As List(Of DTOHabilitacoesNotasArtistico2Ciclo))
        Me.PK_Habilitacoes2Ciclo = PKHabilitacoes2Ciclo
        Me.FK_Aluno = FKAluno
        Me.FK_Curriculo = FKCurriculo
        Me.Nome_Curriculo = NomeCurriculo
        Me.AnoLectivo_1 = AnoLectivo1
        Me.AnoLectivo1_Texto = AnoLectivo1Texto
        Me.AnoLectivo_2 = AnoLectivo2
        Me.AnoLectivo2_Texto = AnoLectivo2Texto
        Me.Lista_Notas = listanotas

    End Sub
    ''' <summary>
    ''' Copies the record field by field: the fifth-year values fill slot 1 and the sixth-year
    ''' values fill slot 2, so hab.AnoLect6Ano ends up in AnoLectivo_2. A Nothing hab throws
    ''' NullReferenceException on the first read.
    ''' </summary>
    Public Sub New(ByVal hab As Habilitacoes2Ciclo, ByVal lhab As List(Of DTOHabilitacoesNotasArtistico2Ciclo))
        Me.PK_Habilitacoes2Ciclo = hab.Pk_Habilitacoes2Ciclo
        Me.FK_Aluno = hab.Fk_Aluno
        Me.FK_Curriculo = hab.Fk_Curriculo
        Me.Nome_Curriculo = hab.NomeCurriculo
        Me.AnoLectivo_1 = hab.AnoLect5Ano
        Me.AnoLectivo1_Texto = hab.AnoLect5AnoTexto
        Me.AnoLectivo_2 = hab.AnoLect6Ano
        Me.AnoLectivo2_Texto = hab.AnoLect6AnoTexto
        Me.Lista_Notas = lhab

    End Sub
#End Region


End Class
Public Class DTOHabilitacoes3CicloArticulado

#Region "Propriedades"
    Public Property PK_Habilitacoes3Ciclo As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Curriculo As Integer
    Public Property Nome_Curriculo As String
    Public Property AnoLectivo_1 As Integer
    Public Property AnoLectivo1_Texto As String
    Public Property AnoLectivo_2 As Integer
    Public Property AnoLectivo2_Texto As String
    Public Property AnoLectivo_3 As Integer
    Public Property AnoLectivo3_Texto As String
    Public Property folha As String
    Public Property livro As String
    Public Property dataDiploma As Date
    Public Property media As Double
    Public Property Lista_Notas As List(Of DTOHabilitacoesNotasArtistico3Ciclo)
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Livro and folha come last, livro before folha, which is the reverse of the assignment order
    ''' below. Media and DataDiploma come before the grade list.
    ''' </summary>
    Public Sub New(ByVal PKHabilitacoes3Ciclo As Integer, ByVal FKAluno As Integer, ByVal FKCurriculo As Integer, ByVal NomeCurriculo As String, ByVal AnoLectivo1 As Integer, ByVal AnoLectivo1Texto As String, ByVal AnoLectivo2 As Integer, ByVal AnoLectivo2Texto As String, ByVal AnoLectivo3 As Integer, ByVal AnoLectivo3Texto As String, ByVal Media As Double, ByVal DataDiploma As Date, ByVal listanotas As List(Of DTOHabilitacoesNotasArtistico3Ciclo), ByVal varlivro As String, byVal varfolha As String)
        Me.PK_Habilitacoes3Ciclo = PKHabilitacoes3Ciclo
        Me.FK_Aluno = FKAluno
        Me.FK_Curriculo = FKCurriculo
        Me.Nome_Curriculo = NomeCurriculo
        Me.AnoLectivo_1 = AnoLectivo1
        Me.AnoLectivo1_Texto = AnoLectivo1Texto
        Me.AnoLectivo_2 = AnoLectivo2
        Me.AnoLectivo2_Texto = AnoLectivo2Texto
        Me.AnoLectivo_3 = AnoLectivo3
        Me.AnoLectivo3_Texto = AnoLectivo3Texto
        Me.folha = varfolha
        Me.livro = varlivro
        ' Me is needed here and on the next line. VB names are case-insensitive, so Media alone
        ' would mean the parameter, which shadows the property, and the value would be assigned to
        ' itself.
        Me.media = Media
        Me.dataDiploma = DataDiploma
        Me.Lista_Notas = listanotas

    End Sub
    ''' <summary>
    ''' Maps the seventh-, eighth- and ninth-year values onto slots 1, 2 and 3. It also copies the
    ''' diploma date, average, folha and livro, which the second-cycle class does not have.
    ''' </summary>
    Public Sub New(ByVal hab As GalmelioDal.DALIDENT.Habilitacoes3Ciclo, ByVal lhab As List(Of DTOHabilitacoesNotasArtistico3Ciclo))
        Me.PK_Habilitacoes3Ciclo = hab.Pk_Habilitacoes3Ciclo
        Me.FK_Aluno = hab.Fk_Aluno
        Me.FK_Curriculo = hab.Fk_Curriculo
        Me.Nome_Curriculo = hab.NomeCurriculo
        Me.AnoLectivo_1 = hab.AnoLect7Ano
        Me.AnoLectivo1_Texto = hab.AnoLect7AnoTexto
        Me.AnoLectivo_2 = hab.AnoLect8Ano
        Me.AnoLectivo2_Texto = hab.AnoLect8AnoTexto
        Me.AnoLectivo_3 = hab.AnoLect9Ano
        Me.AnoLectivo3_Texto = hab.AnoLect9AnoTexto
        Me.dataDiploma = hab.DataDiploma
        Me.media = hab.Media
        Me.folha = hab.Folha
        Me.livro = hab.Livro
        Me.Lista_Notas = lhab

    End Sub
#End Region


End Class
End Namespace
