' Declares the table models for a ServiceStack OrmLite school data store: fact tables for
' enrollments, assessments and absences, and dimension tables for sex, nationality, course and the
' like. Fact rows point at dimension and parent rows through integer keys marked with References.
' Properties marked Ignore get no column and hold related objects that callers must load
' themselves. Each dimension derives from DimensaoBase, whose shared factories build rows with a
' supplied Id, Descricao and Ordem, including an Id 0 row that an unset key of 0 falls on.
Imports ServiceStack.DataAnnotations
Imports DA = System.ComponentModel.DataAnnotations

Namespace BELVONO.V1

    Public Class F_Inscricao
        <PrimaryKey, AutoIncrement>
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
        ''' Several answers are stored as text capped at 5 characters rather than Boolean, so any
        ''' value written must fit that length.
        ''' </summary>
        <DA.StringLength(5)>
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
        ''' <summary>
        ''' This key and IdAnoDaTurma both reference D_AnoEscolar, so a student's own year can be
        ''' recorded apart from the class year.
        ''' </summary>
        <References(GetType(D_AnoEscolar))>
        Public Property IdAnoDoAluno As Integer
        <References(GetType(D_NivelEnsino))>
        Public Property IdNivelNaTurma As Integer
        <References(GetType(D_TipologiaEnsino))>
        Public Property IdTipologiaEnsino As Integer
        <References(GetType(D_ASE))>
        Public Property IdEscalaoASE As Integer

        <DA.StringLength(5)>
        Public Property TemComputador As String
        <DA.StringLength(5)>
        Public Property TemInternet As String
        <DA.StringLength(5)>
        Public Property UsaTransporteEscolar As String
        <DA.StringLength(5)>
        Public Property EnsinoArticulado As String
        <DA.StringLength(5)>
        Public Property NEE As String
        <DA.StringLength(5)>
        Public Property AEC As String
        <DA.StringLength(5)>
        Public Property ReduzTurma As String
        <DA.StringLength(5)>
        Public Property PIEF As String
        <DA.StringLength(5)>
        Public Property CEI As String
        <DA.StringLength(5)>
        Public Property CurriculoAlternativo As String
        <DA.StringLength(5)>
        Public Property Progride As String

        <References(GetType(D_Situacao))>
        Public Property IdSituacao As Integer
        ''' <summary>
        ''' Kept as text up to 50 characters, so no date parsing or validation happens at the model
        ''' level.
        ''' </summary>
        <DA.StringLength(50)>
        Public Property DataSituacao As String

        <References(GetType(F_Mae))>
        Public Property IdMae As Integer
        <References(GetType(F_Pai))>
        Public Property IdPai As Integer
        <References(GetType(F_EncarregadoEducacao))>
        Public Property IdEncarregadoEducacao As Integer

        ''' <summary>
        ''' Mae, Pai, EE, Avaliacoes and Ausencias are not persisted; they stay Nothing until code
        ''' fills them from the rows the Id keys point to.
        ''' </summary>
        <Ignore>
        Public Property Mae As F_Mae
        <Ignore>
        Public Property Pai As F_Pai
        <Ignore>
        Public Property EE As F_EncarregadoEducacao

        <Ignore>
        Public Property Avaliacoes As List(Of F_Avaliacao)

        <Ignore>
        Public Property Ausencias As List(Of F_Ausencia)
    End Class

    ''' <summary>
    ''' An assessment row ties one enrollment to a subject, a moment and a grade value, all as
    ''' foreign keys.
    ''' </summary>
    Public Class F_Avaliacao
        <PrimaryKey, AutoIncrement>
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


    ''' <summary>
    ''' An absence row counts unjustified, justified and disciplinary absences for one enrollment,
    ''' subject and moment.
    ''' </summary>
    Public Class F_Ausencia
        <PrimaryKey, AutoIncrement>
        Public Property Id As Integer

        <References(GetType(F_Inscricao))>
        Public Property IdInscricao As Integer
        <References(GetType(D_Disciplina))>
        Public Property IdDisciplina As Integer
        <References(GetType(D_Momento))>
        Public Property IdMomento As Integer

        Public Property FaltasInjustificadas As Integer
        Public Property FaltasJustificadas As Integer
        Public Property FaltasDisciplinares As Integer
    End Class

    ''' <summary>
    ''' The primary key is not auto-incremented, so every dimension row needs an Id chosen by the
    ''' caller, as D_Sexo does with 1 and 2.
    ''' </summary>
    Public Class DimensaoBase
        <PrimaryKey>
        Public Property Id As Integer
        <DA.StringLength(255)>
        Public Property Descricao As String
        Public Property Ordem As Integer

        ''' <summary>
        ''' Ordem takes the Id, so CreateInstance(Of D_Curso)(7, "x") gives Id 7 and Ordem 7.
        ''' </summary>
        Public Shared Function CreateInstance(Of T As {DimensaoBase, New})(id As Integer, descricao As String) As T
            Return CreateInstance(Of T)(id, descricao, id)
        End Function

        ''' <summary>
        ''' The New constraint lets this build any subclass, but it sets only the base fields;
        ''' subclass fields such as Sigla stay Nothing.
        ''' </summary>
        Public Shared Function CreateInstance(Of T As {DimensaoBase, New})(id As Integer, descricao As String, ordem As Integer) As T
            Dim itm As New T
            itm.Id = id
            itm.Descricao = descricao
            itm.Ordem = ordem

            Return itm
        End Function

        ''' <summary>
        ''' Yields Id 0 and Ordem 0; fact rows whose integer keys were never set default to 0 and so
        ''' point at this row.
        ''' </summary>
        Public Shared Function CreateEmpty(Of T As {DimensaoBase, New})() As T
            Return CreateInstance(Of T)(0, "", 0)
        End Function
    End Class

    Public Class D_Sexo
        Inherits DimensaoBase
        <DA.StringLength(5)>
        Public Property Sigla As String

        ''' <summary>
        ''' Only "F" in either case gives 1; every other value, "m" or "X" alike, gives 2, so 0 is
        ''' never returned; a Nothing argument throws on ToUpper.
        ''' </summary>
        Public Shared Function GetIdFromSigla(sigla As String) As Integer
            Return If(sigla.ToUpper() = "F", 1, 2)
        End Function

        ''' <summary>
        ''' Returns three seed rows in order: the Id 0 empty row, then Feminino and Masculino.
        ''' </summary>
        Public Shared Function GetDefaults() As List(Of D_Sexo)
            Dim lst As New List(Of D_Sexo)

            lst.Add(DimensaoBase.CreateEmpty(Of D_Sexo))

            lst.Add(New D_Sexo With {.Id = 1, .Descricao = "Feminino", .Sigla = "F", .Ordem = 1})
            lst.Add(New D_Sexo With {.Id = 2, .Descricao = "Masculino", .Sigla = "M", .Ordem = 2})

            Return lst
        End Function
    End Class

    Public Class D_AnoLetivo
        Inherits DimensaoBase

        ''' <summary>
        ''' For ano 1234, ano + 1 is 1235, whose characters from index 2 give "35", so the result is
        ''' "1234/35"; years under four digits make Substring throw.
        ''' </summary>
        Public Shared Function GetDescricao(ano As Integer) As String
            Return $"{ano}/{CStr(ano + 1).Substring(2, 2)}"
        End Function

    End Class

    Public Class D_Nacionalidade
        Inherits DimensaoBase
        <DA.StringLength(5)>
        Public Property Sigla As String
    End Class

    ''' <summary>
    ''' Same columns as D_Nacionalidade, but a separate class and so a separate table.
    ''' </summary>
    Public Class D_Naturalidade
        Inherits D_Nacionalidade

        ''' <summary>
        ''' Copies the four fields into a new object so nationality rows can seed the birthplace
        ''' table; a Nothing argument throws.
        ''' </summary>
        Public Shared Function FromNacionalidade(nacio As D_Nacionalidade) As D_Naturalidade
            Dim nat As New D_Naturalidade
            nat.Id = nacio.Id
            nat.Descricao = nacio.Descricao
            nat.Ordem = nacio.Ordem
            nat.Sigla = nacio.Sigla

            Return nat
        End Function

    End Class

    ''' <summary>
    ''' Carries only the base Id, Descricao and Ordem columns.
    ''' </summary>
    Public Class D_Curso
        Inherits DimensaoBase
    End Class

    Public Class D_ClasseProfissao
        Inherits DimensaoBase
    End Class

End Namespace
