' Loads a staff member's observed-lesson records and the document records attached to them, and
' keeps each one as an XML string. It can later write them back as new records under another staff
' id. The constructor that takes an id fills both lists and skips soft-deleted rows. Grava then
' saves each lesson as a new row and re-points the matching documents to the new key. Lessons must
' be saved before their documents, because a document's new foreign key is read from the lesson
' that was just saved.
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports MilaLia.Core
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Public Class ObjPessoalAulasObservadas

  Public Property AulasObservadasXML As List(Of String)
  Public Property AulasObservadasDocumentoXML As List(Of String)

  ''' <summary>
  ''' Empty lists let a caller fill the XML directly and then call Grava.
  ''' </summary>
  Public Sub New()

    AulasObservadasXML = New List(Of String)
    AulasObservadasDocumentoXML = New List(Of String)
  End Sub

  Public Sub New(idPessoal As Integer)

    AulasObservadasXML = New List(Of String)
    AulasObservadasDocumentoXML = New List(Of String)

    Dim FCView = New InovarDal.DALPESSOAL.PessoalAulasObservadaCollection().Where(PessoalAulasObservada.Columns.Fk_Pessoal, idPessoal)
    FCView.Load()

    For Each f In FCView

      ' A DeletedOn in year 1900 counts as not deleted, so the row is kept. Only a real later date
      ' excludes it.
      If f.DeletedOnHasValue = True AndAlso f.DeletedOn.Year <> 1900 Then
      Else
        AulasObservadasXML.Add(f.ToXML())
      End If

    Next

    ' The keys come from every loaded row, including rows skipped above.
    Dim lstPessoal_Aulas = FCView.Distinct(Of Integer)(Function(x) x.Pk_PessoalAulasObservada).ToList

    ' The document query runs only when there is at least one key, so an IN comparison with an
    ' empty list is never built.
    If lstPessoal_Aulas.Count > 0 Then
      Dim PAODocumento = New InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempAulasOBCollection().Where(InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempAulasOB.Columns.Fk_PessoalAulasObservadas, SubSonic.Comparison.In, lstPessoal_Aulas)
      PAODocumento.Load()
      For Each doc In PAODocumento

        ' Documents use Year > 1900, while lessons use <> 1900, so the two year tests differ for
        ' years before 1900.
        If doc.DeletedOnHasValue = True AndAlso doc.DeletedOn.Year > 1900 Then
        Else
          AulasObservadasDocumentoXML.Add(doc.ToXML())
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' For every lesson, all document XML is scanned, so the work grows with lessons times documents.
  ''' </summary>
  Public Sub Grava(idPessoal As Integer, UtilizadorLOG As String)

    For Each xml As String In AulasObservadasXML

      Dim f As New InovarDal.DALPESSOAL.PessoalAulasObservada()
      f = f.FromXML(xml)
      ' The old key is kept before it is cleared, because documents still point to it in their
      ' XML.
      Dim idPessoalAulas = f.Pk_PessoalAulasObservada
      f.Pk_PessoalAulasObservada = 0
      f.Fk_Pessoal = idPessoal
      f.CreatedBy = UtilizadorLOG
      f.CreatedOn = Now
      f.DeletedOnHasValue = False
      f.DeletedBy = ""
      f.Save(UtilizadorLOG)

      For Each docxml In AulasObservadasDocumentoXML
        Dim doc As New InovarDal.DALIMAGENS.Pessoal_AvaliacaoDesempAulasOB()
        doc = doc.FromXML(docxml)
        If doc.Fk_PessoalAulasObservadas = idPessoalAulas Then
          ' For example, a lesson read with key 15 that gets key 42 on save moves each document
          ' whose foreign key is 15 over to 42.
          doc.Fk_PessoalAulasObservadas = f.Pk_PessoalAulasObservada
          doc.DeletedOnHasValue = False
          doc.DeletedBy = ""
          doc.Save(UtilizadorLOG)
        End If
      Next

    Next

  End Sub


End Class
