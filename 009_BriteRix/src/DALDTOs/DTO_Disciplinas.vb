' Defines the subject records the data layer hands out for different views. These are a subject
' within a qualification with its modules and final grade, a subject as taught to a class with its
' teacher, a subject in a student's enrolment with its situation, and a subject in a teacher's
' summaries menu. DTODisciplinasTurmasAlunoMISI groups a class with a list of DTODisciplinasTurma.
' Each class is filled through its constructor, which copies each argument into the matching
' property without conversion.
Imports SubSonic
Imports System.Collections.Generic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTODisciplinasHabilitacoes
        Property Pk_Disciplina As Integer
        Property NomeExtenso As String
        Property Horas As Double
        Property Tempos As Double
        Property Turno As String
        Property Ordem As Integer
        Property Modulos As String
        Property Pk_OfertaCurricular As Integer
        Property PK_LinhaMatricula As Integer
        Property ClassificacaoFinal As Double
        Property TurnosIniciais As Integer
        Property NomeAbreviado As String

        ''' <summary>
        ''' Parameters run Turno then Ordem, the reverse of DTODisciplinasTurma's constructor.
        ''' AbreModulos lands in Modulos as a string, and Horas and Tempos are Doubles, so
        ''' fractional values are kept.
        ''' </summary>
        Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal HorasDisciplina As Double, ByVal TemposDisciplina As Double, ByVal TurnoDisciplina As String, ByVal OrdemDisciplina As Integer, ByVal AbreModulos As String, ByVal PKOfertaCurricular As Integer, ByVal PKLinhaMatricula As Integer, ByVal ClassificacaoDisciplina As Double, ByVal TurnosDisciplinaIniciais As Integer, ByVal AbreviaturaDisciplina As String)
            _Pk_Disciplina = PKDisciplina
            _NomeExtenso = NomeDisciplina
            _Horas = HorasDisciplina
            _Tempos = TemposDisciplina
            _Turno = TurnoDisciplina
            _Ordem = OrdemDisciplina
            _Modulos = AbreModulos
            _Pk_OfertaCurricular = PKOfertaCurricular
            _PK_LinhaMatricula = PKLinhaMatricula
            _ClassificacaoFinal = ClassificacaoDisciplina
            _TurnosIniciais = TurnosDisciplinaIniciais
            _NomeAbreviado = AbreviaturaDisciplina
        End Sub
    End Class

    Public Class DTODisciplinasProfessorMenuSumariosWeb
        Property PK_Disciplina As Integer
        Property Nome_Disciplina As String
        Property FK_OfertaTurno As Integer
        ''' <summary>
        ''' This value comes from its own constructor argument; nothing here builds it from
        ''' PK_Disciplina and FK_OfertaTurno. The three can therefore disagree if the caller passes
        ''' mismatched values.
        ''' </summary>
        Property FKDisciplina_FKOfertaTurno As String
        Property FK_Turma As Integer
        Property Ordem_Disciplina As Integer

        Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal FKOfertaTurno As Integer, ByVal FKDisciplinaFKOfertaTurno As String, ByVal FKTurma As Integer, ByVal OrdemDisciplina As Integer)
            _PK_Disciplina = PKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _FK_OfertaTurno = FKOfertaTurno
            _FKDisciplina_FKOfertaTurno = FKDisciplinaFKOfertaTurno
            _FK_Turma = FKTurma
            _Ordem_Disciplina = OrdemDisciplina
        End Sub

    End Class

    Public Class DTODisciplinasTurma
        Property Pk_Disciplina As Integer
        Property NomeExtenso As String
        Property Horas As Double
        Property Tempos As Double
        Property Ordem As Integer
        Property Turno As String
        Property Professor As String
        Property Pk_OfertaCurricular As Integer
        Property TurnosIniciais As Integer
        Property NomeAbreviado As String
        Property ID_ComponenteFormacao As Integer
        ''' <summary>
        ''' AbreProfessor goes into Professor as plain text, and Ordem is taken before Turno here.
        ''' </summary>
        Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal HorasDisciplina As Double, ByVal TemposDisciplina As Double, ByVal OrdemDisciplina As Integer, ByVal TurnoDisciplina As String, ByVal AbreProfessor As String, ByVal PKOfertaCurricular As Integer, ByVal TurnosIniciaisDisciplina As Integer, ByVal NomeAbrevDisciplina As String, ByVal IDComponenteFormacao As Integer)
            _Pk_Disciplina = PKDisciplina
            _NomeExtenso = NomeDisciplina
            _Horas = HorasDisciplina
            _Tempos = TemposDisciplina
            _Ordem = OrdemDisciplina
            _Turno = TurnoDisciplina
            _Professor = AbreProfessor
            _Pk_OfertaCurricular = PKOfertaCurricular
            _TurnosIniciais = TurnosIniciaisDisciplina
            _NomeAbreviado = NomeAbrevDisciplina
            _ID_ComponenteFormacao = IDComponenteFormacao
        End Sub
    End Class

    Public Class DTODisciplinasTurmasAlunoMISI
        Property PK_Turma As Integer
        Property Turma_ID As String
        Property Contrato_ME As Integer
        ''' <summary>
        ''' Holds the caller's list by reference. The constructor accepts Nothing, in which case the
        ''' property stays Nothing.
        ''' </summary>
        Property Lista_Disciplinas As List(Of DTODisciplinasTurma)

        Sub New(ByVal PKTurma As Integer, ByVal TurmaID As String, ByVal ContratoME As Integer, ByVal ListaDisciplinas As List(Of DTODisciplinasTurma))
            _PK_Turma = PKTurma
            _Turma_ID = TurmaID
            _Contrato_ME = ContratoME
            _Lista_Disciplinas = ListaDisciplinas
        End Sub
    End Class

    Public Class DTODisciplinaTurmaAluno
        Property FK_Matricula As Integer
        Property FK_LinhaMatricula As Integer
        Property Pk_Disciplina As Integer
        Property NomeExtenso As String
        ''' <summary>
        ''' Turno is an Integer in this class, unlike the String Turno in the other subject records.
        ''' </summary>
        Property Turno As Integer
        Property Ordem As Integer
        Property Pk_OfertaCurricular As Integer
        Property ID_ComponenteFormacao As Integer
        Property Situacao_Matricula As String
        Property Data_Situacao As String
        ''' <summary>The shift offer of the enrolment line (the app's subject lists read it).</summary>
        Property PK_OfertaTurno As Integer

        ''' <summary>
        ''' Ordem and Turno are both Integers and are passed in that order, so swapping them still
        ''' compiles. PK_OfertaTurno is not among the parameters and stays 0 until it is set after
        ''' construction.
        ''' </summary>
        Sub New(ByVal FKMatricula As Integer, ByVal FKLinhaMatricula As Integer, ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal OrdemDisciplina As Integer, ByVal TurnoDisciplina As Integer, ByVal PKOfertaCurricular As Integer, ByVal IDComponenteFormacao As Integer, ByVal SituacaoMatricula As String, ByVal DataSituacao As String)
            _FK_Matricula = FKMatricula
            _FK_LinhaMatricula = FKLinhaMatricula
            _Pk_Disciplina = PKDisciplina
            _NomeExtenso = NomeDisciplina
            _Ordem = OrdemDisciplina
            _Turno = TurnoDisciplina
            _Pk_OfertaCurricular = PKOfertaCurricular
            _ID_ComponenteFormacao = IDComponenteFormacao
            _Situacao_Matricula = SituacaoMatricula
            _Data_Situacao = DataSituacao
        End Sub
    End Class

End Namespace
