' Copies a person's performance evaluations, their documents, their school mobilizer records and
' those records' documents between the database and four lists of XML strings. The constructor
' reads one person's rows and serializes each non-deleted row into the matching list. Grava later
' deserializes the lists and saves each record under a given person. The lists are linked only by
' the foreign-key values inside the XML. Grava therefore needs the child lists to hold keys that
' match the evaluation keys in AvalDesempenhoXML, as the constructor produces them.
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections

Public Class ObjPessoalAvalDesempenho

    ''' <summary>
    '''     Avaliação de Desempenho
    ''' </summary>
    Public Property AvalDesempenhoXML As New List(Of String)

    ''' <summary>
    ''' Holds documents whose Fk_AvaliacaoDesempenho points at an evaluation in AvalDesempenhoXML;
    ''' Grava matches them only by that value.
    ''' </summary>
    Public Property AvalDesempenhoDocumentoXML As New List(Of String)

    Public Property AvalDesempenhoMobilEscXML As New List(Of String)

    ''' <summary>
    ''' These documents point at mobilizer rows through Fk_PessoalAvalDesempMobilizaEsc rather than
    ''' at evaluations.
    ''' </summary>
    Public Property AvalDesempenhoMobilEscDocumXML As New List(Of String)

    ''' <summary>
    ''' Leaves the four lists empty, to be filled from outside before calling Grava.
    ''' </summary>
    Public Sub New()

    End Sub


    Public Sub New(idPessoal As Integer)
        ' -----------------------------------------------------------------------
        ' [ Carregamento da Avaliação de Desempenho
        ' -----------------------------------------------------------------------
        Dim cc As DALPESSOAL.PessoalAvaliacaoDesempenhoCollection = New DALPESSOAL.PessoalAvaliacaoDesempenhoCollection().Where(DALPESSOAL.PessoalAvaliacaoDesempenho.Columns.Fk_Pessoal, idPessoal).Load()

        For Each c As DALPESSOAL.PessoalAvaliacaoDesempenho In cc
            ' A DeletedOn in year 1900 marks a row as not deleted. Here any other year skips the
            ' row, while the child loops below skip only years after 1900.
            If c.DeletedOnHasValue = True AndAlso c.DeletedOn.Year <> 1900 Then
                ' se estiver apagado não carrega..
            Else
                AvalDesempenhoXML.Add(c.ToXML)
            End If
        Next

        ' Keys come from every loaded row, deleted ones included, and feed the IN filters below.
        ' The count checks skip the child queries when the person has no evaluations.
        Dim listaPessoalAvalDesempenhoIDs = cc.Distinct(Function(x) x.Pk_PessoalAvalDesempenho).ToList

        ' ############# IMAGENS/DOCUMENTOS
        If listaPessoalAvalDesempenhoIDs.Count > 0 Then
            Dim ccDocumAvalDesem As DALIMAGENS.Pessoal_AvaliacaoDesempenhoCollection
            ccDocumAvalDesem = New DALIMAGENS.Pessoal_AvaliacaoDesempenhoCollection().Where(DALIMAGENS.Pessoal_AvaliacaoDesempenho.Columns.Fk_AvaliacaoDesempenho, SubSonic.Comparison.In, listaPessoalAvalDesempenhoIDs).Load

            For Each cDocam As DALIMAGENS.Pessoal_AvaliacaoDesempenho In ccDocumAvalDesem
                ' se estiver apagado não carrega..
                If cDocam.DeletedOnHasValue = True AndAlso cDocam.DeletedOn.Year > 1900 Then
                Else
                    AvalDesempenhoDocumentoXML.Add(cDocam.ToXML)
                End If
            Next
        End If

        If listaPessoalAvalDesempenhoIDs.Count > 0 Then
            ' ############# MOBILIZADOR ESCOLA
            Dim ccMobilEsc As DALPESSOAL.PessoalAvalDesempenhoMobilizaEscCollection = New DALPESSOAL.PessoalAvalDesempenhoMobilizaEscCollection().Where(DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc.Columns.Fk_PessoalAvalDesempenho, SubSonic.Comparison.In, listaPessoalAvalDesempenhoIDs).Load

            For Each mesc As DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc In ccMobilEsc
                If mesc.DeletedOnHasValue = True AndAlso mesc.DeletedOn.Year > 1900 Then
                    ' se estiver apagado não carrega..
                Else
                    AvalDesempenhoMobilEscXML.Add(mesc.ToXML)
                End If
            Next

            ' Mobilizer keys are gathered the same way and select the second set of documents.
            Dim listaPessoalAvalDesempMobilEscIDs = ccMobilEsc.Distinct(Function(x) x.Pk_PessoalAvalDesempenhoMobilizaEsc).ToList

            ' ############# IMAGENS/DOCUMENTOS de  MOBILIZADOR ESCOLA
            If listaPessoalAvalDesempMobilEscIDs.Count > 0 Then
                Dim ccDocumAvalDesemMobEsc As DALIMAGENS.Pessoal_AvaliacaoDesempenhoCollection
                ccDocumAvalDesemMobEsc = New DALIMAGENS.Pessoal_AvaliacaoDesempenhoCollection().Where(DALIMAGENS.Pessoal_AvaliacaoDesempenho.Columns.Fk_PessoalAvalDesempMobilizaEsc, SubSonic.Comparison.In, listaPessoalAvalDesempMobilEscIDs).Load

                For Each cDocam As DALIMAGENS.Pessoal_AvaliacaoDesempenho In ccDocumAvalDesemMobEsc
                    ' se estiver apagado não carrega..
                    If cDocam.DeletedOnHasValue = True AndAlso cDocam.DeletedOn.Year > 1900 Then
                    Else
                        AvalDesempenhoMobilEscDocumXML.Add(cDocam.ToXML)
                    End If
                Next
            End If
        End If

        ' -----------------------------------------------------------------------
        ' [ FIM ]  Avaliação de Desempenho
        ' -----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Saves each evaluation as a new row under idPessoal and re-points its children from its old
    ''' key to the new one. Example: an evaluation serialized with key 57 gets key 120 after Save.
    ''' Every document and mobilizer row whose XML holds 57 as its evaluation foreign key is then
    ''' saved with 120.
    ''' </summary>
    Public Sub Grava(idPessoal As Integer, UtilizadorLOG As String)

        ' -----------------------------------------------------------------------
        ' [ Gravação da Avaliação DESEMPENHO ]
        ' -----------------------------------------------------------------------
        For Each avalD In AvalDesempenhoXML
            Dim pft As New DALPESSOAL.PessoalAvaliacaoDesempenho
            pft = pft.FromXML(avalD)

            ' The key from the XML has to be kept before it is cleared to 0, because it is the
            ' only link to the child records.
            Dim pkAntigaPessoalAvalDesempenho As Integer = pft.Pk_PessoalAvalDesempenho

            ' gravação
            pft.Pk_PessoalAvalDesempenho = 0
            pft.Fk_Pessoal = idPessoal
            pft.CreatedBy = UtilizadorLOG
            pft.CreatedOn = Now
            ' Clearing the delete markers stores the copy as active, whatever state its source row
            ' had.
            pft.DeletedOnHasValue = False
            pft.DeletedBy = ""
            pft.Save(UtilizadorLOG)

            ' ############# IMAGENS/DOCUMENTOS
            For Each AvD In AvalDesempenhoDocumentoXML
                ' Every document is scanned once per evaluation. Only documents whose foreign key
                ' equals the old key are saved, using the key read back from pft after its Save.
                Dim cDocam As New DALIMAGENS.Pessoal_AvaliacaoDesempenho
                cDocam = cDocam.FromXML(AvD)

                If cDocam.Fk_AvaliacaoDesempenho = pkAntigaPessoalAvalDesempenho Then
                    'for id avaliacao desempenho and new 
                    cDocam.Fk_AvaliacaoDesempenho = pft.Pk_PessoalAvalDesempenho

                    cDocam.DeletedOnHasValue = False
                    cDocam.DeletedBy = ""
                
                    cDocam.Save(UtilizadorLOG)
                End If
            Next
            ' ############# MOBILIZADOR DA ESCOLA
            If AvalDesempenhoMobilEscXML IsNot Nothing Then
                For Each amsc In AvalDesempenhoMobilEscXML
                    Dim pmsc As New DALPESSOAL.PessoalAvalDesempenhoMobilizaEsc
                    pmsc = pmsc.FromXML(amsc)


                    ' The mobilizer's own key from the XML is kept so its documents can be matched
                    ' after Save.
                    Dim pkOldPessoalAvalDesempMobilEsc As Integer = pmsc.Pk_PessoalAvalDesempenhoMobilizaEsc

                    ' Only mobilizer rows of the current evaluation are saved here; the rest are
                    ' handled in their own evaluation's pass.
                    If pmsc.Fk_PessoalAvalDesempenho = pkAntigaPessoalAvalDesempenho Then
                        pmsc.Fk_PessoalAvalDesempenho = pft.Pk_PessoalAvalDesempenho
                        pmsc.DeletedOnHasValue = False
                        pmsc.DeletedBy = ""
                        pmsc.Save(UtilizadorLOG)

                        For Each avMobilEscDoc In AvalDesempenhoMobilEscDocumXML
                            ' ############# IMAGENS/DOCUMENTOS de MOBILIDADES
                            Dim cDocam As New DALIMAGENS.Pessoal_AvaliacaoDesempenho
                            cDocam = cDocam.FromXML(avMobilEscDoc)

                            ' Documents are re-pointed to the key pmsc holds after its Save, the
                            ' same way the evaluation documents are.
                            If cDocam.Fk_PessoalAvalDesempMobilizaEsc = pkOldPessoalAvalDesempMobilEsc Then
                                'for id avaliacao and new 
                                cDocam.Fk_PessoalAvalDesempMobilizaEsc = pmsc.Pk_PessoalAvalDesempenhoMobilizaEsc

                                cDocam.DeletedOnHasValue = False
                                cDocam.DeletedBy = ""
                                cDocam.Save(UtilizadorLOG)
                            End If

                        Next
                    End If
                Next
            End If

        Next
    End Sub

End Class
