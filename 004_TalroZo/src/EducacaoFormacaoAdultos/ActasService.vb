' Reads and writes the minutes of a class's pedagogical team through SubSonic active records. It
' lists a class's meeting dates, attaches or clears a file on one record, and loads one record
' with its extra members and agenda items into a DTO. When saving, it writes the parent record
' first so that the child rows can take its key. It also builds a class's teacher list from the
' module and UFCD assignments plus the class mediator.
Imports InovarDal
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALEducacaoFormacaoAdultos

Namespace EducacaoFormacaoAdultos
Public Class ActasService

#Region "Datas Actas Director de Turma"
    ''' <summary>
    ''' Rows are filtered by class and sorted by ascending Data. ExecuteTypedList maps each row onto
    ''' the DTO by matching column names to property names.
    ''' </summary>
    Public Function DaListaDataHorasEAnexoActas(pkTurma As Integer) As List(Of Reuniao.DTO.ReuniaoDirectorTurma)
        Return DB.Select.From(EquipaPedagogicaActas.Schema).Where(EquipaPedagogicaActas.Columns.Fk_Turma).IsEqualTo(pkTurma).OrderAsc(EquipaPedagogicaActas.Columns.Data).ExecuteTypedList(Of Reuniao.DTO.ReuniaoDirectorTurma)
    End Function

    Public Sub GravaAnexoEquipaPedagogicaActas(pkacta As Integer, ficheiro() As Byte, nome As String)

        ' Constructing the record with a key loads the existing row. IsNew stays true when no row
        ' has that key.
        Dim obj As New EquipaPedagogicaActas(pkacta)

        ' An unknown key returns without saving, so no empty record is ever created here.
        If obj.IsNew Then : Exit Sub : End If

        With obj
            .Anexo = ficheiro
            .NomeFicheiroAnexo = nome
            .Save()
        End With

    End Sub

    Public Sub ApagaAnexoEquiPedagogicaActa(pkacta As Integer)

        Dim obj As New EquipaPedagogicaActas(pkacta)

        If obj.IsNew Then : Exit Sub : End If

        With obj
            .Anexo = Nothing
            ' The file name is cleared to an empty string, not to Nothing, while the attachment
            ' bytes are set to Nothing.
            .NomeFicheiroAnexo = ""
            .Save()
        End With

    End Sub

    Public Function DaActaEquipaPedagogica(pkActa As Integer) As GLOBAL_.DALDTOsProfissional.DTOActas

        Dim objacta As New EquipaPedagogicaActas(pkActa)

        Dim oListId As New List(Of Integer)
        oListId.Add(objacta.Fk_Presidente)
        oListId.Add(objacta.Fk_Secretario)

        ' The dictionary is keyed by professor id. Both the president id and the secretary id must
        ' be present in it, because the name lookups further down use the indexer, which throws
        ' KeyNotFoundException for a missing key.
        Dim oListaProfessores As Dictionary(Of Integer, DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(oListId)

        ' With a single value, the In clause behaves as an equality filter on the parent record's
        ' key.
        Dim lelementos As EquipaPedagogicaActasOutrosElementosCollection = DB.Select.From(EquipaPedagogicaActasOutrosElementos.Schema).Where(EquipaPedagogicaActasOutrosElementos.Columns.Fk_EquipaPedagogicaActas).In(pkActa).
            ExecuteAsCollection(Of EquipaPedagogicaActasOutrosElementosCollection)

        Dim lTrabalhos As EquipaPedagogicaActasOrdemTrabalhosCollection = DB.Select.From(EquipaPedagogicaActasOrdemTrabalhos.Schema).Where(EquipaPedagogicaActasOrdemTrabalhos.Columns.Fk_EquipaPedagogicaActas).In(pkActa).
            ExecuteAsCollection(Of EquipaPedagogicaActasOrdemTrabalhosCollection)

        Dim LdtoElementos As New List(Of TalroZo.DALDTOs.DTOElemento)
        Dim LdtoTrabalhos As New List(Of TalroZo.DALDTOs.DTOTrabalho)

        For Each i In lelementos.Where(Function(x) x.Fk_EquipaPedagogicaActas = pkActa)
            LdtoElementos.Add(New TalroZo.DALDTOs.DTOElemento(i.Pk_EquipaPedagogicaActasOutrosElementos, i.Professor, i.Disciplina))
        Next

        For Each i In lTrabalhos.Where(Function(x) x.Fk_EquipaPedagogicaActas = pkActa)
            LdtoTrabalhos.Add(New TalroZo.DALDTOs.DTOTrabalho(i.Pk_EquipaPedagogicaActasOrdemTrabalhos, i.OrdemTrabalhos))
        Next

        Dim presidente As String = oListaProfessores(objacta.Fk_Presidente).Nome
        Dim secretario As String = oListaProfessores(objacta.Fk_Secretario).Nome

        Dim oUtils As New GLOBAL_.UtilService

        ' Missing values get defaults. A date that EData rejects becomes Now, an empty Hora
        ' becomes the current short time, and a null NumAta becomes 0.
        Dim oActa As New GLOBAL_.DALDTOsProfissional.DTOActas(
            objacta.Pk_EquipaPedagogicaActas,
            If(oUtils.EData(objacta.Data), objacta.Data, Now),
            If(objacta.Hora = "", Now.ToShortTimeString, objacta.Hora),
            LdtoElementos,
            LdtoTrabalhos,
            objacta.Fk_Presidente,
            objacta.Fk_Secretario,
            presidente,
            secretario,
            objacta.Acta,
            objacta.ActaBloqueada,
            objacta.Fk_Sala,
            0,
            If(objacta.NumAta Is Nothing, 0, CInt(objacta.NumAta))
                                                                 )

        Return oActa

    End Function

    ''' <summary>
    ''' Returns the record's key. For a new record, this is the key created by the save.
    ''' </summary>
    Public Function GravaActaEquipaPegagogica(pkacta As Integer, pkTurma As Integer, data As Date, hora As String, pkPresidente As Integer,
                                              pkSecretario As Integer, textoacta As String, bloqueada As Boolean,
                                              lactas As List(Of BriteRix.DALDTOs.DTOActasOrdemTrabalho), loutros As List(Of BriteRix.DALDTOs.DTOActasOutrosElementos),
                                              numAta As Integer, idSala As Integer) As Integer

        Dim oActa As New GalmelioDal.DALEducacaoFormacaoAdultos.EquipaPedagogicaActas(pkacta)
        ' The parent must be saved before its children so that Pk_EquipaPedagogicaActas holds a
        ' real key to copy into each child row.
        With oActa
            .NumAta = numAta
            .Fk_Turma = pkTurma
            .Data = data
            .Hora = hora
            .Fk_Presidente = pkPresidente
            .Fk_Secretario = pkSecretario
            .Acta = textoacta
            .ActaBloqueada = bloqueada
            .Fk_Sala = idSala
            .Save()
        End With

        Dim lordens As New EquipaPedagogicaActasOrdemTrabalhosCollection
        Dim lelemento As New EquipaPedagogicaActasOutrosElementosCollection

        For Each i In lactas
            ' Each agenda item is loaded by its own key. A key that matches no row gives a new
            ' row, and the item is then attached to this record. Rows that are absent from the
            ' list are left untouched.
            Dim orden As New EquipaPedagogicaActasOrdemTrabalhos(i.PK_EquipaPedagogicaActasOrdemTrabalhos)
            orden.Fk_EquipaPedagogicaActas = oActa.Pk_EquipaPedagogicaActas
            orden.OrdemTrabalhos = i.Descricao
            lordens.Add(orden)
        Next

        For Each i In loutros
            Dim ota As New EquipaPedagogicaActasOutrosElementos(i.PK_EquipaPedagogicaActasOutrosElementos)
            ota.Fk_EquipaPedagogicaActas = oActa.Pk_EquipaPedagogicaActas
            ota.Disciplina = i.Disciplina
            ota.Professor = i.Professor
            lelemento.Add(ota)
        Next

        ' Both child collections are saved in batches, only after every item has been attached to
        ' the parent.
        lordens.BatchSave()
        lelemento.BatchSave()

        Return oActa.Pk_EquipaPedagogicaActas

    End Function
#End Region

    Public Function DaListaProfessoresTurma(ByVal pkTurma As Integer) As List(Of BriteRix.DALDTOs.DTOProfessores)

        Dim listaprofs As New List(Of BriteRix.DALDTOs.DTOProfessores)
        Dim oUTIL As New GLOBAL_.UtilService

        ' UNION merges teachers assigned through modules with those assigned through UFCD modules
        ' and removes duplicates. The same @pkTurma parameter is used in both branches.
        Dim seld As String = "select mp.Fk_Professor from M_Turma join M_ModuloTurma mt on Pk_Turma = mt.Fk_Turma "
        seld += "join M_ProfessorModulo mp on mt.Pk_ModuloTurma = mp.Fk_ModuloTurma where Pk_Turma = @pkTurma"
        seld += " union "
        seld += "Select op.Fk_Professor from M_Turma join M_ModuloUfcdTurma ot on Pk_Turma = ot.Fk_Turma "
        seld += "join M_ProfessorUfcd op on ot.Pk_ModuloUfcdTurma = op.Fk_ModuloUfcdTurma where Pk_Turma = @pkTurma "

        Dim turma = GalmelioDal.DataAcessFactorys.EFAFactory.GetTurmaById(pkTurma)
        Dim oListIdProfs As List(Of Integer) = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa, seld, SQL.Parameter("pkTurma", pkTurma)).Distinct(Of Integer)("Fk_Professor")
        ' The class mediator is added after the query, so the list can hold the mediator's id as
        ' well as the teachers found by the query.
        oListIdProfs.Add(turma.IdDocenteMediador)
        Dim oListaProfessores As Dictionary(Of Integer, DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(oListIdProfs)

        ' Entries with Pk_Professor of 0 or less are skipped.
        For Each i In oListaProfessores.Values.Where(Function(x) x.Pk_Professor > 0)

            Dim nomereduzido As String = i.NomeReduzido

            ' When no short name is stored, one is built from the full name, with the first
            ' letters in capitals.
            If i.NomeReduzido = "" Then
                nomereduzido = oUTIL.ReduzNomeEColocaPriLetraMaiuscula(i.Nome)
            End If

            Dim proc As Integer = 0

            ' A missing process number is passed to the DTO as 0.
            If i.NumeroDeProcessoHasValue Then
                proc = i.NumeroDeProcesso
            End If

            listaprofs.Add(New BriteRix.DALDTOs.DTOProfessores(i.Nome, nomereduzido, i.NumeroContribuinte, i.Email, i.Fk_Escola, i.Pk_Professor, i.Telefone, i.NumID, i.Apagado, i.Fk_Pessoal, oUTIL.TryGetValue(i.ProfessorExternoEscola, False), proc, ""))

        Next

        ' The list is sorted by full name before it is returned.
        Return listaprofs.OrderBy(Function(x) x.Nome).ToList

    End Function

End Class
End Namespace
