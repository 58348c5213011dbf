' Declares three contracts for reading and writing per-student records. Records can be addressed
' by a single ofertaTurnoId or by turmaId with disciplinaId and grupoOpcaoId. Every read returns a
' List of a nested type of Parametro, Final or Proposta. Every write takes a professorId, a
' collection of records, and user and ip strings.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Mexico.Avaliacao
    
    ''' <summary>
    ''' Every read here needs a momentoGuid string besides its key, and both writes need one too.
    ''' </summary>
    Public Interface IParametro
        Function GetAlunosDominiosParametros(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal turno As Integer, ByVal momentoGuid As String) As System.Collections.Generic.List(Of Parametro.DominioParametros)
        
        ''' <summary>
        ''' Differs from the overload above only in having no turno argument.
        ''' </summary>
        Function GetAlunosDominiosParametros(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal momentoGuid As String) As System.Collections.Generic.List(Of Parametro.DominioParametros)
        
        Function GetAlunosDominiosParametros(ByVal ofertaTurnoId As Integer, ByVal momentoGuid As String) As System.Collections.Generic.List(Of Parametro.DominioParametros)
        
        ''' <summary>
        ''' Accepts several ofertaTurnoId values in one call, yet still returns a single List of
        ''' DominioParametros.
        ''' </summary>
        Function GetAlunosDominiosParametros(ByVal ofertasTurnoId As System.Collections.Generic.IEnumerable(Of Integer), ByVal momentoGuid As String) As System.Collections.Generic.List(Of Parametro.DominioParametros)
        
        ''' <summary>
        ''' The write keyed by ofertaTurnoId takes the same arguments as the turmaId write below,
        ''' apart from that first key.
        ''' </summary>
        Sub SetNotasDominiosParametrosPorOferta(ByVal ofertaTurnoId As Integer, ByVal professorId As Integer, ByVal momentoGuid As String, ByVal alunos As System.Collections.Generic.IEnumerable(Of Parametro.AlunoDominiosParametros), ByVal user As String, ByVal ip As String)
        
        ''' <summary>
        ''' Unlike the reads, this turmaId-keyed write takes no disciplinaId, grupoOpcaoId or turno.
        ''' </summary>
        Sub SetNotasDominiosParametros(ByVal turmaId As Integer, ByVal professorId As Integer, ByVal momentoGuid As String, ByVal alunos As System.Collections.Generic.IEnumerable(Of Parametro.AlunoDominiosParametros), ByVal user As String, ByVal ip As String)
    End Interface
    
    ''' <summary>
    ''' Unlike IParametro, these members take no momentoGuid, and reads return Final.AlunoNotas
    ''' while writes take Final.NotaAluno.
    ''' </summary>
    Public Interface IFinal
        Function GetNotasDisciplina(ByVal ofertaTurnoId As Integer) As System.Collections.Generic.List(Of Final.AlunoNotas)
        
        Function GetNotasDisciplina(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal turno As Integer) As System.Collections.Generic.List(Of Final.AlunoNotas)
        
        Sub SetNotasDisciplina(ByVal ofertaTurnoId As Integer, ByVal professorId As Integer, ByVal notas As System.Collections.Generic.IEnumerable(Of Final.NotaAluno), ByVal user As String, ByVal ip As String)
        
        ''' <summary>
        ''' The turmaId-keyed read takes a turno, but this write omits it.
        ''' </summary>
        Sub SetNotasDisciplina(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal professorId As Integer, ByVal notas As System.Collections.Generic.IEnumerable(Of Final.NotaAluno), ByVal user As String, ByVal ip As String)
    End Interface
    
    ''' <summary>
    ''' Has the same shape as IFinal, using Proposta.AlunoPropostas for reads and
    ''' Proposta.PropostaAluno for writes.
    ''' </summary>
    Public Interface IProposta
        Function GetPropostaDisciplina(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal turno As Integer) As System.Collections.Generic.List(Of Proposta.AlunoPropostas)
        
        Function GetPropostaDisciplina(ByVal ofertaTurnoId As Integer) As System.Collections.Generic.List(Of Proposta.AlunoPropostas)
        
        Sub SetPropostasDisciplina(ByVal ofertaTurnoId As Integer, ByVal professorId As Integer, ByVal propostas As System.Collections.Generic.IEnumerable(Of Proposta.PropostaAluno), ByVal user As String, ByVal ip As String)
        
        ''' <summary>
        ''' As in IFinal, this turmaId-keyed write takes no turno, unlike its matching read.
        ''' </summary>
        Sub SetPropostasDisciplina(ByVal turmaId As Integer, ByVal disciplinaId As Integer, ByVal grupoOpcaoId As Integer, ByVal professorId As Integer, ByVal propostas As System.Collections.Generic.IEnumerable(Of Proposta.PropostaAluno), ByVal user As String, ByVal ip As String)
    End Interface
End Namespace
