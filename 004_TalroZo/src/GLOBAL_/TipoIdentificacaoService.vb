' Manages identification document types: a fixed list for students built in code, plus stored
' types that are read, created, checked and deleted through SubSonic active-record classes. The
' existence checks load a record by a column value and treat a primary key of 0 as no match.
' ApagaTipo does no usage check itself; VerificaSePodeApagar reports whether any student
' identification still points at the type.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports SubSonic

Namespace GLOBAL_
Public Class TipoIdentificacaoService


    ''' <summary>
    ''' Builds the list fresh in memory on each call, so it never includes types added with
    ''' CriaTipo. Keys jump from 5 to 9 for the catch-all "Outro" entry.
    ''' </summary>
    Public Function DaListaTiposIdentificacaoAlunos() As List(Of Z_TipoIdentificacao)
        Dim l = New List(Of Z_TipoIdentificacao)
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 1,
              .Designacao = "Bilhete de Identidade",
              .Abreviatura = "B.I."
          })
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 2,
              .Designacao = "Cédula Pessoal",
              .Abreviatura = "Ced."
          })
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 3,
              .Designacao = "Passaporte",
              .Abreviatura = "Pass."
          })
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 4,
              .Designacao = "Autorização Residência",
              .Abreviatura = "A.R."
          })
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 5,
              .Designacao = "Cartão Cidadão",
              .Abreviatura = "C.C."
          })
        l.Add(New Z_TipoIdentificacao() With {
              .Pk_TipoIdentificacao = 9,
              .Designacao = "Outro",
              .Abreviatura = ""
          })
        Return l
    End Function

    Public Function DaListaTiposIdentificacao() As List(Of Z_TipoIdentificacao)
        ' Loads every stored row, with no filter or ordering applied here.
        Return New Z_TipoIdentificacaoCollection().Load().ToList()
    End Function

    Public Function CriaTipo(ByVal designacao As String, ByVal abreviatura As String) As Z_TipoIdentificacao
        Dim nt = New Z_TipoIdentificacao()
        nt.Designacao = designacao
        nt.Abreviatura = abreviatura
        ' Saves at once without any duplicate check, so an existing designation can be stored
        ' twice unless VerificaSeExiste is checked first.
        nt.Save()

        Return nt
    End Function

    Public Function VerificaSeExiste(ByVal designacao As String) As Boolean

        ' Matches the designation exactly as passed in; no trimming is done.
        Dim ti = New Z_TipoIdentificacao(Z_TipoIdentificacao.Columns.Designacao, designacao)

        Return ti.Pk_TipoIdentificacao <> 0

    End Function

    Public Function VerificaSePodeApagar(ByVal pkTipo As Integer) As Boolean
        Dim ia = New IdentAluno(IdentAluno.Columns.Id_TipoDocIdent, pkTipo)

        ' For example, pkTipo 3 with one passport record loaded gives a non-zero key, so the
        ' result is False.
        Return ia.Pk_IdentAluno = 0
    End Function

    Public Sub ApagaTipo(ByVal pkTipo As Integer)
        ' Deletes by key without checking for references.
        ActiveRecord(Of Z_TipoIdentificacao).Delete(pkTipo)
    End Sub

End Class
End Namespace
