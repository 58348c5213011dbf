' Carries one row of a secondary student's subject record: yearly marks, the enrolment situation
' with its date, absences and a mark for each of three periods with tooltip text, CIF, exam phases
' and final values. A single positional constructor takes every value and sets each property
' through Me, in an order that differs from both the parameters and the declarations. The
' properties stay settable afterwards, so callers may adjust a row after building it.
Namespace DALDTOs

Public Class DTOMatriculaAlunosSecundario


    ''' <summary>
    ''' Thirty-six positional arguments; callers must keep this exact order, because neighbouring
    ''' parameters often share a type, such as the Integer absence counts and the String marks, so a
    ''' swap would compile and store values in the wrong properties.
    ''' </summary>
    Public Sub New(idHabNotas As Integer, idAluno As Integer, idDisciplina As Integer, nomeDisciplinas As String, n10 As String,
                   n11 As String, n12 As String, nExame As String, nFinal As String, turnoAluno As String,
                   situacaoMatricula As String, situacaoData As String, faltasJust1P As Integer, faltasInj1P As Integer, nota1P As String,
                   faltasJust2P As Integer, faltasInj2P As Integer, nota2P As String, faltasJust3P As Integer, faltasInj3P As Integer,
                   nota3P As String, cifNota As Integer, exame1 As Integer, exame2 As Integer, notaFinal As String, cfdNota As String, AvNota As String, idSituacaoDaMatricula As Integer,
                   txtTooltip1P As String, txtTooltip2P As String, txtTooltip3P As String, idTipoDisciplina As Integer, idGrp As Integer, idLinhaMatricula As Integer, exame1externo As Int32, exame2externo As Int32)

        Me.Ex1FaseExterno = exame1externo
        Me.Ex2FaseExterno = exame2externo
        Me.PK_LinhaMatricula = idLinhaMatricula
        Me.Pk_HabilitacaoNota = idHabNotas
        Me.Fk_Aluno = idAluno
        Me.Fk_Disciplina = idDisciplina
        Me.Disciplina = nomeDisciplinas
        Me.Nota10 = n10
        Me.Nota11 = n11
        Me.Nota12 = n12
        Me.NotaExame = nExame
        ' NotaFinal comes from nFinal and Final from the separate notaFinal argument; the two are
        ' independent properties and neither is derived from the other.
        Me.NotaFinal = nFinal

        Me.Turno = turnoAluno
        Me.Situacao = situacaoMatricula
        Me.DataSituacao = situacaoData
        ' Absence counts come from the faltasJust and faltasInj arguments for each period, and
        ' each period also carries its mark as text.
        Me.FJ1Periodo = faltasJust1P
        Me.FI1Periodo = faltasInj1P
        Me.Nota1Periodo = nota1P
        Me.FJ2Periodo = faltasJust2P
        Me.FI2Periodo = faltasInj2P
        Me.Nota2Periodo = nota2P
        Me.FJ3Periodo = faltasJust3P
        Me.FI3Periodo = faltasInj3P
        Me.Nota3Periodo = nota3P
        Me.CIF = cifNota
        Me.Ex1Fase = exame1
        Me.Ex2Fase = exame2
        Me.Final = notaFinal
        Me.CFD = cfdNota
        Me.Av = AvNota
        Me.Pk_SituacaoDaMatricula = idSituacaoDaMatricula
        Me.TooltipNota1P = txtTooltip1P
        Me.TooltipNota2P = txtTooltip2P
        Me.TooltipNota3P = txtTooltip3P
        Me.Pk_TipoDisciplina = idTipoDisciplina
        Me.Pk_GrpOpcaoDisciplinar = idGrp

    End Sub


    Public Property PK_LinhaMatricula As Integer
    Public Property Pk_GrpOpcaoDisciplinar As Integer
    Public Property Pk_TipoDisciplina As Integer
    Public Property TooltipNota1P As String
    Public Property TooltipNota2P As String
    Public Property TooltipNota3P As String
    Public Property Pk_SituacaoDaMatricula As Integer
    Public Property Pk_HabilitacaoNota As Integer
    Public Property Fk_Aluno As Integer
    Public Property Fk_Disciplina As Integer
    Public Property Disciplina As String
    Public Property Nota10 As String
    Public Property Nota11 As String
    Public Property Nota12 As String
    Public Property NotaExame As String
    Public Property NotaFinal As String
    Public Property Turno As String
    Public Property Situacao As String
    Public Property DataSituacao As String

    Public Property FJ1Periodo As Integer
    Public Property FI1Periodo As Integer
    Public Property Nota1Periodo As String

    Public Property FJ2Periodo As Integer
    Public Property FI2Periodo As Integer
    Public Property Nota2Periodo As String

    Public Property FJ3Periodo As Integer
    Public Property FI3Periodo As Integer
    Public Property Nota3Periodo As String
    ''' <summary>
    ''' CIF and both exam phases, internal and external, are Integer while the yearly marks are
    ''' strings, so the caller must supply a number for each.
    ''' </summary>
    Public Property CIF As Integer
    Public Property Ex1Fase As Integer
    Public Property Ex2Fase As Integer
    Public Property Ex1FaseExterno As Integer
    Public Property Ex2FaseExterno As Integer
    Public Property Final As String
    Public Property CFD As String
    Public Property Av As String

End Class
End Namespace
