' Manages filter types and their column-value rows in the Pessoal database. Reads use
' parameterised SQL assembled from the data layer's qualified column names, and only return rows
' whose DeletedOn is null. Writes go through the DALPESSOAL entity classes, loaded by key and then
' saved under the supplied user name. Deletion is soft: it stamps DeletedOn and DeletedBy, which
' hides the row from every query here. Value rows hang off a type through Fk_TipoFiltro.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data


Namespace Pessoal
    Public Class FiltrosService


        ''' <summary>
        ''' Carries a filter type's key and description from GetTiposFiltros to callers.
        ''' </summary>
        Public Class DTOPessoalFiltros
            Public Property _PKPessoalFiltro As Integer
            Public Property _Descricao As String
            Public Sub New(PKPessoalFiltro As Integer,
                           Descricao As String)
                _PKPessoalFiltro = PKPessoalFiltro
                _Descricao = Descricao
            End Sub
        End Class
        ''' <summary>
        ''' Holds one column-setting row of a filter type. Each field maps to a Coluna* column,
        ''' which GetTipoFiltroValores reads and SaveTipoFiltroValores writes back.
        ''' </summary>
        Public Class DTOPessoalFiltroValor
            Public Property _PKFiltroValor As Integer
            Public Property _Vis As Boolean
            Public Property _Pos As Integer
            Public Property _Col As String
            Public Property _Val As String
            Public Property _Op As Integer
            Public Property _Ord As Integer
            Public Sub New(PKFiltroValor As Integer,
                           Vis As Boolean,
                           Pos As Integer,
                           Col As String,
                           Val As String,
                           Op As Integer,
                           Ord As Integer)
                _PKFiltroValor = PKFiltroValor
                _Vis = Vis
                _Pos = Pos
                _Col = Col
                _Val = Val
                _Op = Op
                _Ord = Ord
            End Sub
        End Class

        ''' <summary>
        ''' Lists the filter types that are not deleted, sorted by description, so the list suits a
        ''' picker in alphabetical order.
        ''' </summary>
        Public Function GetTiposFiltros() As List(Of DTOPessoalFiltros)
            Dim LTipoFiltro As New List(Of DTOPessoalFiltros)
            Dim SQL As String
            SQL = "SELECT " & DALPESSOAL.D_TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & ", " & DALPESSOAL.D_TipoFiltro.DescricaoColumn.QualifiedName & " "
            SQL = SQL & "FROM " & GalmelioDal.DALPESSOAL.Tables.D_TipoFiltro & " "
            SQL = SQL & "WHERE (" & DALPESSOAL.D_TipoFiltro.DeletedOnColumn.QualifiedName & " IS NULL) "
            SQL &= "ORDER BY " & DALPESSOAL.D_TipoFiltro.DescricaoColumn.QualifiedName
            ' No placeholders appear in this query, so EmptyParam is passed in place of
            ' parameters.
            Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.Pessoal, SQL, EmptyParam)
            For Each R As DataRow In DT.Rows
                LTipoFiltro.Add(New DTOPessoalFiltros(R.Try("PK_TipoFiltro", 0),
                                                      R.Try("Descricao", "")))

            Next
            Return LTipoFiltro
        End Function

        ''' <summary>
        ''' Checks for another live type with the same description. Excluding PKFiltro stops a
        ''' record under edit from matching itself. For example, if type 7 is named "A", checking
        ''' (7, "A") gives (False, 0), while (0, "A") gives (True, 7).
        ''' </summary>
        Public Function checkJaExisteDescricaoFiltro(PKFiltro As Integer, Descricao As String) As Tuple(Of Boolean, Integer)
            Dim SQL As String
            SQL = "SELECT " & DALPESSOAL.D_TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & " "
            SQL = SQL & "FROM " & GalmelioDal.DALPESSOAL.Tables.D_TipoFiltro & " "
            SQL = SQL & "WHERE (" & DALPESSOAL.D_TipoFiltro.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.D_TipoFiltro.DescricaoColumn.QualifiedName & " = @Descricao) AND (" & DALPESSOAL.D_TipoFiltro.Pk_TipoFiltroColumn.QualifiedName & " <> @PKFiltro) "


            Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.Pessoal, SQL,
                                                         Parameter("Descricao", Descricao),
                                                         Parameter("PKFiltro", PKFiltro))
            If DT.Rows.Count = 0 Then
                Return Tuple.Create(False, 0)
            Else
                ' If several types share the description, only the key from the first returned row
                ' is reported.
                Return Tuple.Create(True, DT.Rows(0).Try("Pk_TipoFiltro", 0))
            End If
        End Function

        ''' <summary>
        ''' Loads the entity by key, sets the description and saves it. It returns the Pk_TipoFiltro
        ''' the entity holds after Save.
        ''' </summary>
        Function SaveTipoFiltros(PKTipoFiltro As Integer,
                               Descricao As String,
                               UtilizadorLOG As String) As Integer

            Dim n As New DALPESSOAL.D_TipoFiltro(PKTipoFiltro)
            n.Descricao = Descricao
            n.Save(UtilizadorLOG)
            Return n.Pk_TipoFiltro

        End Function

        Sub DeleteTipoFiltro(PKTipoFiltro As Integer, UtilizadorLOG As String)
            Dim N As New DALPESSOAL.D_TipoFiltro(PKTipoFiltro)
            ' IsNew means no stored type exists for this key, so there is nothing to mark as
            ' deleted.
            If N.IsNew Then Exit Sub
            ' This is a soft delete. The row stays in the table but drops out of every DeletedOn
            ' IS NULL query. Value rows linked to this type are left unchanged.
            N.DeletedOn = Date.Now
            N.DeletedBy = UtilizadorLOG
            N.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Returns the live value rows of one type. The query has no ORDER BY, so row order is
        ''' whatever the database returns. _Pos and _Ord are available for sorting.
        ''' </summary>
        Function GetTipoFiltroValores(FKTipoFiltro As Integer) As List(Of DTOPessoalFiltroValor)
            Dim LTipoFiltroValor As New List(Of DTOPessoalFiltroValor)
            Dim SQL As String
            SQL = "SELECT * FROM " & DALPESSOAL.Tables.D_TipoFiltroValore & " "
            SQL = SQL & "WHERE (" & DALPESSOAL.D_TipoFiltroValore.Fk_TipoFiltroColumn.QualifiedName & " = @FKTipoFiltro) AND (" & DALPESSOAL.D_TipoFiltroValore.DeletedOnColumn.QualifiedName & " IS NULL) "

            Dim DT As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.Pessoal, SQL, Parameter("FKTipoFiltro", FKTipoFiltro))
            For Each R As DataRow In DT.Rows
                ' Only the key column is read by a Columns constant; the other fields use literal
                ' column names.
                LTipoFiltroValor.Add(New DTOPessoalFiltroValor(R.Try(DALPESSOAL.D_TipoFiltroValore.Columns.Pk_TipoFiltroValore, 0),
                                                               R.Try("ColunaVis", False),
                                                               R.Try("ColunaPos", 0),
                                                               R.Try("ColunaCol", ""),
                                                               R.Try("ColunaVal", ""),
                                                               R.Try("ColunaOp", 0),
                                                               R.Try("ColunaOrd", 0)))
            Next
            Return LTipoFiltroValor
        End Function


        ''' <summary>
        ''' Saves each DTO through an entity loaded by its key and ties it to FKTipoFiltro. Stored
        ''' rows that are missing from Ldto are neither deleted nor changed.
        ''' </summary>
        Sub SaveTipoFiltroValores(FKTipoFiltro As Integer,
                                  Ldto As List(Of DTOPessoalFiltroValor),
                                  UtilizadorLOG As String)

            For Each R As DTOPessoalFiltroValor In Ldto
                Dim n As New DALPESSOAL.D_TipoFiltroValore(R._PKFiltroValor)
                n.Fk_TipoFiltro = FKTipoFiltro
                n.ColunaVis = R._Vis
                n.ColunaPos = R._Pos
                n.ColunaCol = R._Col
                n.ColunaVal = R._Val
                n.ColunaOp = R._Op
                n.ColunaOrd = R._Ord
                n.Save(UtilizadorLOG)
            Next

        End Sub


    End Class
End Namespace
