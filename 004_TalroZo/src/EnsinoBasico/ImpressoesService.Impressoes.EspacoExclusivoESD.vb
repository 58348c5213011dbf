' Declares plain data holders nested in the partial ImpressoesService class: two private classes,
' one public class and one private structure. None of them holds logic of its own, only typed
' values.
Imports System.Data
Imports InovarDal
Imports InovarDal.IdentOrmModel

Imports TalroZo.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports TalroZo.DALDTOs.FaltasDTOs

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Groups a date, a start and end time kept as strings, integer keys for shift offer, subject,
    ''' enrolment and absence type, and a Total.
    ''' </summary>
    Private Class DadosParaEB087
        Public Property Total As Integer
        Public Property Data As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Fk_OfertaTurno As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_TipoFalta As Integer
    End Class

    Private Class DadosParaEB085
        Public Property HorasECT As Double
        Public Property Data As Date
        Public Property Fk_Aluno As Integer
    End Class

    ''' <summary>
    ''' Being Public, unlike the other nested types, code outside ImpressoesService can reference
    ''' it.
    ''' </summary>
    Public Class EB222Dto

        ''' <summary>
        ''' This is a public field, not a property, and this type does not fix the table's columns.
        ''' </summary>
        Public DT As System.Data.DataTable


        'Para verificar que o livro é emitido com total consistência iram ser feitas algumas verificações adicionais:
        Public AnoLetivo7Ano As Integer
        Public AnoLetivo8Ano As Integer
        Public AnoLetivo9Ano As Integer
        Public FezNivelEnsinoTodo As Boolean
        Public AnoLectivoConclusao As Integer

    End Class

    ''' <summary>
    ''' Being a Structure, it is copied by value, so changing a copy held in a variable or list
    ''' leaves the original unchanged.
    ''' </summary>
    Private Structure Mapa144a
        Public Property Turma As String
        Public Property Disciplina As String
        Public Property Tempo As String
        Public Property Professor As String
        Public Property Escola As String
        Public Property Dia As Date
    End Structure

End Class
End Namespace
