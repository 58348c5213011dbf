' Keeps a catalogue that maps each Tipo to its key strings and a visibility flag, and finds by
' reflection the ILogType classes that serve a given Tipo so that their log entries and filters
' can be gathered. ListarTipos and ListarTitulos read the catalogue in HashID, which InitID fills
' once under HashIDLock the first time either of them is called. ListarLogs and
' ListarFiltrosDisponiveis both go through ListarClasses, which builds and keeps one instance list
' per Tipo in Cache under a lock on that dictionary. The results can then be turned into a
' DataTable by PassarDadosParaDataTable, or into flat text by CamposToString.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Reflection
Imports System.ComponentModel
Imports TalroZo.EnsinoBasico.Log.API

Namespace EnsinoBasico.Log
''' <summary>
''' Holds only shared members, so the catalogue and the per-Tipo class cache are process-wide and
''' shared by every caller.
''' </summary>
Public Class API

#Region "ID"

    ''' <summary>
    ''' Defaults matter: Keys starts as an empty array rather than Nothing, and ToGalmelioOnly starts
    ''' True. An entry that leaves out ToGalmelioOnly is therefore hidden from ListarTitulos(False).
    ''' </summary>
    Friend Class TipoDetail
        Public Property Keys As String() = {}
        Public Property ToGalmelioOnly As Boolean = True
    End Class

    ''' <summary>
    ''' An empty dictionary is the "not yet filled" signal: the Count = 0 checks in ListarTipos and
    ''' ListarTitulos depend on InitID adding at least one entry. InitID writes through the indexer,
    ''' so assigning the same Tipo twice would overwrite the earlier entry instead of throwing.
    ''' </summary>
    Private Shared Property HashID As New Dictionary(Of Tipo, TipoDetail)

    ''' <summary>
    ''' Guards only the one-time fill. Reads happen after the lock is released, which works because
    ''' a caller can only get past the lock once InitID has completely finished.
    ''' </summary>
    Private Shared ReadOnly HashIDLock As New Object

    ''' <summary>
    ''' Does not lock or check anything itself. Calling it outside HashIDLock, or without the Count
    ''' check, would run the fill again or run it alongside a reader.
    ''' </summary>
    Private Shared Sub InitID()
        ' na has no Keys, so ListarTipos(na) yields the empty default array. Because its flag is
        ' False, it still appears in both branches of ListarTitulos.
        HashID(Tipo.na) = New TipoDetail With {
            .ToGalmelioOnly = False
        }
        'Legacy
        HashID(Tipo.FaltaApagada) = New TipoDetail With {
            .Keys = {"Falta Apagada"},
            .ToGalmelioOnly = False
        }

        'Evento
        HashID(Tipo.AlteraEvento) = New TipoDetail With {
            .Keys = {"9947358A-DB32-4553-9739-2FB63C5E25B2",
                     "52ECA996-245D-45BC-B234-C6BC6A10E9C6"},
            .ToGalmelioOnly = False
        }

        'Niveis e anos nas matriculas
        HashID(Tipo.AlteraNiveisEAnosNasMatriculas) = New TipoDetail With {
            .Keys = {"BA7F0A36-6326-4D23-A597-E003E54F904E",
                     "3C9D57F9-4C02-4F8C-9F0E-953210683021"},
            .ToGalmelioOnly = False
        }

        ' The pre-school variant is a separate Tipo with its own two keys. Keys are not shared
        ' with AlteraNiveisEAnosNasMatriculas, so each one returns only its own pair.
        HashID(Tipo.AlteraNiveisEAnosNasMatriculasPre) = New TipoDetail With {
            .Keys = {"B09BB8A0-5238-4E4B-BDB0-86CE118A8D33",
                     "5F2D84C3-207F-4F9F-92D0-75898E1D0903"},
            .ToGalmelioOnly = False
        }

        'Matricula
        HashID(Tipo.ApagaMatricula) = New TipoDetail With {
            .Keys = {"4B5E2BD4-6445-4649-A062-DE59FE383B02"},
            .ToGalmelioOnly = False
        }

        'Matricula
        HashID(Tipo.CriaMatricula) = New TipoDetail With {
            .Keys = {"Matricula Criada"},
            .ToGalmelioOnly = False
        }

        'Docentes
        HashID(Tipo.ApagaLigacaoUtilizadorProfessor) = New TipoDetail With {
            .Keys = {"8222537D-0B94-4D16-A443-3CA51A37A4F7"},
            .ToGalmelioOnly = False
        }

        'Sumarios
        HashID(Tipo.ApagaSumariodoEventoDoHorario) = New TipoDetail With {
            .Keys = {"19CF3E09-4D64-4180-94E5-A171CA16BF7F"},
            .ToGalmelioOnly = True
        }

        HashID(Tipo.ApagaAulasProfessorDoHorario) = New TipoDetail With {
            .Keys = {"430631CE-D17B-4583-9BE5-CC9DF62EE78B"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaCargosProfessorNoHorario) = New TipoDetail With {
            .Keys = {"F2EEDB34-E266-4EB4-B9C8-F0A4D261D9E2"},
            .ToGalmelioOnly = False
        }

        ' Keys come in two forms, GUID-shaped strings and readable labels like this one. Both are
        ' stored the same way and returned verbatim by ListarTipos.
        HashID(Tipo.ApagaHorario) = New TipoDetail With {
            .Keys = {"Celula Horario Apagada"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaDiaHorario) = New TipoDetail With {
            .Keys = {"DC7663C8-A7DC-4212-A0D6-B27344C52557"},
            .ToGalmelioOnly = False
        }

        'Professor
        HashID(Tipo.ApagaAtividadeProfessorDoHorario) = New TipoDetail With {
            .Keys = {"36B52572-ED05-4753-909A-C008214C5D5E"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaFichaApoio) = New TipoDetail With {
            .Keys = {"BB96E9F7-4513-4B92-BEB7-D2D00482E254"},
            .ToGalmelioOnly = False
        }

        'Exames
        HashID(Tipo.ApagaExame) = New TipoDetail With {
            .Keys = {"2621C453-E5E2-4640-93F6-AAB3FE5E0088",
                     "78D5F052-290B-49C0-9984-DBFA6B5ECE73"},
            .ToGalmelioOnly = False
        }

        ' This is one of only three entries whose ToGalmelioOnly is True, together with
        ' ApagaSumariodoEventoDoHorario and GravaCodigosDeDisciplinasENEB. These three are left
        ' out of ListarTitulos(False).
        HashID(Tipo.ApagaCodigosDeDisciplinaENEB) = New TipoDetail With {
            .Keys = {"BDC0A3C8-D1FA-43E8-9070-7476083D6406"},
            .ToGalmelioOnly = True
        }

        'Disciplina X ciclo apagada da habilitação
        HashID(Tipo.ApagaDisciplinaNaHabilitacaoXCiclo) = New TipoDetail With {
            .Keys = {"22E3DC24-BC74-4933-900B-4A4E36F0FB51"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaTransferenciaMatricula) = New TipoDetail With {
            .Keys = {"A7709384-C560-448F-B2E2-94C03865DEAA"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaModuloDaHabilitacaoDoVocacional) = New TipoDetail With {
            .Keys = {"4882A8F8-4DBD-4296-A031-B380F6144069"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaProfessorDaDisciplina) = New TipoDetail With {
            .Keys = {"BE682FDB-268C-4D1F-9E7D-4D3507641D6A"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaGrupoDeAulaConjuntaESeparaSumarios) = New TipoDetail With {
            .Keys = {"F7A02D16-2A58-4E14-BFDF-91535666328E"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaSumario) = New TipoDetail With {
            .Keys = {"BCC8B239-EAAB-437A-B32B-42096FC0FAD3",
                     "6d6d30fd-7da1-4189-8ef9-60e868acd53e"},
            .ToGalmelioOnly = False
        }

        'Sumário criado
        HashID(Tipo.CriacaoSumario) = New TipoDetail With {
            .Keys = {"Sumário criado"},
            .ToGalmelioOnly = False
        }

        'Sumário alterado
        HashID(Tipo.AlteracaoSumarioProfessor) = New TipoDetail With {
            .Keys = {"Sumário alterado"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaDisciplinaDaTurma) = New TipoDetail With {
            .Keys = {"D7D2D5AB-5259-44F6-8C5A-47885ACE90A9"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaIdentificacaoDoAluno) = New TipoDetail With {
            .Keys = {"E4C5D491-3127-40AB-80C4-B8BB6D604849"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ExportacaoSige) = New TipoDetail With {
            .Keys = {"ACTUALIZAR ALUNOS E TURMAS"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaHorario) = New TipoDetail With {
            .Keys = {"0DA0299D-6876-4662-B10E-539B99AD03BF"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaCodigosDeDisciplinasENEB) = New TipoDetail With {
            .Keys = {"44AE5BFD-D882-448D-954A-24BD0778C60B"},
            .ToGalmelioOnly = True
        }

        HashID(Tipo.GravaDocente) = New TipoDetail With {
            .Keys = {"DAE308C8-B7E4-4BD7-968E-1CF3EAFA8371",
                     "BD328E7C-6213-4353-8DE8-BFB956187529"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaExame) = New TipoDetail With {
            .Keys = {"0DDDACFC-005C-4700-B046-27C7F7651B26",
                     "163AD576-D4A9-48A1-926D-31368E32BB39"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaNumeroMaximoFaltas) = New TipoDetail With {
            .Keys = {"AFB9DAEF-4E38-4FB5-99A2-5447BC69B38F"},
            .ToGalmelioOnly = False
        }

        'Dados suplementares
        HashID(Tipo.GravaDadosSuplementaresDaMatricula) = New TipoDetail With {
            .Keys = {"3CA1299D-5CC0-4B08-B4EE-C9BBEF5F903D"},
            .ToGalmelioOnly = False
        }

        'Encarregado de educacao
        HashID(Tipo.GravaDadosEncEduNaMatricula) = New TipoDetail With {
            .Keys = {"F5B10C70-07AE-4855-9923-358694016356",
                     "2cc95ab6-69b5-4877-ba12-53e907a2d1e7"},
            .ToGalmelioOnly = False
        }

        ' One Tipo can own several keys. ListarTipos(GravaEscalaoNaMatricula) returns all four
        ' strings in this order.
        HashID(Tipo.GravaEscalaoNaMatricula) = New TipoDetail With {
            .Keys = {"6A08D219-AB36-41E4-A4EF-74A1C61C001C",
                     "5675357E-ABFF-41C6-B8E7-00975A7712B4",
                     "7B9317EA-92C4-4720-97E0-3AFDC4920121",
                     "8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC"},
            .ToGalmelioOnly = False
        }

        'Matricula Notas
        HashID(Tipo.GravaRegistoNotasAlunoNaMatricula) = New TipoDetail With {
            .Keys = {"EB7CCD46-D2B0-4F11-B40F-8399ABA3A198"},
            .ToGalmelioOnly = False
        }

        'Propostas aluno
        HashID(Tipo.GravaRegistoDePropostaDoAlunoMatricula) = New TipoDetail With {
            .Keys = {"5EEE6141-B057-4700-B8AA-6B6C78299230"},
            .ToGalmelioOnly = False
        }

        'Situação e niveis
        HashID(Tipo.GravaSituacaoEniveisDaMatricula) = New TipoDetail With {
            .Keys = {"57B8B345-2F59-41E3-88D3-91497B378537"},
            .ToGalmelioOnly = False
        }

        'Exames
        HashID(Tipo.MarcaInstrumentoDeAvaliacao) = New TipoDetail With {
            .Keys = {"CAB551B4-0B6D-487A-A113-0ACB0F4D0662"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaDisciplinasDaTurma) = New TipoDetail With {
            .Keys = {"AB799AFD-82BD-4C1F-8596-2A58082339E3"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaCargaHorariaDoCursoNasTurmas) = New TipoDetail With {
            .Keys = {"96AC0E2A-A08C-4202-8014-BDC466115E30"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaDataBloqueamentoPropostasAvaliação) = New TipoDetail With {
            .Keys = {"A3A47355-EF57-4251-A144-F38909A1D171"},
            .ToGalmelioOnly = False
        }

        'Matriculas CEI
        HashID(Tipo.GravaMatriculaCEI) = New TipoDetail With {
            .Keys = {"699bb026-7261-4ee9-8e64-241177eba876"},
            .ToGalmelioOnly = False
        }

        'Identificacao do aluno
        HashID(Tipo.GravaIdentificacaoAluno) = New TipoDetail With {
            .Keys = {"36EFD595-60EC-40FC-8BC6-17E97EF7DBFE",
                     "155BE21D-A874-4094-89EE-0CBF37393C54",
                     "5BD20DF2-3C73-4691-8FE9-D59D4E26269F",
                     "D6189049-46EF-4215-BDD8-829F3FAC39A4",
                     "6BE802C5-5BA7-4E3A-A141-86B5F4D42C1E"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaComportamentoAluno) = New TipoDetail With {
            .Keys = {"029D9311-A9E2-4F21-A0FA-732CDAA392CE"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaComportamentoAlunoNaMatricula) = New TipoDetail With {
            .Keys = {"517929E7-4B06-4861-A346-B4B8A6FF618A"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ImportacaoPropostasDoAluno) = New TipoDetail With {
            .Keys = {"Propostas Importadas do(a) aluno(a)"},
            .ToGalmelioOnly = False
        }


        HashID(Tipo.ImportacaoPropostasDaDisciplinaDaTurma) = New TipoDetail With {
            .Keys = {"Propostas Importadas da disciplina da turma"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaDisciplina) = New TipoDetail With {
            .Keys = {"Disciplina Apagada"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.GravaDisciplina) = New TipoDetail With {
            .Keys = {"Disciplina Nova"},
            .ToGalmelioOnly = False
        }

        ' The key ends in a space. The string is returned exactly as written, so trimming it
        ' changes what ListarTipos hands back.
        HashID(Tipo.GrupoApoioAlterado) = New TipoDetail With {
            .Keys = {"Alteração Grupos Apoios "},
            .ToGalmelioOnly = False
        }

        'Aluno
        HashID(Tipo.MoveMatriculaAlunoEntreTurmas) = New TipoDetail With {
            .Keys = {"BAC92810-350A-41DA-B6DD-C5D844DABC93"},
            .ToGalmelioOnly = False
        }

        'Aluno
        HashID(Tipo.TrataSituacaoMatriculaAluno) = New TipoDetail With {
            .Keys = {"A7548434-BF42-4E26-AEC0-3CCFA437F498",
                     "ABCDA443-E927-49D8-9C69-1738B04235E3"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.TransfereDadosDaMatriculaDoAluno) = New TipoDetail With {
            .Keys = {"20A76D24-D00E-4EB9-9EE2-5B0FA51D30C6"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.AlteracaoCriterios) = New TipoDetail With {
            .Keys = {"B377238D-D96B-42E8-8FA0-8A12F361BA63"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.AlteracaoCriteriosProfissional) = New TipoDetail With {
            .Keys = {"B42E8556-5BBB-4794-93F4-8370B0868C2C"},
            .ToGalmelioOnly = False
        }


        HashID(Tipo.RegistoNotasAlunoAModulos) = New TipoDetail With {
            .Keys = {"DC9C3075-0373-4968-BFDF-D3A3F521E191"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ImportacaoExames9ano) = New TipoDetail With {
            .Keys = {"05995D03-D3C2-46F7-829F-CD2E23B40089"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.HorarioCopiado) = New TipoDetail With {
            .Keys = {"A2282698-0403-484A-AB6D-622E2CF36D3D"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaHorarioDuplicado) = New TipoDetail With {
            .Keys = {"AF2C978E-D222-4028-9FAB-43A52DB6DC50"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.ApagaComunicacoesPorAnoLectivo) = New TipoDetail With {
            .Keys = {"0FCDF14E-FF08-422D-BA34-56A090498958"},
            .ToGalmelioOnly = False
        }

        ' This entry, AgrupamentosEscolasMISI and MatriculaComFaturasPorPagar set only the flag.
        ' They are listed by ListarTitulos, but their Keys stay as the empty default array.
        HashID(Tipo.MigracaoTurmas) = New TipoDetail With {
            .ToGalmelioOnly = False
        }

        HashID(Tipo.AgrupamentosEscolasMISI) = New TipoDetail With {
            .ToGalmelioOnly = False
        }

        HashID(Tipo.SalasAlteradas) = New TipoDetail With {
            .Keys = {"cdd6f9a3-2d94-4d34-b6c8-c9f40e9d4515"},
            .ToGalmelioOnly = False
        }

        HashID(Tipo.MatriculaComFaturasPorPagar) = New TipoDetail With {
            .ToGalmelioOnly = False
        }
    End Sub

    ''' <summary>
    ''' Gives the key strings recorded in InitID for one Tipo. It fills the catalogue on first use,
    ''' so callers need not call InitID themselves.
    ''' </summary>
    Friend Shared Function ListarTipos(task As Tipo) As IEnumerable(Of String)
        ' The Count check and the fill share one lock, so two first callers cannot both run
        ' InitID.
        SyncLock HashIDLock
            If HashID.Count = 0 Then
                InitID()
            End If
        End SyncLock
        ' A fresh TipoDetail is passed to Try as the fallback argument; its Keys is the empty
        ' array, not Nothing. The array returned is the one stored in the catalogue, so callers
        ' that write into it change what later calls see.
        Return HashID.Try(task, New TipoDetail).Keys
    End Function

    ''' <summary>
    ''' eGalmelio True returns every catalogued type, including na and support-only ones. False drops
    ''' the entries whose ToGalmelioOnly is True. A Tipo member missing from InitID is never returned
    ''' by either branch.
    ''' </summary>
    Public Shared Function ListarTitulos(eGalmelio As Boolean) As List(Of Tipo)
        ' Same first-use fill as in ListarTipos, so either method may be the first one called.
        SyncLock HashIDLock
            If HashID.Count = 0 Then
                InitID()
            End If
        End SyncLock
        If eGalmelio Then
            ' ToList builds a new list on each call, so callers can change it without touching
            ' HashID.
            Return HashID.Keys.ToList
        Else
            ' Only entries whose flag is False survive. With the current data, that drops exactly
            ' the three support-only types.
            Return (From x In HashID Where Not x.Value.ToGalmelioOnly Select x.Key).ToList
        End If
    End Function

#End Region

    ''' <summary>
    ''' Enum para uso dos filtros
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Filtro
        ''' <summary>
        ''' These are the values ListarFiltrosDisponiveis can report. IntervaloDatas has no
        ''' same-named property in Data, while DataDe and DataAte each do.
        ''' </summary>
        NumeroProcesso
        NomeAluno
        NomeProfessor
        NomeEncEducacao
        IntervaloDatas
        DataDe
        DataAte
        Disciplina
        Turma
        AnoTurma
        Curso
    End Enum

    ''' <summary>
    ''' Query object that ListarLogs passes unchanged to every matching class's GetLog. Unset
    ''' members keep their type defaults: 0 for NumeroProcesso, Nothing for strings, and the minimum
    ''' Date for the dates.
    ''' </summary>
    Public Class Data
        Public Property NumeroProcesso As Integer
        Public Property NomeAluno As String
        Public Property NomeProfessor As String
        Public Property NomeEncEducacao As String
        Public Property DataDe As Date
        Public Property DataAte As Date
        ''' <summary>
        ''' A property may share its class's name in VB. Inside the class, Data refers to this
        ''' property rather than the type.
        ''' </summary>
        Public Property Data As Date
        Public Property Disciplina As String
        Public Property Turma As String
        Public Property AnoTurma As String
        Public Property Curso As String
        ''' <summary>
        ''' These three flags and Data have no matching Filtro member, so they travel with the query
        ''' without being offered as filters.
        ''' </summary>
        Public Property TemProfissional As Boolean
        Public Property TemEFA As Boolean
        Public Property UtilizadorGalmelio As Boolean
    End Class

    ''' <summary>
    ''' Members have no explicit values, so they are numbered by position starting at 0 for na.
    ''' Inserting or reordering members changes the numbers of every member after the change. The
    ''' Description attribute holds the readable Portuguese title, and it is empty for na.
    ''' </summary>
    Public Enum Tipo
        <Description("")>
        na

        <Description("Falta Apagada")>
        FaltaApagada

        <Description("Notas do aluno a módulos (ensino profissional, vocacional, CEFs)")>
        RegistoNotasAlunoAModulos

        <Description("Evento do horário alterado")>
        AlteraEvento

        <Description("Salas alteradas")>
        SalasAlteradas

        <Description("Níveis e anos alterados na matrícula")>
        AlteraNiveisEAnosNasMatriculas

        <Description("Níveis e anos alterados na matrícula do Pré-Escolar")>
        AlteraNiveisEAnosNasMatriculasPre

        <Description("Matrícula Apagada")>
        ApagaMatricula

        <Description("Matrícula Criada")>
        CriaMatricula

        <Description("Ligação Utilizador Docente apagada")>
        ApagaLigacaoUtilizadorProfessor

        <Description("Sumário apagado do evento do horário")>
        ApagaSumariodoEventoDoHorario

        <Description("Aulas do horário do Docente apagadas")>
        ApagaAulasProfessorDoHorario

        <Description("Cargos do Docente apagados do horário (Simplificado)")>
        ApagaCargosProfessorNoHorario

        <Description("Célula apagada do horário")>
        ApagaHorario

        <Description("Dia apagado do horário")>
        ApagaDiaHorario

        <Description("Atividade do Docente apagada do horário")>
        ApagaAtividadeProfessorDoHorario

        <Description("Ficha de apoio apagada")>
        ApagaFichaApoio

        <Description("Exame apagado")>
        ApagaExame

        <Description("Disciplina X ciclo apagada da habilitação")>
        ApagaDisciplinaNaHabilitacaoXCiclo

        <Description("Transferência de matrícula apagada")>
        ApagaTransferenciaMatricula

        <Description("Módulo da habilitação do vocacional apagado")>
        ApagaModuloDaHabilitacaoDoVocacional

        <Description("Docente apagado da disciplina")>
        ApagaProfessorDaDisciplina

        <Description("Grupo de aula conjunta apagado e sumários separados")>
        ApagaGrupoDeAulaConjuntaESeparaSumarios

        <Description("Sumário criado")>
        CriacaoSumario

        <Description("Sumário apagado")>
        ApagaSumario

        <Description("Alteração de sumário por professor")>
        AlteracaoSumarioProfessor

        <Description("Disciplina apagada da turma")>
        ApagaDisciplinaDaTurma

        <Description("Identificação do aluno apagada")>
        ApagaIdentificacaoDoAluno

        <Description("Códigos de disciplinas ENEB apagados")>
        ApagaCodigosDeDisciplinaENEB

        <Description("Exportação para o SIGE")>
        ExportacaoSige

        <Description("Horário gravado")>
        GravaHorario

        <Description("Alteração de códigos de disciplinas ENEB")>
        GravaCodigosDeDisciplinasENEB

        <Description("Docente gravado")>
        GravaDocente

        <Description("Exame gravado")>
        GravaExame

        <Description("Número máximo de faltas gravadas")>
        GravaNumeroMaximoFaltas

        <Description("Gravou dados suplementares da matrícula")>
        GravaDadosSuplementaresDaMatricula

        <Description("Dados do Enc. de Educação gravados na matrícula")>
        GravaDadosEncEduNaMatricula

        <Description("Escalão gravado na matrícula")>
        GravaEscalaoNaMatricula

        <Description("Notas de aluno gravadas na matrícula")>
        GravaRegistoNotasAlunoNaMatricula

        <Description("Registo de proposta do aluno gravado na matrícula")>
        GravaRegistoDePropostaDoAlunoMatricula

        <Description("Situação e níveis da matrícula gravados")>
        GravaSituacaoEniveisDaMatricula

        <Description("Instrumento de avaliação alterado")>
        MarcaInstrumentoDeAvaliacao

        <Description("Disciplina gravada na turma")>
        GravaDisciplinasDaTurma

        <Description("Carga horária das disciplinas alteradas no curso")>
        GravaCargaHorariaDoCursoNasTurmas

        <Description("Data de bloqueamento de propostas da avaliação gravadas")>
        GravaDataBloqueamentoPropostasAvaliação

        <Description("Matrícula CEI gravada")>
        GravaMatriculaCEI

        <Description("Identificação aluno gravada")>
        GravaIdentificacaoAluno

        <Description("Comportamento de aluno alterado")>
        GravaComportamentoAlunoNaMatricula

        <Description("Comportamento de aluno apagado")>
        ApagaComportamentoAluno

        <Description("Propostas importadas do aluno")>
        ImportacaoPropostasDoAluno

        <Description("Propostas importadas da disciplina da turma")>
        ImportacaoPropostasDaDisciplinaDaTurma

        <Description("Disciplina apagada (simplificado)")>
        ApagaDisciplina

        <Description("Disciplina gravada (simplificado)")>
        GravaDisciplina

        <Description("Grupo apoio alterado (simplificado)")>
        GrupoApoioAlterado

        <Description("Matrícula de aluno movida entre turmas")>
        MoveMatriculaAlunoEntreTurmas

        <Description("Averbamentos alterados")>
        TrataSituacaoMatriculaAluno

        <Description("Dados da matrícula do aluno transferidos")>
        TransfereDadosDaMatriculaDoAluno

        <Description("Alteração de critérios de avaliação")>
        AlteracaoCriterios

        <Description("Alteração de critérios de avaliação do Profissional")>
        AlteracaoCriteriosProfissional

        <Description("Exames importados 9º ano")>
        ImportacaoExames9ano

        <Description("Horário copiado")>
        HorarioCopiado

        <Description("Célula duplicada apagada do horário")>
        ApagaHorarioDuplicado

        <Description("Comunicações apagadas por ano letivo")>
        ApagaComunicacoesPorAnoLectivo

        <Description("Migração de turmas")>
        MigracaoTurmas

        <Description("Agrupamentos e escolas MISI")>
        AgrupamentosEscolasMISI

        <Description("Matrículas com faturas por pagar")>
        MatriculaComFaturasPorPagar

        ''' <summary>
        ''' This member and ImportacaoPropostasDaTurma have no InitID entry. ListarTitulos therefore
        ''' never lists them, but ListarLogs can still find classes for them through reflection.
        ''' </summary>
        <Description("Registos docente apagados no intervalo")>
        ApagaRegistoDocenteNoIntervalo

        <Description("Propostas de avaliação importadas da turma")>
        ImportacaoPropostasDaTurma
    End Enum

    ''' <summary>
    ''' Per-Tipo list of ILogType instances built by ListarClasses. An entry is created on the first
    ''' request for that Tipo and reused for the rest of the process.
    ''' </summary>
    Private Shared Cache As New Dictionary(Of Tipo, List(Of ILogType))

    ''' <summary>
    ''' Merges into one list the entries returned by every class registered for oTipo, in the order
    ''' ListarClasses found the classes. With no matching classes, the result is an empty list.
    ''' </summary>
    Public Shared Function ListarLogs(oTipo As Tipo, query As Data) As List(Of I)
        Return ListarClasses(oTipo).SelectMany(Function(x) x.GetLog(query)).ToList
    End Function

    Public Shared Function ListarFiltrosDisponiveis(oTipo As API.Tipo) As List(Of API.Filtro)
        ' Filters is read through late binding and cast to a sequence of Filtro. Distinct removes
        ' the values that several classes for the same Tipo report, so each filter appears once.
        Return ListarClasses(oTipo).SelectMany(Function(x) CType(CObj(x).Filters, IEnumerable(Of Filtro))).Distinct.ToList
    End Function

    Private Shared Function ListarClasses(oTipo As Tipo) As List(Of ILogType)
        ' The lock is the Cache dictionary itself, and the whole reflection scan runs inside it. A
        ' first request for one Tipo therefore blocks requests for every other Tipo until the scan
        ' ends.
        SyncLock Cache
        If Cache.ContainsKey(oTipo) Then
            Return Cache.Item(oTipo)
        Else
            Dim typ As Type = GetType(ILogType)
            Dim systemAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(typ)
            ' Only the assembly that defines ILogType is scanned. Classes implementing it in other
            ' assemblies are not found. Interfaces are excluded because they cannot be
            ' instantiated.
            Dim listTypes = systemAssembly.GetTypes().Where(Function(x) typ.IsAssignableFrom(x) AndAlso Not x.IsInterface)
            Dim list As New List(Of ILogType)
            For Each t In listTypes
                ' Each candidate is built through its parameterless constructor just to read its
                ' LogType. So every implementing class is constructed once for each distinct Tipo
                ' requested.
                Dim instance As ILogType = Activator.CreateInstance(t)
                ' LogType is read through late binding on Object and compared with the requested
                ' Tipo. Only exact matches are kept.
                If CObj(instance).LogType <> oTipo Then
                    ' Rejected instances go through TryDispose so that any disposable ones are
                    ' released right away instead of being held until collection.
                    MilaLia.Core.Extensions.Objects.TryDispose(instance)
                    instance = Nothing
                Else
                    list.Add(instance)
                End If
            Next
            ' The list is stored even when it is empty, so a Tipo with no classes is not scanned
            ' again.
            Cache.Item(oTipo) = list
            ' Every caller gets the same list object held in Cache, so adding to or removing from
            ' it changes all later results for that Tipo.
            Return list
        End If
        End SyncLock
    End Function

    ''' <summary>
    ''' The column layout is taken from the first item: each GetCampos Header becomes a String-typed
    ''' column. Then every item adds one row from its own GetCampos values in the same order. If the
    ''' first item is missing or does not implement ILogExport, the fallback builds the whole table
    ''' instead.
    ''' </summary>
    Public Shared Function PassarDadosParaDataTable(items As IEnumerable(Of I), fallback As Func(Of DataTable)) As DataTable
        ' FirstOrDefault and the For Each below enumerate items twice, so a lazily built sequence
        ' is evaluated twice.
        Dim c = TryCast(items.FirstOrDefault, ILogExport)
        If c Is Nothing Then
            Return fallback.Invoke()
        End If
        Dim dt As New DataTable
        ' Columns.Add throws if two fields share a Header, because DataTable column names must be
        ' unique.
        For Each field In c.GetCampos
            dt.Columns.Add(field.Header)
        Next
        For Each row In items
            ' Each row is cast with CType, so an item that does not implement ILogExport throws
            ' here even though the first one passed. An item with more fields than the first one
            ' makes Rows.Add throw, while one with fewer fields leaves the trailing columns empty.
            dt.Rows.Add((CType(row, ILogExport).GetCampos).Select(Function(c1) CObj(c1.Value)).ToArray)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Builds "Header: value" pairs joined by separator. A maxValueLength of 0 or less turns off
    ''' truncation.
    ''' </summary>
    Friend Shared Function CamposToString(campos As LogCampo(), separator As String, Optional maxValueLength As Integer = 0) As String
        Return String.Join(separator, campos.Select(Function(c)
                                                        ' A Nothing value is printed as an empty string, so
                                                        ' the pair reads "Header: " instead of failing on
                                                        ' .Length.
                                                        Dim value As String = If(c.Value, "")
                                                        If maxValueLength > 0 AndAlso value.Length > maxValueLength Then
                                                            ' The marker is added after the cut. For example,
                                                            ' with maxValueLength 5 and value "abcdefgh", the
                                                            ' pair becomes "abcde (...)", which is longer than
                                                            ' the limit. Values of exactly five characters are
                                                            ' left unchanged.
                                                            value = value.Substring(0, maxValueLength) & " (...)"
                                                        End If
                                                        Return c.Header & ": " & value
                                                    End Function))
    End Function

End Class
End Namespace
