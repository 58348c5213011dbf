Imports System.Reflection
Imports galnevex.endpoint
Imports galnevex.endpoint.api
Imports MilaLia.Core.Shared
Imports Gizmox.WebGUI.Forms
Imports SWF = System.Windows.Forms

''' <summary>The Menu screen with rows put in its grid as PreencheEnderecos puts them (the store needs SQL Server).</summary>
Public Class MenuTests

    ''' <summary>
    ''' Searches nested children for the control by name; Single throws if the grid is missing or
    ''' the name is repeated, which fails the test at once.
    ''' </summary>
    Private Shared Function Grid(menu As Menu) As DataGridView
        Return CType(menu.Controls.Find("DGEnderecos", True).Single(), DataGridView)
    End Function

    Private Shared Function AddRow(menu As Menu, e As Endereco) As Integer
        Dim g = Grid(menu)
        ' The three values follow the grid's column order of app name, ticked state and URL, and
        ' the Endereco goes in the row's Tag so that the screen's handlers act on this same
        ' object.
        g.Rows.Add(CType(e.AppId, AppItem).ToString(), e.Disponivel(), e.URL)
        g.Rows(g.Rows.Count - 1).Tag = e
        Return g.Rows.Count - 1
    End Function

    ''' <summary>A click on a cell, as the grid raises it.</summary>
    Private Shared Sub ClickCell(menu As Menu, column As String, row As Integer)
        Dim g = Grid(menu)
        ' OnCellClick is protected, so it is invoked by reflection on the Windows Forms
        ' DataGridView to raise the click as the grid would; the column name is turned into its
        ' index.
        GetType(SWF.DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(g, {New SWF.DataGridViewCellEventArgs(g.Columns(column).Index, row)})
    End Sub

    <Fact>
    Public Sub Tick_SetsANewKeyAndUntick_ClearsIt()
        Using menu As New Menu()
            Dim e As New Endereco With {.AppId = AppItem.Alunos, .URL = "http://localhost/alunos", .Chave = "old"}
            Dim row = AddRow(menu, e)
            Dim cell = Grid(menu).Rows(row).Cells("dgtDisponivel")

            ' The tick is set before the click, as the grid would have toggled it, because the
            ' handler reads the cell to choose between a new key and clearing it.
            cell.Value = True
            ClickCell(menu, "dgtDisponivel", row)
            Dim first = e.Chave
            Assert.NotEqual("old", first)
            ' The new key must parse as a GUID.
            Assert.True(Guid.TryParse(first, Nothing))

            cell.Value = True
            ClickCell(menu, "dgtDisponivel", row)
            ' Ticking again draws another key instead of keeping the first one.
            Assert.NotEqual(first, e.Chave)

            cell.Value = False
            ClickCell(menu, "dgtDisponivel", row)
            ' Unticking empties the key, and Disponivel then reports False.
            Assert.Equal("", e.Chave)
            Assert.False(e.Disponivel())
        End Using
    End Sub

    <Fact>
    Public Sub ClickOutsideTheTick_LeavesTheKey()
        Using menu As New Menu()
            Dim e As New Endereco With {.AppId = AppItem.Alunos, .URL = "", .Chave = "kept"}
            Dim row = AddRow(menu, e)
            ' Clicks on the URL and app columns must leave the key as it was; only the tick column
            ' changes it.
            ClickCell(menu, "dgtURL", row)
            ClickCell(menu, "dgtApp", row)
            Assert.Equal("kept", e.Chave)
        End Using
    End Sub

    <Fact>
    Public Sub Save_WithInvalidUrls_ShowsThemAndKeepsTheEdits()
        ' Invalid addresses stop the save before the store; the grid is not reloaded.
        Using menu As New Menu()
            Dim good As New Endereco With {.AppId = AppItem.Alunos, .URL = "", .Chave = "a"}
            Dim bad As New Endereco With {.AppId = AppItem.MilaLia, .URL = "", .Chave = "b"}
            AddRow(menu, good)
            Dim row = AddRow(menu, bad)
            ' The edit goes into the cell only; the later check on bad.URL shows that saving
            ' copies cell values into the Endereco objects before validating them.
            Grid(menu).Rows(row).Cells("dgtURL").Value = "localhost sem esquema"

            CType(menu.Controls.Find("btGuardar", True).Single(), Button).PerformClick()

            Assert.Equal("localhost sem esquema", bad.URL)
            Assert.Equal(2, Grid(menu).Rows.Count)
            ' The warning is found among the open forms by its title and closed before the
            ' assertion, so a failure does not leave it open.
            Dim box = SWF.Application.OpenForms.Cast(Of SWF.Form)().Single(Function(f) f.Text = "AVISO")
            Dim shown = String.Join(" ", AllControls(box).Select(Function(c) c.Text))
            box.Close()
            Assert.Contains("localhost sem esquema", shown)
        End Using
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first, yielding each control before its children, so text in
    ''' nested labels is included.
    ''' </summary>
    Private Shared Iterator Function AllControls(parent As SWF.Control) As IEnumerable(Of SWF.Control)
        For Each c As SWF.Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function

End Class
