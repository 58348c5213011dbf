' Reads, saves, locks and deletes meeting minutes of two kinds: course-direction minutes, selected
' by course and school year, and class pedagogical-team minutes, reached through a link table by
' class. Each kind has a header row plus two child tables, agenda items and other attendees, and
' both kinds share the same DTO types. The list readers query headers with the fluent DB.Select
' builder, then run one IN query against the separate DALIMAGENS database to flag which minutes
' have attached files. Saving writes the header first, because the children take their parent key
' from it. Deleting logs first, then clears children, header and files.
Imports BriteRix
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data
Namespace Profissional
Public Class AtasService

#Region "ACTAS DIRECÇÁO CURSO"

    ''' <summary>
    ''' Returns course-direction minutes ordered by date. It uses two queries rather than one per
    ''' minute: the headers, then every image file whose parent key is in the collected header keys.
    ''' TemImagem is then found by filtering that image table in memory.
    ''' </summary>
    Public Function DaListaActasDireccaoCurso(ByVal IDCurso As Integer, ByVal AnoLectivo As Integer) As List(Of DTOActasEquipaPedagogica)

        Dim Lista As New List(Of DTOActasEquipaPedagogica)

        Dim ds As DataSet = DB.Select.From(ActasDireccaoCurso.Schema) _
            .Where(ActasDireccaoCurso.Columns.Fk_Curso).IsEqualTo(IDCurso) _
            .And(ActasDireccaoCurso.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .OrderAsc(ActasDireccaoCurso.Columns.Data) _
            .ExecuteDataSet

        '*******************************************
        ' VAMOS PESQUISAR AS IMAGENS POSTERIORMENTE
        '*******************************************
        Dim ListaIDactas As List(Of Integer) = ds.Tables(0).Distinct("Pk_ActaDireccaoCurso").ToList
        ' Adds -1 so the IN clause gets at least one value when no minutes were found. With no
        ' header rows the loop below never runs, so the image result is not read.
        If ListaIDactas.Count = 0 Then ListaIDactas.Add(-1)
        Dim dsImagens As DataSet = DALIMAGENS.DB.Select() _
                .From(DALIMAGENS.FicheiroAtasDCProfissional.Schema) _
                .Where(DALIMAGENS.FicheiroAtasDCProfissional.Columns.Fk_ActaDireccaoCurso).In(ListaIDactas).ExecuteDataSet()

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows
            ' Presidente and Secretario ids fall back to 0 through Try, and each Professor is
            ' built from its id only to supply Nome for the DTO.
            Dim objProfessor As New DALIDENT.Professor(row.Try("FK_Presidente", 0))
            Dim objProfessorDois As New DALIDENT.Professor(row.Try("FK_Secretario", 0))
            Dim Bloqueada As Boolean = False
            Dim TemImagem As Boolean = False
            ' A DBNull lock flag leaves Bloqueada at False.
            If row("ActaBloqueada") IsNot DBNull.Value Then Bloqueada = row("ActaBloqueada")

            ' Builds a DataTable filter such as "Fk_ActaDireccaoCurso = 42" for key 42. Any
            ' matching row, however many, sets TemImagem.
            If dsImagens.Tables(0).Select("Fk_ActaDireccaoCurso = " & row.Try("Pk_ActaDireccaoCurso", 0) & "").Length > 0 Then TemImagem = True

            ' A missing date becomes 1900-01-01 before ToShortDateString, which formats it in the
            ' current culture. A missing Hora becomes "". Numero is read without a default.
            Lista.Add(New DTOActasEquipaPedagogica(row.Try("Pk_ActaDireccaoCurso", 0), row.Try(Of Date)("Data", New Date(1900, 1, 1)).ToShortDateString, row.Try(Of String)("Hora", ""), row.Try("FK_Presidente", 0), objProfessor.Nome, row.Try("FK_Secretario", 0), objProfessorDois.Nome, Bloqueada, TemImagem, row.Try(ActasDireccaoCurso.Columns.Numero)))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Agenda items of one course-direction minute, with no ORDER BY, in the order the database
    ''' returns them. Unlike the other readers, both columns are read directly rather than through
    ''' Try defaults.
    ''' </summary>
    Public Function DaListaActasDireccaoCursoOrdemTrabalhos(ByVal IDActa As Integer) As List(Of DTOActasOrdemTrabalho)

        Dim Lista As New List(Of DTOActasOrdemTrabalho)

        Dim ds As DataSet = DB.Select.From(ActasDireccaoCursoOrdemTrabalho.Schema) _
            .Where(ActasDireccaoCursoOrdemTrabalho.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa) _
            .ExecuteDataSet

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows

            Lista.Add(New DTOActasOrdemTrabalho(row("PK_ActaDireccaoCursoOrdemTrabalhos"), row("OrdemTrabalhos")))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Other attendees of one course-direction minute, ordered by Disciplina. Null keys become 0
    ''' and null texts become "".
    ''' </summary>
    Public Function DaListaActasDireccaoCursoOutrosElementos(ByVal IDActa As Integer) As List(Of DTOActasOutrosElementos)

        Dim Lista As New List(Of DTOActasOutrosElementos)

        Dim ds As DataSet = DB.Select.From(ActasDireccaoCursoOutrosElemento.Schema) _
            .Where(ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa) _
            .OrderAsc(ActasDireccaoCursoOutrosElemento.Columns.Disciplina) _
            .ExecuteDataSet

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows

            Lista.Add(New DTOActasOutrosElementos(row.Try(ActasDireccaoCursoOutrosElemento.Columns.Pk_ActaDireccaoCursoOutrosElementos, 0), row.Try(Of String)(ActasDireccaoCursoOutrosElemento.Columns.Disciplina, ""), row.Try(Of String)(ActasDireccaoCursoOutrosElemento.Columns.Professor, ""), row.Try(ActasDireccaoCursoOutrosElemento.Columns.Fk_Utilizador, 0), row.Try(Of String)(ActasDireccaoCursoOutrosElemento.Columns.EMail, "")))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Writes a course-direction minute and its children. The header is built from IDActa, filled
    ''' from the parameters and saved with UtilizadorLOG. Then each agenda item and attendee is
    ''' built from its DTO key, linked to the header and saved. Only inserts and updates happen
    ''' here: child rows missing from ListaOrdem or ListaOutros stay in the database.
    ''' </summary>
    Public Sub GravaActaEquipaPegagogica(ByVal IDActa As Integer, ByVal AnoLectivo As Integer, ByVal IDCurso As Integer, ByVal Data As Date, ByVal Hora As String, ByVal IDPresidente As Integer, ByVal IDSecretario As Integer, ByVal TextoActa As String, ByVal Bloqueada As Boolean, ByVal ListaOrdem As List(Of DTOActasOrdemTrabalho), ByVal ListaOutros As List(Of DTOActasOutrosElementos), ByVal NomeSala As String, ByVal UtilizadorLOG As String, ByVal numAta As String)

        Dim objActas As New ActasDireccaoCurso(IDActa)

        objActas.Fk_Curso = IDCurso

        objActas.Data = Data

        objActas.Hora = Hora

        objActas.Fk_Presidente = IDPresidente

        objActas.Fk_Secretario = IDSecretario

        objActas.Acta = TextoActa

        objActas.ActaBloqueada = Bloqueada

        objActas.AnoLectivo = AnoLectivo

        objActas.NomeSala = NomeSala

        objActas.Numero = numAta

        ' Must run before the loops, since the children read Pk_ActaDireccaoCurso from this
        ' object; for a new minute that key exists only after the save.
        objActas.Save(UtilizadorLOG)

        '***************
        ' ORDEM TRABALHOS
        '*****************
        For Each ItemOrdens As DTOActasOrdemTrabalho In ListaOrdem
            ' The DTO field named for team minutes carries the course-direction child key here,
            ' because both kinds share the same DTO.
            Dim ObjOrdens As New ActasDireccaoCursoOrdemTrabalho(ItemOrdens.PK_EquipaPedagogicaActasOrdemTrabalhos)

            ' The parent key is always overwritten with the saved header's key, whatever the child
            ' row held before.
            ObjOrdens.Fk_ActaDireccaoCurso = objActas.Pk_ActaDireccaoCurso
            ObjOrdens.OrdemTrabalhos = ItemOrdens.Descricao

            ObjOrdens.Save(UtilizadorLOG)

        Next

        '**************************
        ' OUTROS ELEMENTOS PRESENTES
        '****************************
        For Each itemOutros As DTOActasOutrosElementos In ListaOutros
            Dim objOutros As New ActasDireccaoCursoOutrosElemento(itemOutros.PK_EquipaPedagogicaActasOutrosElementos)

            objOutros.Fk_ActaDireccaoCurso = objActas.Pk_ActaDireccaoCurso
            objOutros.Disciplina = itemOutros.Disciplina
            objOutros.Professor = itemOutros.Professor
            objOutros.Fk_Utilizador = itemOutros.FK_Utilizador
            objOutros.EMail = itemOutros.EMail

            objOutros.Save(UtilizadorLOG)

        Next

    End Sub

    ''' <summary>
    ''' Sets or clears the lock flag of a course-direction minute.
    ''' </summary>
    Public Sub BloqueiaDesbloqueiaActa(ByVal IDActa As Integer, ByVal Valor As Boolean, ByVal UtilizadorLOG As String)

        Dim objActas As New ActasDireccaoCurso(IDActa)

        ' When IDActa matches no row, IsNew is True and nothing is saved, so an unknown id does
        ' not create an empty minute.
        If objActas.IsNew = False Then
            objActas.ActaBloqueada = Valor
            objActas.Save(UtilizadorLOG)
        End If

    End Sub

#End Region

#Region "ACTAS EQUIPA PEDAGOGICA TURMA"

    ''' <summary>
    ''' Returns a class's team minutes by joining the minutes to the EquipaPedagogicaActasTurma link
    ''' table on the minute key, filtered by class and ordered by date. The image lookup mirrors the
    ''' course-direction reader but uses the FicheiroAtasDTProfissional table.
    ''' </summary>
    Public Function DaListaActasEquipaPedagogica(ByVal IDTurma As Integer) As List(Of DTOActasEquipaPedagogica)

        Dim Lista As New List(Of DTOActasEquipaPedagogica)

        Dim ds As DataSet = DB.Select.From(EquipaPedagogicaActa.Schema) _
            .InnerJoin(EquipaPedagogicaActasTurma.Fk_EquipaPedagogicaActasColumn, EquipaPedagogicaActa.Pk_EquipaPedagogicaActasColumn) _
            .Where(EquipaPedagogicaActasTurma.Fk_TurmaColumn).IsEqualTo(IDTurma) _
            .OrderAsc(EquipaPedagogicaActa.Columns.Data) _
            .ExecuteDataSet

        '*******************************************
        ' VAMOS PESQUISAR AS IMAGENS POSTERIORMENTE
        '*******************************************
        Dim ListaIDactas As List(Of Integer) = ds.Tables(0).Distinct("Pk_EquipaPedagogicaActas")
        ' Same -1 value as in the course-direction reader, keeping the IN list non-empty.
        If ListaIDactas.Count = 0 Then ListaIDactas.Add(-1)
        Dim dsImagens As DataSet = DALIMAGENS.DB.Select() _
                .From(DALIMAGENS.FicheiroAtasDTProfissional.Schema) _
                .Where(DALIMAGENS.FicheiroAtasDTProfissional.Columns.Fk_EquipaPedagogicaActas).In(ListaIDactas).ExecuteDataSet()

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows
            ' Here the Presidente and Secretario ids are passed straight from the row, without the
            ' 0 fallback used elsewhere.
            Dim objProfessor As New DALIDENT.Professor(row("FK_Presidente"))
            Dim objProfessorDois As New DALIDENT.Professor(row("FK_Secretario"))
            Dim Bloqueada As Boolean = False
            Dim TemImagem As Boolean = False
            If row("ActaBloqueada") IsNot DBNull.Value Then Bloqueada = row("ActaBloqueada")

            ' For example, key 7 gives the filter "Fk_EquipaPedagogicaActas = 7".
            If dsImagens.Tables(0).Select("Fk_EquipaPedagogicaActas = " & row.Try("Pk_EquipaPedagogicaActas", 0) & "").Length > 0 Then TemImagem = True

            Lista.Add(New DTOActasEquipaPedagogica(row.Try("Pk_EquipaPedagogicaActas", 0), row.Try(Of Date)("Data", New Date(1900, 1, 1)).ToShortDateString, row.Try(Of String)("Hora", ""), row.Try("FK_Presidente", 0), objProfessor.Nome, row.Try("FK_Secretario", 0), objProfessorDois.Nome, Bloqueada, TemImagem, row.Try(EquipaPedagogicaActa.Columns.Numero)))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Agenda items of one team minute, unordered, with columns read without defaults.
    ''' </summary>
    Public Function DaListaActasOrdemTrabalhos(ByVal IDActa As Integer) As List(Of DTOActasOrdemTrabalho)

        Dim Lista As New List(Of DTOActasOrdemTrabalho)

        Dim ds As DataSet = DB.Select.From(EquipaPedagogicaActasOrdemTrabalho.Schema) _
            .Where(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
            .ExecuteDataSet

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows

            Lista.Add(New DTOActasOrdemTrabalho(row("PK_EquipaPedagogicaActasOrdemTrabalhos"), row("OrdemTrabalhos")))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Other attendees of one team minute, ordered by Disciplina, with the same 0 and "" defaults
    ''' as the course-direction version.
    ''' </summary>
    Public Function DaListaActasOutrosElementos(ByVal IDActa As Integer) As List(Of DTOActasOutrosElementos)

        Dim Lista As New List(Of DTOActasOutrosElementos)

        Dim ds As DataSet = DB.Select.From(EquipaPedagogicaActasOutrosElemento.Schema) _
            .Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
            .OrderAsc(EquipaPedagogicaActasOutrosElemento.Columns.Disciplina) _
            .ExecuteDataSet

        '**************
        ' PROCESSAMENTO
        '***************
        For Each row As DataRow In ds.Tables(0).Rows

            Lista.Add(New DTOActasOutrosElementos(row.Try(EquipaPedagogicaActasOutrosElemento.Columns.Pk_EquipaPedagogicaActasOutrosElementos, 0), row.Try(Of String)(EquipaPedagogicaActasOutrosElemento.Columns.Disciplina, ""), row.Try(Of String)(EquipaPedagogicaActasOutrosElemento.Columns.Professor, ""), row.Try(EquipaPedagogicaActasOutrosElemento.Columns.Fk_Utilizador, 0), row.Try(Of String)(EquipaPedagogicaActasOutrosElemento.Columns.EMail, "")))

        Next

        Return lista

    End Function

    ''' <summary>
    ''' Deletes a minute of either kind; ActaDireccaoCurso tells which table IDActa belongs to. The
    ''' log entry is written before any delete, so it is recorded even if a later delete throws.
    ''' </summary>
    Public Sub ApagaActasEquipaPedagogica(ByVal IDActa As Integer, ByVal ActaDireccaoCurso As Boolean, ByVal EnderecoIP As String, ByVal Utilizador As String)


        '************
        ' LOG
        '*************

        Dim Log As New DAL.LogService
        Dim str As String = "Apagou Acta Turma com ID:" & IDActa & ""
        ' For IDActa 15 with the flag set, the message becomes "Apagou Acta Curso com ID:15";
        ' otherwise it reads "Apagou Acta Turma com ID:15".
        If ActaDireccaoCurso Then str = "Apagou Acta Curso com ID:" & IDActa & ""

        Log.SaveLog("APAGOU ACTA", EnderecoIP, str, "", Nothing, Utilizador, IDActa)
        If ActaDireccaoCurso Then

            '***************
            ' ACTAS DIRECÇAO
            '****************
            ActasDireccaoCursoOutrosElemento.Delete(ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso, IDActa)
            ' Children are removed by their parent-key column before the header, which is deleted
            ' by its own key.
            ActasDireccaoCursoOrdemTrabalho.Delete(ActasDireccaoCursoOrdemTrabalho.Columns.Fk_ActaDireccaoCurso, IDActa)
            ActasDireccaoCurso.Delete(IDActa)
            ' The attached files live in the separate image database and are removed by parent key
            ' last.
            DALIMAGENS.FicheiroAtasDCProfissional.Delete(DALIMAGENS.FicheiroAtasDCProfissional.Columns.Fk_ActaDireccaoCurso, IDActa)

        Else

            '***************
            ' ACTAS TURMA
            '****************

            EquipaPedagogicaActasOutrosElemento.Delete(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, IDActa)
            EquipaPedagogicaActasOrdemTrabalho.Delete(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, IDActa)
            EquipaPedagogicaActa.Delete(IDActa)
            ' For team minutes, the class link rows are removed after the minute itself.
            EquipaPedagogicaActasTurma.Delete(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, IDActa)
            ' Clears the team-minute files from the image database, matching the table that
            ' DaListaActasEquipaPedagogica reads.
            DALIMAGENS.FicheiroAtasDTProfissional.Delete(DALIMAGENS.FicheiroAtasDTProfissional.Columns.Fk_EquipaPedagogicaActas, IDActa)

        End If


    End Sub
#End Region


End Class
End Namespace
